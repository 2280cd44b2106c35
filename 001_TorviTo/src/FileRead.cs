/*
 * Turns bill-of-material items, the project header and shared attributes into XML elements and
 * into DSTV text lines, and gives an external caller entry points for designing, creating and
 * previewing reports. The connector-pattern and detail-drawing items write their own XML fields.
 * For DSTV output, a connector pattern first copies its parent's attributes into a
 * BomLogicAttributeSet and adds its own. It then turns them into a GenericString and evaluates
 * each template tag against that string. BomHeader reads project data from the extract XML and
 * writes it back as one header element. AsAccess sets the thread culture once in its constructor
 * and then drives the template, designer and viewer forms.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Xml;

using DSCROOTSCOMLib;

namespace TorviTo
{
    /// <summary>
    /// Item wrapper for a detail drawing; its XML output carries only the identifier and the
    /// update-request ids.
    /// </summary>
    public class BomLogicItemDetailDrawing : BomLogicItem
    {
        public BomLogicItemDetailDrawing(LogicItemType nType, BomItem bomItem)
            : base(nType, bomItem)
        {
            // The cast throws InvalidCastException when the base's m_myItem is not a
            // BomDetailDrawing, so construction fails for any other item type.
            BomDetailDrawing detailDrawing = (BomDetailDrawing)m_myItem;
            
        }

        public override void writeXml(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            writer.WriteElementString("id", m_myItem.Id);
            writer.WriteElementString("UpdReqUsedIds", m_myItem.UpdReqUsedIds);
        }
    }

    /// <summary>
    /// Item wrapper for a connector pattern. It writes measured values through the unit converters
    /// in BomUnits and assigns DSTV connector numbers that are shared across all patterns of a run.
    /// </summary>
    public class BomLogicItemConnectorPattern : BomLogicItem
    {
        /// <summary>
        /// Set during fillAttributesDstv when an equal connector (same standard and diameter) was
        /// already registered; writeDstv reads it to decide whether to emit the skeleton line.
        /// </summary>
        bool m_bExists;

        public BomLogicItemConnectorPattern(LogicItemType nType, BomItem bomItem)
            : base(nType, bomItem)
        {
            // Starts false; writeDstv resets it again before each evaluation, so a value from an
            // earlier call never carries over.
            m_bExists = false;
        }

        public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            BomConnectorPatternItem boltPatternItem = (BomConnectorPatternItem)m_myItem;
            writer.WriteElementString("id", boltPatternItem.Id);
            writer.WriteElementString("IName", boltPatternItem.Name);
            writer.WriteElementString("IClass", boltPatternItem.ItemClass);
            writer.WriteElementString("IDStV", boltPatternItem.DStV);
            writer.WriteElementString("IStandard", boltPatternItem.StandardKey);
            // Lengths are converted to display strings by the distance unit, with trailing zeros
            // trimmed when bomUnits.TrimLastZeros is set.
            writer.WriteElementString("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Diameter, bomUnits.TrimLastZeros));
            writer.WriteElementString("ILength", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.BoltLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Radius, bomUnits.TrimLastZeros));
            writer.WriteElementString("IMaterial", boltPatternItem.MaterialName);
            writer.WriteElementString("IQuantity", m_nQuantity.ToString());
            writer.WriteElementString("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
            // IUnitWeight repeats the same m_dfWeight value as IWeight, so both elements always
            // show the same text.
            writer.WriteElementString("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IGlobalQuantity", m_nGroupQuantity.ToString());
            // External must hold at least four entries, or indexing throws.
            writer.WriteElementString("IExternal1", m_myItem.External[0]);
            writer.WriteElementString("IExternal2", m_myItem.External[1]);
            writer.WriteElementString("IExternal3", m_myItem.External[2]);
            writer.WriteElementString("IExternal4", m_myItem.External[3]);
            writer.WriteElementString("UpdReqUsedIds", m_myItem.UpdReqUsedIds);

            // Template-specific elements and the evaluated mapping attributes follow the fixed
            // elements, in that order.
            writeXml_TemplateSpecificData(ref writer, ref bomUnits);
            // Additional template variables...
            string sValue;
            foreach (KeyValuePair<string, object> pair in m_EvaluatedMappingAttrs.getDictionary())
            {
                // '#' is not a valid character in an XML element name, so each one in a mapping
                // key is replaced by XXX; for example "#Code" becomes the element "XXXCode".
                sValue = pair.Key.Replace("#", "XXX");
                // A null mapping value would throw a NullReferenceException here.
                writer.WriteElementString(sValue, pair.Value.ToString());
            }
        }

        /// <summary>
        /// Appends this pattern's DSTV lines to writer. It evaluates each tag of the template
        /// against this item's attributes, then records which tokens were used.
        /// </summary>
        public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
        {
            // Reset before filling, because fillAttributesDstv sets it to true only for an
            // already-registered connector.
            m_bExists = false;
            // The copy starts with the parent's attributes, and AddAttr never overwrites them. A
            // parent value therefore wins over the item's own value for the same key, except for
            // the keys set with SetAttr.
            BomLogicAttributeSet attrSet = new BomLogicAttributeSet(parentAttrs);
            fillAttributesDstv(ref attrSet, ref bomUnits);

            GenericString _GS;
            // Builds the token table that EvaluateDstvTagItem substitutes into each tag value
            // below.
            attrSet.FillTokens(out _GS);

            // A new connector (not yet registered) gets an S skeleton line followed by an A detail
            // line. A repeated connector gets only the A line.
            if (!m_bExists)
            {
                /* S */
                writer += "\nS";  // Skeleton - Line
                DstvTag[] arrTagsSkeleton = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagS_Other);
                string sValue;
                for (int ii = 0; ii < arrTagsSkeleton.Length; ii++)
                {
                    sValue = attrSet.EvaluateDstvTagItem(ref _GS, ref arrTagsSkeleton[ii], _dstvTemplate.PutSpaceForEmptyValues);
                    // Each evaluated value is preceded by the template separator, so the line
                    // letter is followed directly by a separator.
                    writer += _dstvTemplate.Separator + sValue;
                }
                {
                    writer += "\nA";  // Detail - Line
                    DstvTag[] arrTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Other);
                    for (int ii = 0; ii < arrTags.Length; ii++)
                    {
                        sValue = attrSet.EvaluateDstvTagItem(ref _GS, ref arrTags[ii], _dstvTemplate.PutSpaceForEmptyValues);
                        writer += _dstvTemplate.Separator + sValue;
                    }
                }
            }
            else
            {
                writer += "\nA";  // Detail - Line
                DstvTag[] arrTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Other);
                string sValue;
                for (int ii = 0; ii < arrTags.Length; ii++)
                {
                    sValue = attrSet.EvaluateDstvTagItem(ref _GS, ref arrTags[ii], _dstvTemplate.PutSpaceForEmptyValues);
                    writer += _dstvTemplate.Separator + sValue;
                }
            }

            // Records every tag value that EvaluateDstvTagItem evaluated, so the update-request
            // tracking knows which tokens this item used.
            BomUpdReqUsedObjDataTracker.addTokensFromItem(m_myItem, attrSet.EvaluatedDstvTokens);
        }

        /// <summary>
        /// Adds the pattern's values for report templates after the base class's attributes.
        /// Because AddAttr keeps the first value, base values take priority for shared keys;
        /// ILength is the exception, since SetAttr overwrites it.
        /// </summary>
        public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            base.fillAttributes(ref attrSet, ref bomUnits);

            BomConnectorPatternItem boltPatternItem = (BomConnectorPatternItem)m_myItem;
            attrSet.AddAttr("id", boltPatternItem.Id);
            attrSet.AddAttr("IName", boltPatternItem.Name);
            attrSet.AddAttr("IClass", boltPatternItem.ItemClass);
            attrSet.AddAttr("IDStV", boltPatternItem.DStV);
            attrSet.AddAttr("IStandard", boltPatternItem.StandardKey);
            attrSet.AddAttr("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Diameter, bomUnits.TrimLastZeros));
            // SetAttr replaces any inherited ILength, whereas the neighbouring AddAttr calls keep
            // an existing value.
            attrSet.SetAttr("ILength", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.BoltLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IRadius", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Radius, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IMaterial", boltPatternItem.MaterialName);
            // Quantities are stored as numbers here, not strings, so FillTokens turns them into
            // numeric entries rather than text entries.
            attrSet.AddAttr("IQuantity", m_nQuantity);
            attrSet.AddAttr("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalQuantity", m_nGroupQuantity);
        }

        /// <summary>
        /// Fills the attributes used for DSTV output. Unlike fillAttributes it does not call the
        /// base class, it adds the four external values, and with a DSTV template it assigns the
        /// connector numbers.
        /// </summary>
        public void fillAttributesDstv(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
        {
            BomConnectorPatternItem boltPatternItem = (BomConnectorPatternItem)m_myItem;
            attrSet.AddAttr("id", boltPatternItem.Id);
            attrSet.AddAttr("IName", boltPatternItem.Name);
            attrSet.AddAttr("IClass", boltPatternItem.ItemClass);
            attrSet.AddAttr("IDStV", boltPatternItem.DStV);
            attrSet.AddAttr("IStandard", boltPatternItem.StandardKey);
            attrSet.AddAttr("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Diameter, bomUnits.TrimLastZeros));
            attrSet.SetAttr("ILength", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.BoltLength, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IRadius", bomUnits.astUnitOfDistance.getDisplayString(boltPatternItem.Radius, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IMaterial", boltPatternItem.MaterialName);
            attrSet.AddAttr("IQuantity", m_nQuantity);
            attrSet.AddAttr("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));
            attrSet.AddAttr("IGlobalQuantity", m_nGroupQuantity);

            attrSet.AddAttr("IExternal1", boltPatternItem.External[0]);
            attrSet.AddAttr("IExternal2", boltPatternItem.External[1]);
            attrSet.AddAttr("IExternal3", boltPatternItem.External[2]);
            attrSet.AddAttr("IExternal4", boltPatternItem.External[3]);

            // Connector numbering only happens for DSTV templates; otherwise IOrder, INum and
            // IPNum are not set here.
            if (BomModelExtractRepr.IsDstvTemplate())
            {
                // A connector is identified by standard key and diameter; nNumber is 0 in the
                // lookup key and is filled only when a new entry is registered.
                BomDstvGlobalItemTracker.ConnectorData dataArg;
                dataArg.sStandard = boltPatternItem.StandardKey;
                dataArg.dDiameter = boltPatternItem.Diameter;
                dataArg.nNumber = 0;
                long nTempNumber = BomDstvGlobalItemTracker.IsConnectorUsed(dataArg);
                // -1 means no equal connector is registered yet. The shared counter is incremented
                // and the new number is stored with the entry. For example, with the counter at 4,
                // the first pattern with a new standard and diameter gets 5, and the counter stays
                // at 5.
                if (-1 == nTempNumber)
                {
                    BomDstvGlobalItemTracker.ConnectorNumber = BomDstvGlobalItemTracker.ConnectorNumber + 1;
                    nTempNumber = BomDstvGlobalItemTracker.ConnectorNumber;
                    dataArg.nNumber = nTempNumber;
                    BomDstvGlobalItemTracker.AddUsedConnector(dataArg);
                }
                else
                {
                    // For a known connector, the value returned by IsConnectorUsed is used as INum
                    // and IPNum, and writeDstv will leave out the skeleton line.
                    this.m_bExists = true;
                }
                // SetAttr overwrites any values for these keys inherited from the parent
                // attributes.
                attrSet.SetAttr("IOrder", this.m_nDstvItemOrder.ToString());
                attrSet.SetAttr("INum", nTempNumber.ToString());
                attrSet.SetAttr("IPNum", nTempNumber.ToString());
            }
        }
    }

    /// <summary>
    /// Project header data read from the model extract XML and written back as a single header
    /// element for the report.
    /// </summary>
    public class BomHeader
    {
        /// <summary>
        /// Sets defaults first so that every string field written later has a value, even when
        /// header is null or a node is missing.
        /// </summary>
        public BomHeader(System.Xml.XmlNode header, string modelExtractFullPathName)
        {
            ExtractId = "";
            UpdateIndexId = "";
            Extract = "";
            Detailer = "";
            Price = 0.0;
            NumberOfDetails = 0;
            TemplateType = 0;

            // With a null header the constructor stops here, so Extract stays empty and
            // modelExtractFullPathName is not used.
            if (header == null)
            {
                return;
            }
            // An XPath starting with "//" searches the whole document containing header, not only
            // the nodes under it, so the first matching node anywhere is used.
            XmlNode filenameNode = header.SelectSingleNode("//modelFilename");
            if (filenameNode != null)
            {
                this.ModelFilename = filenameNode.InnerText;
            }
            XmlNode updateNode = header.SelectSingleNode("//updateIndex");
            if (updateNode != null)
            {
                // Only the id attribute of updateIndex is read; the node's text is ignored.
                XmlAttribute updateAttribute = BomUtils.FindAttributeByName(updateNode.Attributes, "id");
                if (updateAttribute != null)
                {
                    // eg. <updateIndex id="128"/>
                    this.Update = updateAttribute.Value;
                }
            }
            XmlNode projectName = header.SelectSingleNode("//project/name");
            if (projectName != null)
            {
                this.Name = projectName.InnerText;
            }
            XmlNode projectNumber = header.SelectSingleNode("//project/number");
            if (projectNumber != null)
            {
                this.Number = projectNumber.InnerText;
            }
            XmlNode projectClient = header.SelectSingleNode("//project/client");
            if (projectClient != null)
            {
                this.Client = projectClient.InnerText;
            }
            XmlNode projectBuilding = header.SelectSingleNode("//project/building");
            if (projectBuilding != null)
            {
                this.Building = projectBuilding.InnerText;
            }
            XmlNode projectBuildingLocation = header.SelectSingleNode("//project/buildingLocation");
            if (projectBuildingLocation != null)
            {
                this.BuildingLocation = projectBuildingLocation.InnerText;
            }
            XmlNode projectContractor = header.SelectSingleNode("//project/contractor");
            if (projectContractor != null)
            {
                this.Contractor = projectContractor.InnerText;
            }
            XmlNode projectDateOrder = header.SelectSingleNode("//project/dateOrder");
            if (projectDateOrder != null)
            {
                this.DateOrder = projectDateOrder.InnerText;
            }
            XmlNode projectDesigner = header.SelectSingleNode("//project/designer");
            if (projectDesigner != null)
            {
                this.Designer = projectDesigner.InnerText;
            }
            XmlNode projectDateConstruction = header.SelectSingleNode("//project/dateConstruction");
            if (projectDateConstruction != null)
            {
                this.DateConstruction = projectDateConstruction.InnerText;
            }
            XmlNode projectDetailer = header.SelectSingleNode("//project/detailer");
            if (projectDetailer != null)
            {
                this.Detailer = projectDetailer.InnerText;
            }

            // The five user attributes are read but not written by WriteXml.
            XmlNode node = header.SelectSingleNode("//project/UserProjAttr1");
            if (node != null)
            {
                this.UserProjAttr1 = node.InnerText;
            }
            node = header.SelectSingleNode("//project/UserProjAttr2");
            if (node != null)
            {
                this.UserProjAttr2 = node.InnerText;
            }
            node = header.SelectSingleNode("//project/UserProjAttr3");
            if (node != null)
            {
                this.UserProjAttr3 = node.InnerText;
            }
            node = header.SelectSingleNode("//project/UserProjAttr4");
            if (node != null)
            {
                this.UserProjAttr4 = node.InnerText;
            }
            node = header.SelectSingleNode("//project/UserProjAttr5");
            if (node != null)
            {
                this.UserProjAttr5 = node.InnerText;
            }

            // Keeps only the part after the last backslash. For "dir\extract" Extract becomes
            // "extract", and a name without a backslash is kept whole. The path must not be null
            // when header is non-null.
            int lastPos = modelExtractFullPathName.LastIndexOf('\\');
            if (lastPos == -1)
            {
                Extract = modelExtractFullPathName;
            } 
            else
            {
                Extract = modelExtractFullPathName.Substring(lastPos + 1);
            }
        }

        /// <summary>
        /// Writes all header fields as child elements of one header element. Weights and paint area
        /// go through the unit converters, and the counts are written as plain numbers.
        /// </summary>
        public void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits)
        {
            writer.WriteStartElement("header");

            writer.WriteElementString("File", this.ModelFilename);
            writer.WriteElementString("TemplateName", this.Template);
            writer.WriteElementString("TemplateType", this.TemplateType.ToString());
            writer.WriteElementString("Update", this.Update);
            // Weight, ExactWeight, Paint, the amounts and the drawing counts are not set by the
            // constructor and are written as 0 unless they were assigned after construction.
            writer.WriteElementString("Weight", bomUnits.astUnitOfWeight.getDisplayString(this.Weight, bomUnits.TrimLastZeros));
            writer.WriteElementString("ExactWeight", bomUnits.astUnitOfWeight.getDisplayString(this.ExactWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("Paint", bomUnits.astUnitOfArea.getDisplayString(this.Paint, bomUnits.TrimLastZeros));
            writer.WriteElementString("Amount", this.Amount.ToString());
            writer.WriteElementString("AmountBolts", this.AmountBolts.ToString());
            writer.WriteElementString("MainAmount", this.MainAmount.ToString());

            // Under automatic tests the extract file name and the date are left out, because both
            // change from run to run; Time and ShortDate are still written.
            if (!BomUtils.AutomaticTests)
            {
                writer.WriteElementString("Extract", this.Extract);
            }

            writer.WriteElementString("ExtractID", this.ExtractId);
            writer.WriteElementString("Name", this.Name);
            writer.WriteElementString("Number", this.Number);
            writer.WriteElementString("Client", this.Client);
            writer.WriteElementString("Building", this.Building);
            writer.WriteElementString("BuildingLocation", this.BuildingLocation);
            writer.WriteElementString("Contractor", this.Contractor);
            writer.WriteElementString("OrderDate", this.DateOrder);
            writer.WriteElementString("Designer", this.Designer);
            writer.WriteElementString("ConstructionDate", this.DateConstruction);
            writer.WriteElementString("Detailer", this.Detailer);
            if (!BomUtils.AutomaticTests)
            {
                // The date uses the invariant culture format, while Time below uses the current
                // culture's short time pattern.
                writer.WriteElementString("Date", System.DateTime.Today.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo));
            }
            writer.WriteElementString("Time", System.DateTime.Now.ToShortTimeString());
            // Day, month and year are joined without padding or separators. Day 1 of month 12 and
            // day 11 of month 2 therefore both begin with "112".
            writer.WriteElementString("ShortDate", string.Format("{0:d}{1:d}{2:d}",
                            System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year));
            writer.WriteElementString("DrawingNo", "??");
            writer.WriteElementString("Price", this.Price.ToString());
            writer.WriteElementString("NumberOfDrawings", this.NumberOfDrawings.ToString());
            writer.WriteElementString("NumberOfDetails", this.NumberOfDetails.ToString());
            writer.WriteElementString("NumberOfMPs", this.NumberOfMPs.ToString());
            writer.WriteElementString("NumberOfSPs", this.NumberOfSPs.ToString());
            writer.WriteElementString("NumberOfOverviews", this.NumberOfOverviews.ToString());

            writer.WriteEndElement();
        }

        public string ModelFilename;
        public string ExtractId, UpdateIndexId, Extract;
        public string Template;
        public long TemplateType;

        public string Update, Name, Number, Client, Building, BuildingLocation, Contractor;
        public string UserProjAttr1, UserProjAttr2, UserProjAttr3, UserProjAttr4, UserProjAttr5;
        public string DateOrder, Designer, DateConstruction, Detailer;
        public double Weight, ExactWeight, Paint;
        public double Amount, MainAmount, Price;
        public long AmountBolts;
        public int NumberOfDrawings;
        public int NumberOfDetails;
        public int NumberOfMPs;
        public int NumberOfSPs;
        public int NumberOfOverviews;
    }

    /// <summary>
    /// Group covering all details; it writes no group attributes of its own.
    /// </summary>
    public class BomLogicGroupAllDetails : BomLogicGroup
    {
        public BomLogicGroupAllDetails(LogicGroupType nType) : base(nType)
        {
        }

        public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {

        }
    }

    /// <summary>
    /// Ordered key-to-value attribute bag. The first value stored for a key is kept unless SetAttr
    /// replaces it. The set also collects the DSTV tag values it has evaluated.
    /// </summary>
    public class BomLogicAttributeSet
    {
        public BomLogicAttributeSet()
        {
            m_Attrs = new Dictionary<string, object>();
            m_EvaluatedDstvTokens = new ArrayList();
        }

        /// <summary>
        /// Copies the source's entries into a new dictionary, so later additions do not affect the
        /// parent set. The value objects themselves are shared, and the evaluated-token list always
        /// starts empty.
        /// </summary>
        public BomLogicAttributeSet(BomLogicAttributeSet src)
        {
            if (src != null)
            {
                m_Attrs = new Dictionary<string, object>(src.getDictionary());
            }
            else
            {
                m_Attrs = new Dictionary<string, object>();
            }
            m_EvaluatedDstvTokens = new ArrayList();
        }

        public ArrayList EvaluatedDstvTokens
        {
            get { return m_EvaluatedDstvTokens; }
        }

        /// <summary>
        /// Adds only when the key is absent; a second AddAttr for the same key is silently ignored.
        /// </summary>
        public void AddAttr(string strKey, object data)
        {
            if (!m_Attrs.ContainsKey(strKey))
            {
                m_Attrs.Add(strKey, data);
            }
        }
        /// <summary>
        /// Replaces an existing value by removing and re-adding the key, so the key moves to the
        /// end of the dictionary's enumeration order, for example in FillTokens.
        /// </summary>
        public void SetAttr(string strKey, object data)
        {
            if (!m_Attrs.ContainsKey(strKey))
            {
                m_Attrs.Add(strKey, data);
            }
            else
            {
                m_Attrs.Remove(strKey);
                m_Attrs.Add(strKey, data);
            }
        }

        public long Length()
        {
            return m_Attrs.Count;
        }

        /// <summary>
        /// Returns null when the key is missing, since TryGetValue leaves the out value at its
        /// default.
        /// </summary>
        public object Data(string strAtKey)
        {
            object attr;
            m_Attrs.TryGetValue(strAtKey, out attr);
            return attr;
        }

        /// <summary>
        /// Returns the live internal dictionary; callers that change it change this set.
        /// </summary>
        public Dictionary<string, object> getDictionary()
        {
            return m_Attrs;
        }

        /// <summary>
        /// Creates a new GenericString with one token per attribute. The entry is chosen by the
        /// value's runtime type: strings become text entries, Int32 and Int64 become long-style
        /// entries, and Double becomes a double entry with no format. A null value becomes an empty
        /// text entry. Values of any other type (for example bool) get a token but no entry.
        /// </summary>
        public void FillTokens(out GenericString _generic)
        {
            _generic = new GenericString();

            foreach (KeyValuePair<string, object> pair in m_Attrs)
            {
                string key = pair.Key;
                _generic.addToken(ref key);
                object obj = pair.Value;
                if (obj == null)
                {
                    string _empty = "";
                    _generic.sAddSEntry(ref key, ref _empty, eEntry.STR_ADEF_NONE);
                }
                else
                {
                    Type type = obj.GetType();
                    switch (type.ToString())
                    {
                        case "System.String":
                            string buf = (string)obj;
                            _generic.sAddSEntry(ref key, ref buf, eEntry.STR_ADEF_NONE);
                            break;
                        case "System.Int32":
                            int nBuf = (int)obj;
                            _generic.sAddLEntry(ref key, ref nBuf, eEntry.STR_ADEF_NONE);
                            break;
                        case "System.Int64":
                            long nLongBuf = (long)obj;
                            // Int64 values are narrowed to int before being added.
                            int nIntBuf = (int)nLongBuf;
                            _generic.sAddLEntry(ref key, ref nIntBuf, eEntry.STR_ADEF_NONE);
                            break;
                        case "System.Double":
                            double dBuf = (double)obj;
                            string strFormat = null;
                            _generic.sAddDEntry(ref key, ref dBuf, eEntry.STR_ADEF_NONE, ref strFormat);
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Produces one DSTV field. It maps '#' values through TemplateMapping, substitutes tokens
        /// through _GS, blanks unresolved tokens, and applies the tag's number rounding or length
        /// limit. It may then replace an empty result with a single space, and it records the raw
        /// tag value as used.
        /// </summary>
        public string
        EvaluateDstvTagItem(ref GenericString _GS, ref DstvTag _tag, bool bPutSpaceForEmptyValues)
        {
            string sValue = _tag.Value;

            string _value = "";
            // An empty tag value returns "" at once, without the space substitution and without
            // being recorded in the evaluated tokens.
            if (String.IsNullOrEmpty(sValue))
            {
                return _value;
            }

            if (sValue.StartsWith("#"))
            {
                // A value starting with '#' is replaced by its mapping when one exists; otherwise
                // the '#' text itself goes on to token substitution.
                string sMapping = TemplateMapping.FindMappingValue(sValue, 0);
                if (sMapping != null)
                {
                    sValue = sMapping;
                }
            }

            StringWrap sw = new StringWrap();
            sw.text = sValue;
            // _GS.create processes sw.text using the tokens made by FillTokens; the result is read
            // back from sw.text.
            _GS.create(sw);

            // The result is blanked when the text is unchanged and starts with '%', or when it
            // equals the original minus its first character. For example, an unchanged "%IName"
            // yields "".
            if ((sValue == sw.text && sValue.StartsWith("%")) || sValue.Substring(1) == sw.text)
            {
                sw.text = "";
            }

            _value = sw.text;
            if ("Number" == _tag.Type)
            { // decimal places
                // Non-numeric text in a Number tag becomes "", and a result of exactly "0" is also
                // blanked further down.
                if (BomUtils.IsNumeric(_value))
                {
                    if (_tag.Decimal > 0)
                    {
                        double number;
                        if (double.TryParse(_value, out number))
                        {
                            // Math.Round rounds halves to even by default. With Decimal 2 and
                            // Length 5, "12.3456" becomes 12.35, and the limit passed to
                            // BomUtils.Left is 1 + 5 + 2 + 1 = 9.
                            double dValue = Math.Round(number, _tag.Decimal);
                            // ToString and TryParse use the thread culture, whose decimal
                            // separator AsAccess sets to '.'.
                            _value = dValue.ToString();
                            _value = BomUtils.Left(_value, 1 + _tag.Length + _tag.Decimal + 1);
                        }
                    }
                    else
                    {
                        double number;
                        if (double.TryParse(_value, out number))
                        {
                            // With no decimals the value is rounded to a whole number. For
                            // example, "1234.6" becomes "1235" before BomUtils.Left applies
                            // _tag.Length.
                            double dValue = Math.Round(number);
                            _value = dValue.ToString();
                            _value = BomUtils.Left(_value, _tag.Length);
                        }
                    }
                }
                else
                {
                    _value = "";
                }
                if (_value == "0")
                {
                    _value = "";
                }
            }
            else
            {
                // Non-number tags are only passed through BomUtils.Left with the tag length.
                _value = BomUtils.Left(_value, _tag.Length);
            }

            // With PutSpaceForEmptyValues set, an empty field becomes a single space, so the field
            // stays visible between separators.
            if (String.IsNullOrEmpty(_value)) {
                if (bPutSpaceForEmptyValues) {
                    _value = " ";
                } 
            }

            // The raw tag value, not the evaluated text, is recorded, and each value only once.
            if (!m_EvaluatedDstvTokens.Contains(_tag.Value))
            {
                m_EvaluatedDstvTokens.Add(_tag.Value);
            }

            return _value;
        }

        private Dictionary<string, object> m_Attrs;
        private ArrayList m_EvaluatedDstvTokens;
    }

    /// <summary>
    /// Entry object for callers outside this code. Its constructor fixes the thread culture. After
    /// a design or create run it keeps the resulting update-request object, saved file path and
    /// template run name for later queries.
    /// </summary>
    public class AsAccess : AstAccessInterface
    {
        private string m_strLicence;
        private UpdReqDerivedObject m_UpdDerivedObject;
        private string m_SavedFilePath;
        private string m_templateRunName;

        public string SavedFilePath
        {
            set { m_SavedFilePath = value; }
            get { return m_SavedFilePath; }
        }

        public string TemplateRunName
        {
            set { m_templateRunName = value; }
            get { return m_templateRunName; }
        }

        // constructor
        public AsAccess(string strLicence, bool bAutomaticTests)
        {
            BomUtils.AutomaticTests = bAutomaticTests;
            m_strLicence = strLicence;

            // 127 is the LCID of the invariant culture; it stays the fallback when reading the
            // installation language fails.
            int nLangId = 127; // Invariant culture as default
            #region Customer setting language dependent
            m_UpdDerivedObject = new UpdReqDerivedObject();
            AdvanceInfo advanceInfo = new AdvanceInfo();
            // Any failure reading the language id or creating its culture is ignored, leaving the
            // thread's UI culture as it was.
            try
            {
                nLangId = advanceInfo.InstallationLangId;
                System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(nLangId);
            }
            catch (Exception)
            {
            }

            #region number format setting
            // The current culture is cloned and the original number format saved in BomUtils
            // before the separators are forced to '.' and ','. After this, number formatting and
            // parsing on this thread use a dot for decimals whatever the user settings.
            System.Globalization.CultureInfo ci = (System.Globalization.CultureInfo)System.Threading.Thread.CurrentThread.CurrentCulture.Clone();
            BomUtils.m_OriginalNumberFormat = (System.Globalization.NumberFormatInfo)ci.NumberFormat.Clone();
            ci.NumberFormat.NumberDecimalSeparator = ".";
            ci.NumberFormat.CurrencyDecimalSeparator = ".";
            ci.NumberFormat.NumberGroupSeparator = ",";
            ci.NumberFormat.CurrencyGroupSeparator = ",";
            System.Threading.Thread.CurrentThread.CurrentCulture = ci;
            #endregion
            #endregion		
        }

        /// <summary>
        /// Deletes the process XML file if it exists; every exception, such as a locked file, is
        /// swallowed.
        /// </summary>
        public void DeleteDataSourceFile()
        {
            try
            {
                string strSource = BomUtils.GetProcessXMLFullPath();

                if (File.Exists(strSource))
                {
                    File.Delete(strSource);
                }
            }
            catch (Exception)
            {}
        }

        /// <summary>
        /// Runs the viewer form in its own message loop and blocks until the form closes. It always
        /// returns 1, even after an error was shown.
        /// </summary>
        public int PreviewRdf(string strFilename)
        {
            // Initialize only for logging
            BomDbAccess.Init("");

            try
            {
                Application.Run(new frmViewerForm(strFilename));
            }
            catch (System.SystemException exception)
            {
                DialogResult result = MessageBox.Show(exception.ToString(), exception.Source);
            }
            return 1;
        }

        // BOM Designer 
        public int DesignBomAs(int nTemplateKey, eReportLocation _Location, int nExtractKey, string strDirectory, string strName, ref int commCode)
        {
            bool buildDb = false;
            if (commCode == 1001)
            {
                buildDb = true;
            }

            try
            {
                // Initialize Logging
                BomDbAccess.Init(strDirectory + @"\" + strName);

                int key;
                int location;
                int index;
                String oldValue;
                // Key -1 means restore the last opened template from the registry, stored as
                // "location/key"; for example "2/15" gives location 2 and key 15. Without a '/'
                // the arguments stay as passed, and a part that fails to parse becomes 0.
                if (nTemplateKey == -1)
                {
                    oldValue = RegistryUtility.LastOpenTemplate;
                    if (oldValue != null)
                    {
                        if (oldValue != "-1")
                        {
                            key = -1;
                            location = 0;
                            index = oldValue.IndexOf("/");
                            if (index != -1)
                            {
                                String strLoc = oldValue.Substring(0, index);
                                String strKey = oldValue.Substring(index + 1);
                                Int32.TryParse(strLoc, out location);
                                Int32.TryParse(strKey, out key);
                                _Location = (eReportLocation)location;
                                nTemplateKey = key;
                            }
                        }
                    }
                }
                BomTemplate bomTemplate = new BomTemplate(nTemplateKey, _Location, nExtractKey, strDirectory, strName);
                frmDesignerForm fdf = new frmDesignerForm(bomTemplate);
                try
                {
                    // Stays -1 unless the designer closes with Yes, in which case it holds the
                    // form's KeyToUse.
                    commCode = -1;
                    if (DialogResult.Yes == fdf.ShowDialog())
                    {
                        commCode = fdf.KeyToUse;
                    }
                }
                catch (DataDynamics.ActiveReports.ReportException reportException)
                {
                    MessageBox.Show(reportException.Message);
                }

                if (buildDb)
                {
                    if (-1 != commCode)
                    {
                        BomDbModelExtractData[] arrExtracts = BomDbAccess.getModelExtractList();

                        if (arrExtracts.Length == 0)
                        {
                            string strOut = BomDbAccess.getPrompt(27021, "No valid model extract exists.");
                            MessageBox.Show(strOut);
                        }
                        else
                        {
                            int temp2;
                            int temp3;

                            temp2 = 0;
                            temp3 = -1;
                            // The returned code packs template key and location as key * 16 +
                            // location; for example, 37 gives key 2 and location 5.
                            temp3 = commCode / 16;
                            temp2 = commCode - (16 * temp3);
                            frmModelExtractSelection mes = new frmModelExtractSelection(strDirectory + @"\" + strName, arrExtracts);
                            if (mes.ShowDialog() == DialogResult.OK)
                            {
                                // The viewer is built from the decoded key and location together
                                // with the extract chosen in the selection dialog.
                                BomTemplate bomTemplate2 = new BomTemplate(temp3, (eReportLocation)(temp2), mes.getModelExtractKey(),
                                                       strDirectory, strName);
                                bomTemplate2.ShowBom(eModelExtractOptions.kUseFromDb, eOperation.kViewer, m_strLicence);
                                nTemplateKey = temp3;
                                _Location = (eReportLocation)(temp2);
                                m_UpdDerivedObject = bomTemplate2.UpdDerivedObject();
                                m_SavedFilePath = bomTemplate2.SavedFilePath;
                                m_templateRunName = bomTemplate2.TemplateRunName;
                                return 1;
                            }
                        }
                    }
                }
            }
            catch (System.SystemException exception)
            {
                DialogResult result = MessageBox.Show(exception.ToString(), exception.Source);
            }
            // Every path that does not reach the viewer clears the saved path, so SavedFilePath
            // reads null afterwards.
            m_SavedFilePath = null;
            return 0;
        }

        /// <summary>
        /// Builds and runs a report for a template and extract. lOper selects the operation and is
        /// set to -1 when the template is invalid. Returns 1 on every other path, including after
        /// an exception is shown.
        /// </summary>
        public int CreateBomAs(int nExtractKey,
            int lTemplate,
                                eReportLocation SourceDSN,
                                string strDirectory,
                                string strName,
                                ref int lOper,
                                string strSavedFileFullPath,
                                long lReserved1,
                                long lReserved2)
        {
            try
            {
                // Initialize logging
                BomDbAccess.Init(strDirectory + @"\" + strName);

                // The process XML from an earlier run is deleted before the new template is built.
                String sProcessXMLFullPath = BomUtils.GetProcessXMLFullPath();
                if (File.Exists(sProcessXMLFullPath))
                {
                    File.Delete(sProcessXMLFullPath);
                }

                BomTemplate bomTemplate = new BomTemplate(lTemplate, SourceDSN, nExtractKey, strDirectory, strName);
                if (!bomTemplate.isValid)
                {
                    lOper = -1;
                    return lOper;
                } 
                // For operation 2 the output path gets an .rdf extension; for example "out.pdf"
                // becomes "out.rdf".
                if (2 == lOper)
                {
                    bomTemplate.SavedFilePath = Path.ChangeExtension(strSavedFileFullPath, ".rdf");
                }

                // Extract key -1 selects the detail-drawing source; any other key reads the
                // extract from the database.
                eModelExtractOptions bomLogType = eModelExtractOptions.kUseDetailDwg;
                if ((nExtractKey != -1))
                {
                    bomLogType = eModelExtractOptions.kUseFromDb;
                }

                // lOper is cast straight to eOperation, so its numeric value must match one of
                // that enum's members.
                bomTemplate.ShowBom(bomLogType, (eOperation)lOper, m_strLicence);
                m_UpdDerivedObject = bomTemplate.UpdDerivedObject();
                m_SavedFilePath = bomTemplate.SavedFilePath;

                // Dispose is skipped when ShowBom throws, because the exception jumps to the catch
                // block.
                bomTemplate.Dispose();
            }
            catch (System.SystemException exception)
            {
                DialogResult result = MessageBox.Show(exception.ToString(), exception.Source);
            }
            return 1;
        }

        /// <summary>
        /// Returns the object from the last design or create run that reached the viewer; before
        /// any such run, it is the one made in the constructor.
        /// </summary>
        public UpdReqDerivedObject UpdDerivedObject()
        {
            return m_UpdDerivedObject;
        }
    }
}
