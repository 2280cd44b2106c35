/*
 * Turns a model-extract XmlDocument into static in-memory lists of main parts, assemblies, detail
 * drawings and items by type (beams, bent beams, compound beams, plates, gratings, articles, bolts
 * and connectors), then renders those lists as an XML file or a DSTV string through a
 * BomLogicGroupTop tree. FillModelExtractRepr must run first. It resets the lists, reads header,
 * tables, selection and parts, runs the single-part, orphan-bolt, loose-part and site-bolt passes
 * in a fixed order, totals the header and sorts everything. FillSummaryNameForGlobalObjects,
 * WriteXml and writeDstv then read and annotate what that call built. All state lives in static
 * fields, so each new fill replaces the previous model for every caller.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Windows.Forms;
using DSCROOTSCOMLib;
using System.Runtime.InteropServices;

namespace TorviTo
{
    /// <summary>
    /// All members are static, so the arrays below form one shared model. A reader sees what the
    /// latest FillModelExtractRepr call left behind, plus later changes from the split and summary
    /// passes.
    /// </summary>
    internal static class BomModelExtractRepr
    {
        /// <summary>
        /// Starts as the caller's bAssemblyLevelPresent. It is cleared after the parts are read if
        /// Assemblies holds only the empty placeholder at index 0, so the read steps see the
        /// requested value and later readers see the actual one.
        /// </summary>
        private static bool m_bAssemblyLevelPresent = false;
        /// <summary>
        /// Set at the end of the parts reading in FillModelExtractRepr: true when at least one main
        /// part survived the displayRestriction filter. isMainPartLevelPresent ignores it for DSTV
        /// templates.
        /// </summary>
        private static bool m_bMainPartLevelPresent = false;
        /// <summary>
        /// Copied from the caller. isNumPFromMPNum consults it only for template types other than
        /// kNormal, kStructuredList and kMainPartsList.
        /// </summary>
        private static bool m_bIsNumPFromMP = false;

        internal static string m_XslHeapMainpartName = "StandAloneSingleParts";

        /// <summary>
        /// Built from the tables node. getNumberOfNeccessaryBoltComponents looks bolt table keys up
        /// in it to cap the number of components an exploded bolt set yields.
        /// </summary>
        internal static BomTable m_Table;
        /// <summary>
        /// Rebuilt on every fill and used as an accumulator: main-part totals and detail-drawing
        /// counts are added into it. WriteXml and writeDstv set the template type on it before
        /// handing it to the tree.
        /// </summary>
        internal static BomHeader Header;
        /// <summary>
        /// Bit mask of visible object kinds. Every IsItemPresent call tests one eSteelObjects value
        /// against it through BomUtils, so it decides which XML parts become items at all.
        /// </summary>
        internal static int m_VisibleItemsMask;
        /// <summary>
        /// Index 0 holds an assembly with an empty name, created before any XML is read. Standalone
        /// single parts are attached to it, and the assembly flag is cleared when nothing else is
        /// added.
        /// </summary>
        internal static BomAssembly[] Assemblies;
        /// <summary>
        /// Grows one entry at a time from several sources: top-level main parts, and nested main
        /// parts not merged by number. It also gets one pseudo main part per assembly with single
        /// parts, one for standalone single parts, one for orphan site bolts, and the copies made
        /// when a main part is split.
        /// </summary>
        internal static BomMainPart[] MainParts;
        /// <summary>
        /// One entry per DetailFile node; it stays an empty array when the extract has none.
        /// </summary>
        internal static BomDetailDrawing[] DetailDrawings;

        internal static string m_strTemplateTag = "";

        /// <summary>
        /// Stays null until SetTemplateName is called; WriteXml copies it into Header.Template.
        /// </summary>
        internal static string m_strTemplateName = null;
        /// <summary>
        /// FillModelExtractRepr resets every item array to empty and extends it with Array.Resize.
        /// Indexes therefore stay stable only until the next append, and SortGlobalItems reorders
        /// the arrays at the end of the fill.
        /// </summary>
        internal static BomBeamItem[] BomBeams;
        internal static BomCompoundBeamItem[] BomCompoundBeams;
        internal static BomPlateItem[] BomPlates;
        internal static BomBoltItem[] BomBolts; // as Assembly level bolts
        /// <summary>
        /// Filled by AppendOrphanObjects and regroupAndAssignTempOrphanBolts, then expanded per
        /// equal part by ComputeAllConnectedMPsForSiteBolts.
        /// </summary>
        internal static BomBoltItem[] BomBoltsSite; // as Mainpart level bolts
        internal static BomBentBeamItem[] BomBentBeams;
        internal static BomConnectorPatternItem[] BomConnectors;
        internal static BomArticleItem[] BomArticles;
        internal static BomGratingItem[] BomGratings;
        /// <summary>
        /// Selects the structure BomLogicGroup.createAllStructure builds. It also switches
        /// behaviour in isNumPFromMPNum, isTemplateStructured, IsDstvTemplate and
        /// FillSummaryNameForGlobalObjects.
        /// </summary>
        internal static eTemplateType m_BomTemplateType;

        /// <summary>
        /// Kernel text handed to the summary builder for beams, bent beams and compound beams. It
        /// defaults to "%IName" when the caller passes null.
        /// </summary>
        internal static string m_strBeamSumName;
        /// <summary>
        /// Plate kernel. When the caller passes null it is derived from
        /// BomDbAccess.C300_TypeExtern; if that yields nothing, the field keeps the value from an
        /// earlier fill.
        /// </summary>
        internal static string m_strPlateSumName;
        /// <summary>
        /// Grating kernel; defaults to "%IName" like the beam kernel.
        /// </summary>
        internal static string m_strGratingSumName;
        /// <summary>
        /// The caller's mapping values ordered by the keys "0", "1" and so on, or null when the
        /// dictionary is empty. WriteXml passes it to evaluateTokens.
        /// </summary>
        internal static string[] m_MappingList;
        /// <summary>
        /// The id attribute text of every selection Object node, in document order; nodes without
        /// an id are skipped.
        /// </summary>
        internal static string[] m_SelectionObjs;

        /// <summary>
        /// Until the end of the parts reading this returns the caller's request. Afterwards it
        /// returns false whenever no real assembly was collected.
        /// </summary>
        internal static bool isAssemblyLevelPresent()
        {
            return m_bAssemblyLevelPresent;
        }

        /// <summary>
        /// DSTV templates always report a main-part level, even when the extract yields no main
        /// parts.
        /// </summary>
        internal static bool isMainPartLevelPresent()
        {
            if (IsDstvTemplate())
                return true;

            return m_bMainPartLevelPresent;
        }

        /// <summary>
        /// The three structured template types always answer true; every other type follows the
        /// caller's flag. The same three types make isTemplateStructured true.
        /// </summary>
        internal static bool isNumPFromMPNum()
        {
            if (m_BomTemplateType == eTemplateType.kNormal ||
                m_BomTemplateType == eTemplateType.kStructuredList ||
                m_BomTemplateType == eTemplateType.kMainPartsList)
                return true;

            return m_bIsNumPFromMP;
        }


        /// <summary>
        /// Create advanced data structures for the model extract. 
        /// </summary>
        /// <param name="modelExtractName">The name of the used model extract file.</param>
        /// <param name="modelExtractDoc">The xml document which holds the content of the model extract.</param>
        /// <param name="VisibleItemsMask">Tells about the visibility of the items in the bom</param>
        /// <param name="_mappingList">This array holds the elements which should appear in the SummaryName property of each item.</param>
        internal static void FillModelExtractRepr(string modelExtractName, XmlDocument modelExtractDoc, int VisibleItemsMask, eTemplateType templateType,
                                                    bool bAssemblyLevelPresent, bool bIsNumPFromMP,
                                                    string strBeamSumName, string strPlateSumName, string strGratingSumName,
                                                    ref Dictionary<string, object> _mappingList, string strTemplateTag)
        {
            m_strTemplateTag = strTemplateTag;

            // Entries are read by the string keys "0" up to Count-1, not by enumeration, so order
            // comes from the key numbers. A missing key leaves null in its slot, because
            // TryGetValue sets o to null. A value that is not a string makes the cast throw.
            // Example: {"1":"ILength","0":"IName"} gives ["IName","ILength"].
            if (_mappingList.Count > 0)
            {
                m_MappingList = new string[_mappingList.Count];
                for (int i = 0; i < _mappingList.Count; i++)
                {
                    object o;
                    _mappingList.TryGetValue(i.ToString(), out o);
                    m_MappingList[i] = (String)o;
                }
            }
            else
                m_MappingList = null;


            // Mask and template type must be set before anything below calls IsItemPresent or a
            // template check, because the parts passes filter on them.
            m_VisibleItemsMask = VisibleItemsMask;
            m_BomTemplateType = templateType;

            // These flags steer the parts reading below. m_bAssemblyLevelPresent may be cleared
            // again once the real assembly count is known.
            m_bAssemblyLevelPresent = bAssemblyLevelPresent;
            m_bIsNumPFromMP = bIsNumPFromMP;

            if (strBeamSumName == null)
                m_strBeamSumName = "%IName";
            else
                m_strBeamSumName = strBeamSumName;

            // Without a plate kernel, the part of BomDbAccess.C300_TypeExtern before its first '%'
            // is kept and "%IThick" is appended. Example: a value "AB%CD" gives "AB%IThick". When
            // the value is null or has no '%', m_strPlateSumName is not assigned here and keeps
            // its previous content.
            if (strPlateSumName == null)
            {
                String strType = BomDbAccess.C300_TypeExtern;
                if (strType != null && strType.IndexOf('%') > -1)
                {
                    strType = strType.Substring(0, strType.IndexOf('%'));
                    m_strPlateSumName = strType + "%IThick";
                }
            }
            else
                m_strPlateSumName = strPlateSumName;

            if (strGratingSumName == null)
                m_strGratingSumName = "%IName";
            else
                m_strGratingSumName = strGratingSumName;

            /// initialize with empty, then resize and add
            BomBentBeams = new BomBentBeamItem[0];
            // Resetting every item list keeps items from a previous extract out of this one, since
            // the passes below only ever append.
            BomBeams = new BomBeamItem[0];
            BomCompoundBeams = new BomCompoundBeamItem[0];
            BomPlates = new BomPlateItem[0];
            BomBolts = new BomBoltItem[0];
            BomBoltsSite = new BomBoltItem[0];
            BomArticles = new BomArticleItem[0];
            BomConnectors = new BomConnectorPatternItem[0];
            BomGratings = new BomGratingItem[0];

            /// Header information.
            XmlNode node = modelExtractDoc.SelectSingleNode("//modelExtract/header");
            // Header starts fresh for each fill, so the totals added near the end of this method
            // describe only this extract.
            Header = new BomHeader(node, modelExtractName);

            /// Tables
            node = modelExtractDoc.SelectSingleNode("//modelExtract/tables");
            m_Table = new BomTable(node);

            /// Globl items - first assembly is empty. 
            Assemblies = new BomAssembly[1];
            // The placeholder is created before any XML is read. FillXslProcessedModelExtract
            // reaches Assemblies[0] without a check, and SortGlobalItems sorts assemblies only
            // when more than this one entry exists.
            Assemblies[0] = new BomAssembly("");

            /// Global mainparts.
            MainParts = new BomMainPart[0];

            /// Global detail drawings
            DetailDrawings = new BomDetailDrawing[0];


            // Selection ids are collected by growing the array one slot per Object node that has
            // an id.
            m_SelectionObjs = new String[0];

            XmlNodeList nlis = modelExtractDoc.SelectNodes("//modelExtract/selection/Objects/Object");
            foreach (XmlNode ni in nlis)
            {
                XmlAttribute attrId = BomUtils.FindAttributeByName(ni.Attributes, "id");
                if (attrId != null)
                {
                    String strId = attrId.InnerXml;
                    Array.Resize(ref m_SelectionObjs, m_SelectionObjs.Length + 1);
                    m_SelectionObjs.SetValue(strId, m_SelectionObjs.Length - 1);
                }
            }

            /// 1.st step -> get global mainpart list from root
            XmlNodeList assemblyNodeList;
            // Step one reads only mainpart elements directly under parts; nested ones are handled
            // in step two.
            assemblyNodeList = modelExtractDoc.SelectNodes("//modelExtract/parts/mainpart");
            foreach (XmlNode assembly in assemblyNodeList)
            {
                bool bDone = false;
                // Every top-level mainpart node is parsed, even when it is skipped right
                // afterwards.
                BomMainPart myMainPart = new BomMainPart(assembly);

                // Main parts with displayRestriction 1 are dropped entirely: they neither create
                // an assembly nor enter MainParts.
                if (myMainPart.displayRestriction == 1)
                {
                    //MainPart with  out-dates
                    bDone = true;
                }

                //check if mainpart is immaterial->if so we have to create an assemblylevel
                if (!bDone)
                {
                    // With the assembly level on, an immaterial top-level main part adds an
                    // assembly named after its denotation. The main part itself is still appended
                    // below.
                    if (myMainPart.IsImmaterial && isAssemblyLevelPresent())
                    {
                        BomAssembly myAssembly = new BomAssembly(myMainPart.denotation);
                        Array.Resize(ref Assemblies, Assemblies.Length + 1);
                        Assemblies.SetValue(myAssembly, Assemblies.Length - 1);
                    }
                }

                if (!bDone)
                {
                    Array.Resize(ref MainParts, MainParts.Length + 1);
                    MainParts.SetValue(myMainPart, MainParts.Length - 1);
                }
            }

            /// 2.nd step -> get items of each assembly from root
            assemblyNodeList = modelExtractDoc.SelectNodes("//modelExtract/parts/assembly");
            // Step two walks assembly elements. Each may add itself to Assemblies and always
            // contributes its nested main parts.
            foreach (XmlNode assembly in assemblyNodeList)
            {
                /// get current assembly and append to global assembly list
                BomAssembly myAssembly = new BomAssembly(assembly);
                // Without an assembly level the assembly is not listed, but its main parts are
                // still processed.
                if (isAssemblyLevelPresent())
                {
                    Array.Resize(ref Assemblies, Assemblies.Length + 1);
                    Assemblies.SetValue(myAssembly, Assemblies.Length - 1);
                }

                /// collect all mainparts of current assembly
                XmlNodeList sectionNodeList = assembly.SelectNodes("mainpart");
                foreach (XmlNode section in sectionNodeList)
                {
                    bool bForcedDone = false;
                    // Nested main parts go through the same displayRestriction filter as the
                    // top-level ones.
                    BomMainPart myMainPart = new BomMainPart(section);

                    if (myMainPart.displayRestriction == 1)
                    {
                        //MainPart with  out-dates
                        bForcedDone = true;
                    }

                    if (!bForcedDone)
                    {
                        // Get index of global mainpart & adapt data if needed in structured plan
                        int iGlobIndex = -1;
                        // Without an assembly level, a nested main part whose Num equals an
                        // existing global entry is merged into it; if several entries share the
                        // number, the last match wins. With an assembly level no lookup happens:
                        // iGlobIndex stays -1, and every nested main part is appended carrying its
                        // assembly's name.
                        if (!isAssemblyLevelPresent())
                        {
                            // bottom section are separated by mainpart
                            for (int j = 0; j < MainParts.Length; j++)
                            {
                                // Matching is by Num only; the assembly the main part came from
                                // plays no part.
                                if (MainParts[j].Num == myMainPart.Num)
                                {
                                    /// found the mainpart -> save the global ID. Note: this index ist needed in the next steps.
                                    iGlobIndex = j;
                                }
                            }
                        }
                        else
                        {
                            // Structured plan - adapt name of MainPart
                            myMainPart.AssemblyName = myAssembly.Name;
                        }

                        // Example: a global "M1" with Quantity 2 and a nested "M1" with Quantity 3
                        // leave one entry with Quantity 5. XQuantity is added the same way.
                        if (iGlobIndex == -1)
                        {
                            /// mainpart was not found so far -> add the mainpart
                            Array.Resize(ref MainParts, MainParts.Length + 1);
                            MainParts.SetValue(myMainPart, MainParts.Length - 1);
                        }
                        else
                        {
                            /// mainpart was found -> add the local quantities to the global quantities-
                            /// doing so we have all quantities accumulated in the global mainpart list.
                            MainParts[iGlobIndex].Quantity += myMainPart.Quantity;
                            MainParts[iGlobIndex].XQuantity += myMainPart.XQuantity;
                        }
                    }
                }
            }
            // Counted after both steps, before the passes below add pseudo main parts, so only
            // main parts read from the XML set the flag.
            if (MainParts.Length > 0)
                m_bMainPartLevelPresent = true;
            else
                m_bMainPartLevelPresent = false;

            // An assembly list holding only the empty placeholder means no assembly level,
            // whatever the caller asked for.
            if (Assemblies.Length <= 1)
                m_bAssemblyLevelPresent = false;

            // The passes run in this order on the shared lists. The single-part pass appends
            // pseudo main parts and items. The orphan pass appends one more main part, fills
            // BomBoltsSite and may split main parts. The loose-part pass appends unnumbered parts.
            // The site-bolt pass expands the BomBoltsSite entries the orphan pass produced, so it
            // has to come after it.
            FillXslProcessedModelExtract(modelExtractDoc);

            AppendOrphanObjects(modelExtractDoc);
            AppendUnNumberedObjects(modelExtractDoc);
            ComputeAllConnectedMPsForSiteBolts();

            // Header totals are summed after all passes, so pseudo and split main parts contribute
            // with their prorated values.
            foreach (BomMainPart mainPart in MainParts)
            {
                
                Header.MainAmount ++;

                
                Header.Amount += mainPart.TotalAmount;
                // Bolt amounts come from each main part's AmountBolts; the item arrays are not
                // scanned here.
                Header.AmountBolts += mainPart.AmountBolts;
                Header.Weight += mainPart.TotalWeight;
                Header.ExactWeight += mainPart.TotalExactWeight;
                Header.Paint += mainPart.TotalPaint;
                Header.Price += mainPart.TotalPrice;
            }

            /// 3.rd step -> get the detail drawings from root
            assemblyNodeList = modelExtractDoc.SelectNodes("//modelExtract/DerivedDocuments/Details/DetailFile");
            // Drawing counts are gathered only when DetailFile nodes exist; otherwise Header keeps
            // the counts it was constructed with.
            if (assemblyNodeList.Count > 0)
            {
                DetailDrawings = new BomDetailDrawing[assemblyNodeList.Count];
                // NumberOfDrawings is reset and then counts only drawings whose kind is visible.
                // Every DetailFile still gets an entry in DetailDrawings.
                Header.NumberOfDrawings = 0;
                // Visibility of main-part, single-part and overview objects is checked once,
                // outside the loop.
                bool bIsDetailDrawingForMp = IsItemPresent(eSteelObjects.kMainPartObject);
                bool bIsDetailDrawingForSp = IsItemPresent(eSteelObjects.kSinglePartObject);
                bool bIsDetailDrawingForOv = IsItemPresent(eSteelObjects.kOverviewObject);

                for (int i = 0; i < assemblyNodeList.Count; i++)
                {
                    DetailDrawings[i] = new BomDetailDrawing(assemblyNodeList[i]);
                    // && binds tighter than ||, so each line reads as "this drawing kind is
                    // visible and the drawing has that type". DrawingType must be integer text,
                    // because int.Parse throws on anything else. Example: with only main-part
                    // objects visible, a drawing of type kSinglepart is stored but not counted.
                    if (bIsDetailDrawingForMp && (int.Parse(DetailDrawings[i].DrawingType) == (int)eDrawingType.kMainPart)
                        || bIsDetailDrawingForSp && (int.Parse(DetailDrawings[i].DrawingType) == (int)eDrawingType.kSinglepart)
                        || bIsDetailDrawingForOv && (int.Parse(DetailDrawings[i].DrawingType) == (int)eDrawingType.kOverview)
                            )
                    {
                        // The part, overview and detail counts inside a drawing are added only for
                        // drawings that pass the type filter.
                        Header.NumberOfMPs += DetailDrawings[i].nrMainParts;
                        Header.NumberOfSPs += DetailDrawings[i].nrSingleParts;
                        Header.NumberOfOverviews += DetailDrawings[i].nrOverviews;
                        Header.NumberOfDetails += DetailDrawings[i].DetailObjects.Length;
                        Header.NumberOfDrawings++;
                    }

                }
            }

            // Set to the final number of MainParts entries, which includes the pseudo and split
            // main parts added above.
            Header.MainAmount = MainParts.Length;
            
            // Sorting comes last so sort keys are built from the final items and main parts, after
            // splitting has appended its copies.
            SortGlobalItems();
        }

        /// <summary>
        /// Adds part elements that sit directly under parts, outside any main part or singlepart,
        /// as items with Quantity 1. It applies the same visibility filters as FillXslSingleParts.
        /// Parts whose class attribute is missing or matches no case are ignored.
        /// </summary>
        internal static void AppendUnNumberedObjects(XmlDocument bomXml)
        {
            long lDef = 1;
            long lMainPartId = 0;

            // Each part node is moved into a new wrapper below, which takes it away from its
            // parent. Working on a clone leaves the caller's document intact, and
            // FillModelExtractRepr still reads detail drawings from it after this call.
            XmlDocument clonedBom = (XmlDocument)bomXml.Clone();

            XmlNodeList partNodeList = clonedBom.SelectNodes("//modelExtract/parts/part");

            foreach (XmlNode modelNode in partNodeList)
            {
                // A missing class attribute leaves strType empty, which matches no case, so the
                // part is ignored.
                XmlAttribute typeAttr = BomUtils.FindAttributeByName(modelNode.Attributes, "class");
                string strType = "";
                if (typeAttr != null)
                    strType = typeAttr.Value;

                // The wrapper gives the item constructors a container whose child is the part, the
                // same shape as the singlepart nodes FillXslSingleParts hands over.
                XmlNode parentNode = clonedBom.CreateNode(XmlNodeType.Element, "part", "");
                parentNode.AppendChild(modelNode);

                switch (strType)
                {
                    case "Beam":
                        // A beam item is built when any beam-like kind is visible. With kBeam
                        // visible, every beam usedForList accepts is kept. Otherwise a beam is
                        // kept only if it has a valid saw cut (when kBeamWithSawCuts is visible)
                        // or holes (when kBeamWithHoles is visible). Example: with only
                        // kCompoundBeam visible, a plain beam is built but never added.
                        if (IsItemPresent(eSteelObjects.kBeam) || IsItemPresent(eSteelObjects.kCompoundBeam) || IsItemPresent(eSteelObjects.kBeamWithSawCuts) || IsItemPresent(eSteelObjects.kBeamWithHoles))
                        {
                            // Loose parts are constructed with lMainPartId 0, where
                            // FillXslSingleParts passes 1.
                            BomBeamItem beam = new BomBeamItem(parentNode, lMainPartId, null);

                            bool bObjAdded = true;
                            if (!IsItemPresent(eSteelObjects.kBeam))
                                bObjAdded = ((IsItemPresent(eSteelObjects.kBeamWithSawCuts)
                                                    && beam.HasValidSawCut)
                                                || (IsItemPresent(eSteelObjects.kBeamWithHoles)
                                                    && beam.hasHoles()));

                            // Quantity is forced to lDef, which is 1, for every loose part,
                            // whatever the node holds.
                            beam.Quantity = lDef;
                            if (beam.usedForList() && bObjAdded)
                            {
                                Array.Resize(ref BomBeams, BomBeams.Length + 1);
                                BomBeams.SetValue(beam, BomBeams.Length - 1);
                            }
                        }// End of Beam
                        break;

                    case "BentBeam":
                        if (IsItemPresent(eSteelObjects.kBentBeam))
                        {
                            BomBentBeamItem beam = new BomBentBeamItem(parentNode, lMainPartId, null);

                            beam.Quantity = lDef;
                            if (beam.usedForList())
                            {
                                Array.Resize(ref BomBentBeams, BomBentBeams.Length + 1);
                                BomBentBeams.SetValue(beam, BomBentBeams.Length - 1);
                            }
                        }// End of BentBeam
                        break;

                    case "CompoundBeam":
                    // Both spellings of the class value are mapped to compound beams.
                    case "CoumpoundBeam":
                        // Compound beams are kept when either plain beams or compound beams are
                        // visible.
                        if (IsItemPresent(eSteelObjects.kBeam) || IsItemPresent(eSteelObjects.kCompoundBeam))
                        {
                            BomCompoundBeamItem beam = new BomCompoundBeamItem(parentNode, lMainPartId, null);

                            beam.Quantity = lDef;
                            if (beam.usedForList())
                            {
                                Array.Resize(ref BomCompoundBeams, BomCompoundBeams.Length + 1);
                                BomCompoundBeams.SetValue(beam, BomCompoundBeams.Length - 1);
                            }
                        }// End of CoumpoundBeam

                        break;
                    case "Grating":
                        if (IsItemPresent(eSteelObjects.kGrating))
                        {
                            BomGratingItem grating = new BomGratingItem(parentNode, lMainPartId, null);

                            grating.Quantity = lDef;
                            if (grating.usedForList())
                            {
                                Array.Resize(ref BomGratings, BomGratings.Length + 1);
                                BomGratings.SetValue(grating, BomGratings.Length - 1);
                            }
                        }// End of Grating
                        break;

                    case "Plate":
                        if (IsItemPresent(eSteelObjects.kPlate))
                        {
                            BomPlateItem plate = new BomPlateItem(parentNode, lMainPartId, null);

                            plate.Quantity = lDef;
                            if (plate.usedForList())
                            {
                                Array.Resize(ref BomPlates, BomPlates.Length + 1);
                                BomPlates.SetValue(plate, BomPlates.Length - 1);
                            }
                        }// End of Plate
                        break;

                    // Parts of class SpecialPart become article items, kept only when articles are
                    // visible.
                    case "SpecialPart":
                        if (IsItemPresent(eSteelObjects.kArticle))
                        {
                            BomArticleItem article = new BomArticleItem(parentNode, lMainPartId, null);

                            article.Quantity = lDef;
                            if (article.usedForList())
                            {
                                Array.Resize(ref BomArticles, BomArticles.Length + 1);
                                BomArticles.SetValue(article, BomArticles.Length - 1);
                            }
                        }
                        break;
                } // End of switch typeAttr.InnerXml
            } // End of XmlNodeList partNodeList
        }




        /// <summary>
        /// Each item first builds its lexical sort string, then each array is quick-sorted over its
        /// full index range; an empty array passes -1 as the upper bound. Bolts, site bolts and
        /// connectors are not sorted here.
        /// </summary>
        private static void SortGlobalItems()
        {
            for (int i = 0; i < BomBeams.Length; i++)
                BomBeams[i].BuildLexSortingString(true);

            for (int i = 0; i < BomBentBeams.Length; i++)
                BomBentBeams[i].BuildLexSortingString(true);

            for (int i = 0; i < BomCompoundBeams.Length; i++)
                BomCompoundBeams[i].BuildLexSortingString(true);

            for (int i = 0; i < BomPlates.Length; i++)
                BomPlates[i].BuildLexSortingString(true);

            for (int i = 0; i < BomGratings.Length; i++)
                BomGratings[i].BuildLexSortingString(true);

            for (int i = 0; i < BomArticles.Length; i++)
                BomArticles[i].BuildLexSortingString(true);

            // A fresh item of the matching type is created for each array and passed by ref to its
            // sort call.
            BomItem bi = new BomBeamItem();
            BomUtils.QSortBomItems(BomBeams, 0, BomBeams.Length - 1, ref bi, false);
            bi = new BomBentBeamItem();
            BomUtils.QSortBomItems(BomBentBeams, 0, BomBentBeams.Length - 1, ref bi, false);
            bi = new BomCompoundBeamItem();
            BomUtils.QSortBomItems(BomCompoundBeams, 0, BomCompoundBeams.Length - 1, ref bi, false);
            bi = new BomPlateItem();
            BomUtils.QSortBomItems(BomPlates, 0, BomPlates.Length - 1, ref bi, false);
            bi = new BomGratingItem();
            BomUtils.QSortBomItems(BomGratings, 0, BomGratings.Length - 1, ref bi, false);
            bi = new BomArticleItem();
            BomUtils.QSortBomItems(BomArticles, 0, BomArticles.Length - 1, ref bi, false);
            // Main parts are sorted only when at least one exists, because MainParts[0] is copied
            // to build the ref argument.
            if (MainParts.Length > 0)
            {
                for (int i = 0; i < MainParts.Length; i++)
                    MainParts[i].BuildMPLexSortingString();
                BomMainPart mainPart = new BomMainPart(MainParts[0]);
                BomUtils.QSortMainParts(MainParts, 0, MainParts.Length - 1, ref mainPart);
            }

            // Assemblies are sorted only when real ones exist beside the empty placeholder. The
            // placeholder is sorted with them and may move away from index 0.
            if (Assemblies.Length > 1)
            {
                BomAssembly iAssem = new BomAssembly("");
                BomUtils.QSortAssemblies(Assemblies, 0, Assemblies.Length - 1, ref iAssem);
            }
        }



        /// <summary>
        /// For each item a summary name will be calculated used to merge similar items.
        /// </summary>
        /// <returns>true = success; false = error</returns>
        internal static bool FillSummaryNameForGlobalObjects(ref BomUnits bomUnits)
        {
            if (m_BomTemplateType != eTemplateType.kNormal && m_BomTemplateType != eTemplateType.kSummaryList
                && m_BomTemplateType != eTemplateType.kSummaryTypesList)
                return false;

            // Beams, bent beams and compound beams all use the beam kernel.
            for (int i = 0; i < BomBeams.Length; i++)
                FindSummaryNameBeam(ref m_strBeamSumName, ref BomBeams[i], ref bomUnits);

            for (int i = 0; i < BomBentBeams.Length; i++)
                FindSummaryNameBentBeam(ref m_strBeamSumName, ref BomBentBeams[i], ref bomUnits);

            for (int i = 0; i < BomCompoundBeams.Length; i++)
            {
                // The compound beam goes through a BomBeamItem local because a ref argument must
                // match the parameter type exactly. The local refers to the same object, so the
                // Summary set inside lands on the array element.
                BomBeamItem compoundBeam = BomCompoundBeams[i];
                FindSummaryNameBeam(ref m_strBeamSumName, ref compoundBeam, ref bomUnits);
            }

            for (int i = 0; i < BomPlates.Length; i++)
                FindSummaryNamePlate(ref m_strPlateSumName, ref BomPlates[i], ref bomUnits);

            for (int i = 0; i < BomGratings.Length; i++)
                FindSummaryNameGrating(ref m_strGratingSumName, ref BomGratings[i], ref bomUnits);

            // Bolt summaries are a plain concatenation without separators. Example: set "S",
            // standard "N", diameter 16, length 60, material "M" and an empty coating give
            // "SN1660M". Site bolts below are built the same way.
            for (int i = 0; i < BomBolts.Length; i++)
                BomBolts[i].Summary = BomBolts[i].SetName +
                                            BomBolts[i].Standard +
                                                BomBolts[i].Diameter.ToString() +
                                                    BomBolts[i].BoltLength.ToString() +
                                                        BomBolts[i].MaterialName +
                                                            BomBolts[i].CoatingName;

            for (int i = 0; i < BomBoltsSite.Length; i++)
                BomBoltsSite[i].Summary = BomBoltsSite[i].SetName +
                                            BomBoltsSite[i].Standard +
                                                BomBoltsSite[i].Diameter.ToString() +
                                                    BomBoltsSite[i].BoltLength.ToString() +
                                                        BomBoltsSite[i].MaterialName +
                                                            BomBoltsSite[i].CoatingName;

            // Every connector gets the same summary, entry 6 of BomDbAccess.SteelObjectNames.
            for (int i = 0; i < BomConnectors.Length; i++)
                BomConnectors[i].Summary = BomDbAccess.SteelObjectNames[6];

            return true;
        }


        /// <summary>
        /// For every assembly element with singlepart children, this flags the assemblies of that
        /// name and appends a pseudo main part named after the assembly. It then adds the single
        /// parts as items tied to that main part. Singlepart elements directly under parts are
        /// handled the same way under the empty-named placeholder assembly. The method always
        /// returns true.
        /// </summary>
        private static bool FillXslProcessedModelExtract(XmlDocument bomSrcXml)
        {
            XmlNodeList assemblyNodeList;
            assemblyNodeList = bomSrcXml.SelectNodes("//modelExtract/parts/assembly");
            foreach (XmlNode assembly in assemblyNodeList)
            {
                // Only assemblies that actually contain singlepart children get a pseudo main
                // part.
                XmlNodeList singlePartsList = assembly.SelectNodes("singlepart");
                if (singlePartsList.Count != 0)
                {
                    // A second BomAssembly is read from the node only to obtain its Name; list
                    // entries with that name are flagged, not replaced.
                    BomAssembly itemAssembly = new BomAssembly(assembly);

                    foreach (BomAssembly iAssem in Assemblies)
                    {
                        if (iAssem.Name == itemAssembly.Name)
                            iAssem.bXslContainsSingleparts = true;
                    }

                    // The pseudo main part is built from the assembly name alone, not from an XML
                    // node. Name, BasePart, Id and AssemblyName all carry that name.
                    BomMainPart iMainPart = new BomMainPart(itemAssembly.Name);
                    iMainPart.Num = "";
                    // Num becomes 50 spaces rather than a part number, and Quantity and XQuantity
                    // are both fixed at 1.
                    for (int j = 0; j < 50; j++)
                    {
                        iMainPart.Num += " ";
                    }
                    iMainPart.BasePart = itemAssembly.Name;
                    iMainPart.BasePartName = "-";
                    iMainPart.AssemblyName = itemAssembly.Name;
                    iMainPart.Id = itemAssembly.Name;
                    iMainPart.Quantity = 1;
                    iMainPart.XQuantity = 1;

                    Array.Resize(ref MainParts, MainParts.Length + 1);
                    MainParts.SetValue(iMainPart, MainParts.Length - 1);

                    // The items get the assembly name as MainPartId, which equals the BasePart and
                    // Id set just above.
                    FillXslSingleParts(singlePartsList, itemAssembly.Name);
                }
            }

            XmlNodeList StandAloneSinglepartsList = bomSrcXml.SelectNodes("//modelExtract/parts/singlepart");
            // The placeholder is flagged even when no standalone single parts exist.
            Assemblies[0].bXslContainsSingleparts = true;
            if (StandAloneSinglepartsList.Count > 0)
            {
                BomMainPart iMainPart = new BomMainPart(Assemblies[0].Name);
                iMainPart.Num = "";
                for (int j = 0; j < 50; j++)
                {
                    iMainPart.Num += " ";
                }
                iMainPart.BasePart = Assemblies[0].Name;
                iMainPart.BasePartName = "-";
                iMainPart.AssemblyName = Assemblies[0].Name;
                iMainPart.Id = Assemblies[0].Name;
                iMainPart.Quantity = 1;
                iMainPart.XQuantity = 1;

                Array.Resize(ref MainParts, MainParts.Length + 1);
                MainParts.SetValue(iMainPart, MainParts.Length - 1);

                // The empty name passed here equals the placeholder's name, so these items point
                // at the pseudo main part built just above.
                FillXslSingleParts(StandAloneSinglepartsList, "");
            }

            return true;
        }



        /// <summary>
        /// Reads the class from the first part child of each singlepart and builds the matching
        /// item from the whole singlepart node, passing 1 as the second argument. Each singlepart
        /// must contain at least one part element, because partNodeList[0] is used without a check.
        /// Visibility filters are the same as in AppendUnNumberedObjects, and the method always
        /// returns true.
        /// </summary>
        private static bool FillXslSingleParts(XmlNodeList singlePartsList, String assemblyName)
        {
            foreach (XmlNode singlepart in singlePartsList)
            {
                XmlNodeList partNodeList = singlepart.SelectNodes("part");

                string strType = "";
                // Only the first part child decides the item type; any further part children reach
                // the constructor as part of the singlepart node.
                XmlAttribute typeAttr = BomUtils.FindAttributeByName(partNodeList[0].Attributes, "class");
                if (typeAttr != null)
                    strType = typeAttr.Value;

                switch (strType)
                {
                    case "Beam":
                        if (IsItemPresent(eSteelObjects.kBeam)
                            || IsItemPresent(eSteelObjects.kCompoundBeam)
                            || IsItemPresent(eSteelObjects.kBeamWithSawCuts)
                            || IsItemPresent(eSteelObjects.kBeamWithHoles))
                        {
                            // Unlike loose parts, Quantity is not overridden here. MainPartId,
                            // MainPartNum and strXslAssemblyName all receive the assembly name,
                            // which is empty for standalone single parts.
                            BomBeamItem beamItem = new BomBeamItem(singlepart, 1, null);
                            beamItem.MainPartId = assemblyName;
                            beamItem.MainPartNum = assemblyName;
                            beamItem.strXslAssemblyName = assemblyName;
                            bool bObjAdded = true;
                            // The same beam filter as for loose parts: without kBeam, only beams
                            // with a valid saw cut or holes are kept, depending on which of those
                            // kinds is visible.
                            if (!IsItemPresent(eSteelObjects.kBeam))
                                bObjAdded = ((IsItemPresent(eSteelObjects.kBeamWithSawCuts)
                                                    && beamItem.HasValidSawCut)
                                                || (IsItemPresent(eSteelObjects.kBeamWithHoles)
                                                    && beamItem.hasHoles()));
                            if (beamItem.usedForList() && bObjAdded)
                            {
                                Array.Resize(ref BomBeams, BomBeams.Length + 1);
                                BomBeams.SetValue(beamItem, BomBeams.Length - 1);
                            }
                        }
                        break;

                    case "BentBeam":
                        if (IsItemPresent(eSteelObjects.kBentBeam))
                        {
                            BomBentBeamItem beamItem = new BomBentBeamItem(singlepart, 1, null);

                            beamItem.MainPartId = assemblyName;
                            beamItem.MainPartNum = assemblyName;
                            beamItem.strXslAssemblyName = assemblyName;

                            if (beamItem.usedForList())
                            {
                                Array.Resize(ref BomBentBeams, BomBentBeams.Length + 1);
                                BomBentBeams.SetValue(beamItem, BomBentBeams.Length - 1);
                            }
                        }
                        break;

                    case "CompoundBeam":
                    case "CoumpoundBeam":
                        // Compound beams need either plain or compound beams to be visible, the
                        // same rule as for loose parts.
                        if (IsItemPresent(eSteelObjects.kBeam)
                            || IsItemPresent(eSteelObjects.kCompoundBeam))
                        {
                            BomCompoundBeamItem beamItem = new BomCompoundBeamItem(singlepart, 1, null);

                            beamItem.MainPartId = assemblyName;
                            beamItem.MainPartNum = assemblyName;
                            beamItem.strXslAssemblyName = assemblyName;

                            if (beamItem.usedForList())
                            {
                                Array.Resize(ref BomCompoundBeams, BomCompoundBeams.Length + 1);
                                BomCompoundBeams.SetValue(beamItem, BomCompoundBeams.Length - 1);
                            }
                        }
                        break;

                    case "Plate":
                        if (IsItemPresent(eSteelObjects.kPlate))
                        {
                            BomPlateItem plateItem = new BomPlateItem(singlepart, 1, null);

                            plateItem.MainPartId = assemblyName;
                            plateItem.MainPartNum = assemblyName;
                            plateItem.strXslAssemblyName = assemblyName;

                            if (plateItem.usedForList())
                            {
                                Array.Resize(ref BomPlates, BomPlates.Length + 1);
                                BomPlates.SetValue(plateItem, BomPlates.Length - 1);
                            }
                        }
                        break;

                    case "Grating":
                        if (IsItemPresent(eSteelObjects.kGrating))
                        {
                            BomGratingItem gratingItem = new BomGratingItem(singlepart, 1, null);

                            gratingItem.MainPartId = assemblyName;
                            gratingItem.MainPartNum = assemblyName;
                            gratingItem.strXslAssemblyName = assemblyName;

                            if (gratingItem.usedForList())
                            {
                                Array.Resize(ref BomGratings, BomGratings.Length + 1);
                                BomGratings.SetValue(gratingItem, BomGratings.Length - 1);
                            }
                        }
                        break;

                    case "SpecialPart":
                        if (IsItemPresent(eSteelObjects.kArticle))
                        {
                            BomArticleItem articleItem = new BomArticleItem(singlepart, 1, null);

                            articleItem.MainPartId = assemblyName;
                            articleItem.MainPartNum = assemblyName;
                            articleItem.strXslAssemblyName = assemblyName;

                            if (articleItem.usedForList())
                            {
                                Array.Resize(ref BomArticles, BomArticles.Length + 1);
                                BomArticles.SetValue(articleItem, BomArticles.Length - 1);
                            }
                        }
                        break;
                } // End of switch typeAttr.InnerXml
            }
            return true;
        }

        /// <summary>
        /// True for the same three template types for which isNumPFromMPNum always answers true.
        /// </summary>
        internal static bool isTemplateStructured()
        {
            if (m_BomTemplateType == eTemplateType.kNormal ||
                m_BomTemplateType == eTemplateType.kStructuredList ||
                m_BomTemplateType == eTemplateType.kMainPartsList)
                return true;

            return false;
        }


        /// <summary>
        /// Writes the process XML file at BomUtils.GetProcessXMLFullPath and returns the tree it
        /// was written from. Header first receives the template name and type, so SetTemplateName
        /// must run beforehand for the name to appear. The tree steps run in a fixed order: values
        /// per item, grouping of identical children, values per group, token evaluation with
        /// m_MappingList, then writing.
        /// </summary>
        internal static BomLogicGroupTop WriteXml(ref BomUnits bomUnits)
        {
            LogicSummaryInfo parentInfo = new LogicSummaryInfo();
            Header.Template = m_strTemplateName;
            Header.TemplateType = (int)m_BomTemplateType;

            // Encoding.Unicode writes UTF-16; a file already at that path is overwritten.
            XmlTextWriter writer = new XmlTextWriter(BomUtils.GetProcessXMLFullPath(), Encoding.Unicode);
            writer.WriteStartDocument();
            writer.WriteComment("Xml by Welvidex");
            BomLogicGroupTop root = BomLogicGroup.createAllStructure(m_BomTemplateType);
            root.setHeader(Header);
            root.calculateValuesForItems();
            // writeDstv runs the same first four tree steps in the same order but skips token
            // evaluation.
            root.groupIdenticalChildren();
            root.calculateValues();
            root.evaluateTokens(m_MappingList, ref bomUnits);
            root.writeXml(ref writer, ref bomUnits, ref parentInfo);
            writer.Flush();
            writer.Close();

            return root;
        }

        /// <summary>
        /// Collects site bolt patterns found directly under parts or under an assembly and attaches
        /// them to one new pseudo main part with BasePart "OrphanNodes". Each visible bolt goes
        /// either straight to BomBoltsSite or to a temporary list for
        /// regroupAndAssignTempOrphanBolts. Nothing happens unless site bolts or site tie bolts are
        /// visible.
        /// </summary>
        private static void AppendOrphanObjects(XmlDocument xmlDoc)
        {
            if (!IsItemPresent(eSteelObjects.kBoltPatternOnSite) && !IsItemPresent(eSteelObjects.kTieBoltPatternOnSite))
                return;

            // Both locations are read before deciding, so one pseudo main part serves bolts from
            // either.
            XmlNodeList tmpBoltNodeList = xmlDoc.SelectNodes("//modelExtract/parts/boltPatternOnSite");
            XmlNodeList tmpAssemblyBoltNodeList = xmlDoc.SelectNodes("//modelExtract/parts/assembly/boltPatternOnSite");

            // The pseudo main part is appended as soon as either list is non-empty, even if every
            // bolt is later filtered out.
            if (tmpBoltNodeList.Count > 0 || tmpAssemblyBoltNodeList.Count > 0)
            {
                // tmpBolts gathers bolts that still have to be matched against main parts. It is
                // local to this call and handed over by ref at the end.
                BomBoltItem[] tmpBolts = new BomBoltItem[0];
                String newBasePartName = "-";
                BomMainPart iMainPart = new BomMainPart(newBasePartName);

                // Num is five spaces and BasePart is "OrphanNodes"; bolts kept by the filter below
                // are tagged with these two values.
                iMainPart.Num = "     ";
                iMainPart.BasePart = "OrphanNodes";
                iMainPart.Quantity = 1;
                iMainPart.XQuantity = 1;

                Array.Resize(ref MainParts, MainParts.Length + 1);
                MainParts.SetValue(iMainPart, MainParts.Length - 1);

                XmlNodeList bNodes;
                // Pass 0 handles bolts under parts and pass 1 those under assemblies; both go
                // through the same filter and routing.
                for (int i = 0; i < 2; i++)
                {
                    if (i == 0)
                        bNodes = tmpBoltNodeList;
                    else
                        bNodes = tmpAssemblyBoltNodeList;

                    foreach (XmlNode modelNode in bNodes)
                    {
                        // Each node becomes a BomBoltItem, with 1 passed as the second argument;
                        // usedForList decides whether it is kept.
                        BomBoltItem boltItem = new BomBoltItem(modelNode, 1);

                        if (boltItem.usedForList())
                        {
                            // Tie bolts need kTieBoltPatternOnSite and ordinary bolts need
                            // kBoltPatternOnSite. Example: with only kBoltPatternOnSite visible, a
                            // tie bolt fails the first clause and is skipped, while a plain bolt
                            // passes both.
                            if ((IsItemPresent(eSteelObjects.kTieBoltPatternOnSite)
                                        || !boltItem.isTieBolt)
                                    && (IsItemPresent(eSteelObjects.kBoltPatternOnSite)
                                        || boltItem.isTieBolt))
                            {
                                // Every kept bolt first points at the orphan main part;
                                // regroupAndAssignTempOrphanBolts may retag the ones routed to
                                // tmpBolts.
                                boltItem.MainPartId = iMainPart.BasePart;
                                boltItem.MainPartNum = iMainPart.Num;

                                // Bolts are split into their set components when exploded bolts
                                // are shown and mapping bolts are not, or for DSTV templates with
                                // mapping bolts.
                                if (ExplodedBoltsPresent() || (IsDstvTemplate() && MappingBoltsPresent()))
                                {
                                    // An explodable bolt is replaced by its set components; a bolt
                                    // that cannot be exploded is kept whole and routed by the same
                                    // rule.
                                    if (boltItem.isExplodable())
                                    {
                                        BomBoltItem[] fGroupBolts = boltItem.getAllFromBoltSet();
                                        // The count returned is never larger than
                                        // fGroupBolts.Length, so the copy loops below stay inside
                                        // the array.
                                        int nMaximumComponents = getNumberOfNeccessaryBoltComponents(boltItem, fGroupBolts.Length);
										
                                        // Outside DSTV templates, a bolt or component with a first
                                        // connected object goes to tmpBolts to be matched against
                                        // main parts. Every other one goes straight into
                                        // BomBoltsSite. The same routing repeats in the branches
                                        // below.
                                        if (!string.IsNullOrEmpty(boltItem.FirstConnObjId) && !IsDstvTemplate())
                                        {
                                            // The components are copied one by one after the old
                                            // end of the enlarged array.
                                            int origBoltLength = tmpBolts.Length;
                                            Array.Resize<BomBoltItem>(ref tmpBolts, origBoltLength + nMaximumComponents);
                                            for (int j = 0; j < nMaximumComponents; j++)
                                                tmpBolts.SetValue(fGroupBolts[j], origBoltLength + j);
                                        }
                                        else
                                        {
                                            int origBoltLength = BomBoltsSite.Length;
                                            Array.Resize<BomBoltItem>(ref BomBoltsSite, origBoltLength + nMaximumComponents);
                                            for (int j = 0; j < nMaximumComponents; j++)
                                                BomBoltsSite.SetValue(fGroupBolts[j], origBoltLength + j);
                                        }
                                    }
                                    else
                                        if (!string.IsNullOrEmpty(boltItem.FirstConnObjId) && !IsDstvTemplate())
                                        {
                                            Array.Resize(ref tmpBolts, tmpBolts.Length + 1);
                                            tmpBolts.SetValue(boltItem, tmpBolts.Length - 1);
                                        }
                                        else
                                        {
                                            Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                                            BomBoltsSite.SetValue(boltItem, BomBoltsSite.Length - 1);
                                        }

                                }
                                else
                                    if (!string.IsNullOrEmpty(boltItem.FirstConnObjId) && !IsDstvTemplate())
                                    {
                                        Array.Resize(ref tmpBolts, tmpBolts.Length + 1);
                                        tmpBolts.SetValue(boltItem, tmpBolts.Length - 1);
                                    }
                                    else
                                    {
                                        Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                                        BomBoltsSite.SetValue(boltItem, BomBoltsSite.Length - 1);
                                    }
                            }
                        } // End: if(boltItem.usedForList())
                    }
                }
                // Runs once after both passes, so bolts from parts and from assemblies are
                // regrouped together.
                regroupAndAssignTempOrphanBolts(ref tmpBolts);
            }   // End of xmlDoc. SelectNodes("//modelExtract/parts/boltPatternOnSite")
        }


        /// <summary>
        /// Assigns each temporary bolt to every main part whose equal-part ids contain its first
        /// connected object. It then counts the copies connected like the reference element. If
        /// that count is below the main part's Quantity, the main part is split into a connected
        /// and an unconnected entry, with prorated totals and copied items. Bolts no main part
        /// claimed are appended to BomBoltsSite at the end.
        /// </summary>
        private static void regroupAndAssignTempOrphanBolts(ref BomBoltItem[] tmpBolts)
        {
            // With no bolt routed here there is nothing to match.
            if (tmpBolts.Length == 0)
                return;
            // Indexes of claimed bolts; each tmpBolts position is checked against it at the end.
            ArrayList assignedIndexes = new ArrayList();
            // MainParts.Length is read on every iteration, so split copies appended inside the
            // loop are visited too, with their own equal-part lists.
            for (int k = 0; k < MainParts.Length; k++)
            {
                BomMainPart mainPart = MainParts[k];

                BomBoltItem[] boltsBelongingToMainPart = new BomBoltItem[0];

                // A bolt can be claimed by more than one main part; its index is then recorded
                // once per claim.
                foreach (BomBoltItem boltItem in tmpBolts)
                    if (mainPart.m_strEqualPartIDs.Contains(boltItem.FirstConnObjId))
                    {
                        Array.Resize(ref boltsBelongingToMainPart, boltsBelongingToMainPart.Length + 1);
                        boltsBelongingToMainPart.SetValue(boltItem, boltsBelongingToMainPart.Length - 1);
                        assignedIndexes.Add(Array.IndexOf(tmpBolts, boltItem));
                    }

                if (boltsBelongingToMainPart.Length != 0)
                {
                    // The first claimed bolt always goes to BomBoltsSite, tagged with this main
                    // part's BasePart and Num.
                    boltsBelongingToMainPart[0].MainPartId = mainPart.BasePart;
                    boltsBelongingToMainPart[0].MainPartNum = mainPart.Num;

                    Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                    BomBoltsSite.SetValue(boltsBelongingToMainPart[0], BomBoltsSite.Length - 1);

                    int defaultCount = 1;

                    BomBoltItem[] boltsFromFirstElement = new BomBoltItem[0];
                    ArrayList firstConnectedIds = new ArrayList();

                    firstConnectedIds.Add(boltsBelongingToMainPart[0].FirstConnObjId);
                    // The bolts sharing the first bolt's element form the reference group. Its
                    // size is the count every other element must match.
                    int numberOfBoltsFromFirstElement = getNumberOfBoltsFromTheSameElement(boltsBelongingToMainPart[0].FirstConnObjId, boltsBelongingToMainPart, ref boltsFromFirstElement);
                    defaultCount *= numberOfBoltsFromFirstElement;

                    for (int i = 1; i < boltsBelongingToMainPart.Length; i++)
                    {

                        // Further bolts of the same element are tagged and listed exactly like the
                        // first one.
                        if (boltsBelongingToMainPart[0].FirstConnObjId == boltsBelongingToMainPart[i].FirstConnObjId)
                        {
                            boltsBelongingToMainPart[i].MainPartId = mainPart.BasePart;
                            boltsBelongingToMainPart[i].MainPartNum = mainPart.Num;

                            Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                            BomBoltsSite.SetValue(boltsBelongingToMainPart[i], BomBoltsSite.Length - 1);
                        }
                        else
                        {
                            BomBoltItem[] boltsFromElement = new BomBoltItem[0];
                            // A bolt from another element is compared only when that element has
                            // as many bolts as the reference group. compareBoltGroups then needs a
                            // one-to-one isEqualTo match. Every bolt of a matching element repeats
                            // this check, so Contains keeps each element id in the list only once.
                            if (numberOfBoltsFromFirstElement == getNumberOfBoltsFromTheSameElement(boltsBelongingToMainPart[i].FirstConnObjId, boltsBelongingToMainPart, ref boltsFromElement))
                            {
                                if (compareBoltGroups(boltsFromFirstElement, boltsFromElement))
                                {
                                    defaultCount++;
                                    if (!firstConnectedIds.Contains(boltsBelongingToMainPart[i].FirstConnObjId))
                                        firstConnectedIds.Add(boltsBelongingToMainPart[i].FirstConnObjId);
                                }
                            }
                        }
                    }

                    // Sums the equal-part quantities of the reference element and of every
                    // matching element. Quantities are stored as objects and must be integer text
                    // for int.Parse.
                    long connectedPlates = 0;
                    for (int kj = 0; kj < firstConnectedIds.Count; kj++)
                    {
                        int idx = mainPart.m_strEqualPartIDs.IndexOf(firstConnectedIds[kj]);
                        if (idx > -1)
                            connectedPlates += int.Parse(mainPart.m_strEqualPartQuantities[idx].ToString());
                    }

                    long expectedConnectedPlates = defaultCount / numberOfBoltsFromFirstElement;

                    // The value compared with the main part's Quantity is the summed equal-part
                    // quantity of the connected elements.
                    expectedConnectedPlates = connectedPlates;


                    // Example: Quantity 5 with connected quantities 2 and 1 gives 3, which is less
                    // than 5, so expectedConnectedPlates becomes 2. The original keeps Quantity 3
                    // and its totals times 3/5. The copy gets Quantity 2 and totals times 2/5, and
                    // its BasePart changes from "B" to "B#Split1".
                    if (expectedConnectedPlates < mainPart.Quantity)
                    {
                        expectedConnectedPlates = mainPart.Quantity - expectedConnectedPlates;
                        // The copy starts with all equal-part ids. The original's lists are
                        // cleared, and only the connected ids are moved back further down.
                        BomMainPart newBomMainpart = new BomMainPart(mainPart);

                        Array.Resize(ref MainParts, MainParts.Length + 1);
                        MainParts.SetValue(newBomMainpart, MainParts.Length - 1);

                        mainPart.m_strEqualPartIDs.Clear();
                        mainPart.m_strEqualPartQuantities.Clear();

                        // Totals are scaled before Quantity is reduced, because both factors
                        // divide by the unchanged mainPart.Quantity.
                        mainPart.TotalPaint *= ((double)(mainPart.Quantity - expectedConnectedPlates) / (double)mainPart.Quantity);
                        mainPart.TotalPrice *= ((double)(mainPart.Quantity - expectedConnectedPlates) / (double)mainPart.Quantity);
                        mainPart.TotalWeight *= ((double)(mainPart.Quantity - expectedConnectedPlates) / (double)mainPart.Quantity);
                        mainPart.TotalExactWeight *= ((double)(mainPart.Quantity - expectedConnectedPlates) / (double)mainPart.Quantity);
                        mainPart.TotalAmount = mainPart.TotalAmount * (mainPart.Quantity - expectedConnectedPlates) / mainPart.Quantity;

                        newBomMainpart.TotalPaint *= ((double)expectedConnectedPlates / (double)mainPart.Quantity);
                        newBomMainpart.TotalPrice *= ((double)expectedConnectedPlates / (double)mainPart.Quantity);
                        newBomMainpart.TotalWeight *= ((double)expectedConnectedPlates / (double)mainPart.Quantity);
                        newBomMainpart.TotalExactWeight *= ((double)expectedConnectedPlates / (double)mainPart.Quantity);
                        newBomMainpart.TotalAmount = newBomMainpart.TotalAmount * expectedConnectedPlates / mainPart.Quantity;


                        mainPart.Quantity -= expectedConnectedPlates;
                        mainPart.XQuantity -= expectedConnectedPlates;

                        newBomMainpart.Quantity = expectedConnectedPlates;
                        newBomMainpart.XQuantity = expectedConnectedPlates;
                        // Id and BasePart both get a "#Split" suffix, so the copy's items can be
                        // told apart from the original's by MainPartId.
                        newBomMainpart.Id = getNewNameForSplitting(newBomMainpart.Id);
                        newBomMainpart.BasePart = getNewNameForSplitting(newBomMainpart.BasePart);

                        // Items of the original get the connected quantity, and their copies,
                        // tagged with the new BasePart, get the rest.
                        splitItemsFromMainPart(mainPart.Quantity, expectedConnectedPlates, mainPart.BasePart, mainPart.Num, newBomMainpart.BasePart);

                        // Moving the connected ids back leaves the copy only the ids that were not
                        // counted as connected.
                        for (int kj = 0; kj < firstConnectedIds.Count; kj++)
                        {
                            int idx = newBomMainpart.m_strEqualPartIDs.IndexOf(firstConnectedIds[kj]);
                            if (idx > -1)
                            {
                                mainPart.m_strEqualPartIDs.Add(firstConnectedIds[kj]);
                                mainPart.m_strEqualPartQuantities.Add(newBomMainpart.m_strEqualPartQuantities[idx]);
                                newBomMainpart.m_strEqualPartIDs.RemoveAt(idx);
                                newBomMainpart.m_strEqualPartQuantities.RemoveAt(idx);
                            }
                        }
                    }
                    else
                    {
                        // When the connected count reaches Quantity, no split happens. The
                        // reference group's bolts carry that count as their main-part quantity
                        // instead.
                        for (int j = 0; j < boltsFromFirstElement.Length; j++)
                        {
                            boltsFromFirstElement[j].m_mainPartQuantity = expectedConnectedPlates;
                        }
                    }
                }
            }
            // Only bolts that no main part claimed are appended here; claimed bolts reach
            // BomBoltsSite only through the handling above.
            for (int i = 0; i < tmpBolts.Length; i++)
                if (!assignedIndexes.Contains(i))
                {
                    Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                    BomBoltsSite.SetValue(tmpBolts[i], BomBoltsSite.Length - 1);
                }
        }


        /// <summary>
        /// Appends every bolt whose FirstConnObjId equals the given id to the ref array and returns
        /// the array's final length. The array is not cleared first, so callers pass a fresh empty
        /// one to get the plain count.
        /// </summary>
        private static int getNumberOfBoltsFromTheSameElement(string firstConnObjId, BomBoltItem[] bolts, ref BomBoltItem[] boltsFromSameElement)
        {
            for (int i = 0; i < bolts.Length; i++)
            {
                if (firstConnObjId == bolts[i].FirstConnObjId)
                {
                    Array.Resize(ref boltsFromSameElement, boltsFromSameElement.Length + 1);
                    boltsFromSameElement.SetValue(bolts[i], boltsFromSameElement.Length - 1);
                }
            }

            return boltsFromSameElement.Length;
        }

        /// <summary>
        /// True when every bolt in boltGr1 finds its own isEqualTo partner in boltGr2. Matched
        /// entries of boltGr2 are set to null so no bolt pairs twice, which uses up the second
        /// array. Extra entries in boltGr2 are not checked, so the caller compares sizes first; an
        /// empty boltGr1 gives true.
        /// </summary>
        private static bool compareBoltGroups(BomBoltItem[] boltGr1, BomBoltItem[] boltGr2)
        {
            bool foundEqualBolts = true;

            foreach (BomBoltItem bolt1 in boltGr1)
            {
                bool boltFound = false;
                for (int k = 0; k < boltGr2.Length; k++)
                    if (boltGr2[k] != null)
                        if (bolt1.isEqualTo(boltGr2[k]))
                        {
                            boltGr2[k] = null;
                            boltFound = true;
                            break;
                        }
                if (boltFound == false)
                {
                    foundEqualBolts = false;
                    break;
                }
            }

            return foundEqualBolts;
        }


        /// <summary>
        /// Adds or increments a "#Split" counter. "B" gives "B#Split1" and "B#Split1" gives
        /// "B#Split2". "B#Split" gives "B#Split1" because TryParse sets iCnt to 0 on failure. A
        /// marker at position 0 counts as absent, so "#Split3" gives "#Split3#Split1".
        /// </summary>
        private static string getNewNameForSplitting(string strInit)
        {
            string retStr = "";
            string strSplit = "#Split";
            // IndexOf finds the first "#Split"; everything after it must be digits for the counter
            // to be read.
            int idx = strInit.IndexOf(strSplit);
            if (idx < 1)
                retStr = strInit + "#Split1";
            else
            {
                int iCnt = 1;
                int.TryParse(strInit.Substring(idx + strSplit.Length), out iCnt);
                iCnt++;
                retStr = strInit.Substring(0, idx) + strSplit + iCnt.ToString();
            }
            return retStr;
        }

        /// <summary>
        /// In every item array, each item tied to the given BasePart and Num gets remainingQuantity
        /// as its main-part quantity. A copy tied to newBasePartName with newQuantity is appended.
        /// foreach keeps iterating the array it started with, so Array.Resize replacing the field
        /// does not make the loop revisit the new copies.
        /// </summary>
        private static void splitItemsFromMainPart(long remainingQuantity, long newQuantity, string BasePart, string Num, string newBasePartName)
        {
            foreach (BomBeamItem item in BomBeams)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomBeamItem newBBItem = new BomBeamItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    // The copy keeps Num, so old and new entries differ only in MainPartId and
                    // main-part quantity.
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomBeams, BomBeams.Length + 1);
                    BomBeams.SetValue(newBBItem, BomBeams.Length - 1);
                }
            }

            foreach (BomBentBeamItem item in BomBentBeams)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomBentBeamItem newBBItem = new BomBentBeamItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomBentBeams, BomBentBeams.Length + 1);
                    BomBentBeams.SetValue(newBBItem, BomBentBeams.Length - 1);
                }
            }

            foreach (BomCompoundBeamItem item in BomCompoundBeams)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomCompoundBeamItem newBBItem = new BomCompoundBeamItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomCompoundBeams, BomCompoundBeams.Length + 1);
                    BomCompoundBeams.SetValue(newBBItem, BomCompoundBeams.Length - 1);
                }
            }

            foreach (BomPlateItem item in BomPlates)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomPlateItem newBBItem = new BomPlateItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomPlates, BomPlates.Length + 1);
                    BomPlates.SetValue(newBBItem, BomPlates.Length - 1);
                }
            }

            foreach (BomGratingItem item in BomGratings)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomGratingItem newBBItem = new BomGratingItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomGratings, BomGratings.Length + 1);
                    BomGratings.SetValue(newBBItem, BomGratings.Length - 1);
                }
            }

            foreach (BomArticleItem item in BomArticles)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomArticleItem newBBItem = new BomArticleItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomArticles, BomArticles.Length + 1);
                    BomArticles.SetValue(newBBItem, BomArticles.Length - 1);
                }
            }

            foreach (BomConnectorPatternItem item in BomConnectors)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomConnectorPatternItem newBBItem = new BomConnectorPatternItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomConnectors, BomConnectors.Length + 1);
                    BomConnectors.SetValue(newBBItem, BomConnectors.Length - 1);
                }
            }

            foreach (BomBoltItem item in BomBolts)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    BomBoltItem newBBItem = new BomBoltItem(item);
                    item.m_mainPartQuantity = remainingQuantity;
                    newBBItem.m_mainPartQuantity = newQuantity;
                    newBBItem.MainPartId = newBasePartName;
                    newBBItem.MainPartNum = Num;
                    Array.Resize(ref BomBolts, BomBolts.Length + 1);
                    BomBolts.SetValue(newBBItem, BomBolts.Length - 1);
                }
            }

            foreach (BomBoltItem item in BomBoltsSite)
            {
                if (item.MainPartId == BasePart && item.MainPartNum == Num)
                {
                    // Site bolts are not copied; they only take the remaining quantity.
                    item.m_mainPartQuantity = remainingQuantity;
                }
            }
        }

        /// <summary>
        /// Resets the array and registers the fixed identifier list handed to
        /// GenericString.setStringsArray. It covers item values prefixed I, main-part values
        /// prefixed M, the S-prefixed summary and length values, and MA-prefixed assembly values.
        /// Each summary builder calls it on a new array.
        /// </summary>
        static void FillStringArray(ref DSCROOTSCOMLib.StringArray astStringArray)
        {
            astStringArray.setLength(0);
            string strExpression = "IName";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IDStV";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ISawLength";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ISysLength";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IAngleX1";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IAngleX2";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IAngleY1";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IAngleY2";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IThick";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IB";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IC";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ID";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IE";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ILength";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IQuantity";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IGlobalQuantity";
            astStringArray.sAppend(ref strExpression);
            strExpression = "INum";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IPNum";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IClass";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IMaterial";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ICoating";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IWeight";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IPaint";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IGlobalWeight";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IGlobalPaint";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IWeightMetre";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IPaintMetre";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IHoles";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IRadius";
            astStringArray.sAppend(ref strExpression);
            strExpression = "INc";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ICommodity";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IDenotation";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IAnnotation";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IRole";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IPrice";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ITotalPrice";
            astStringArray.sAppend(ref strExpression);
            strExpression = "IGlobalPrice";
            astStringArray.sAppend(ref strExpression);
            strExpression = "ISupplier";
            astStringArray.sAppend(ref strExpression);

            strExpression = "MNum";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MName";
            astStringArray.sAppend(ref strExpression);
            strExpression = "SSummary";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MQuantity";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MUnitWeight";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MUnitPaint";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MTotalWeight";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MTotalPaint";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MX";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MY";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MZ";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MUnitAmount";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MTotalAmount";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MUnitPrice";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MTotalPrice";
            astStringArray.sAppend(ref strExpression);

            strExpression = "SLength";
            astStringArray.sAppend(ref strExpression);
            strExpression = "SSawLength";
            astStringArray.sAppend(ref strExpression);

            strExpression = "MAssembly";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MAWeight";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MAPaint";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MAAmount";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MAMainAmount";
            astStringArray.sAppend(ref strExpression);
            strExpression = "MAPrice";
            astStringArray.sAppend(ref strExpression);
        }

        /// <summary>
        /// Builds one beam's summary. It registers the identifiers, adds each value as a string
        /// entry, expands strKernel through GenericString.create on a StringWrap, and stores the
        /// resulting text in Summary. Lengths, angles, weights and areas are formatted through
        /// bomUnits, so the summary changes with the display units and TrimLastZeros.
        /// </summary>
        static void FindSummaryNameBeam(ref string strKernel, ref BomBeamItem beam, ref BomUnits bomUnits)
        {

            // The distance unit's cosmetic defaults are switched off for the formatting below and
            // switched back on after create.
            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(0);
            string unit;
            string strID;
            string strValue;

            // A new GenericString and StringArray are created per call, so entries from one item
            // do not carry over to the next.
            GenericString astGenericString = new GenericStringClass();
            StringArray astStringArray = new StringArrayClass();
            FillStringArray(ref astStringArray);
            astGenericString.setStringsArray(astStringArray);
            strID = "IName";
            astStringArray.sAppend(ref strID);
            astGenericString.sAddSEntry(ref strID, ref beam.Name, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDStV";
            astGenericString.sAddSEntry(ref strID, ref beam.DStV, (DSCROOTSCOMLib.eEntry)0);
            // Each numeric value is formatted with the matching unit object (distance, angle,
            // weight or area) and the TrimLastZeros setting before it is added.
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.SawLength, bomUnits.TrimLastZeros);
            strID = "ISawLength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.SysLength, bomUnits.TrimLastZeros);
            strID = "ISysLength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfAngle.getDisplayString(beam.AngleX1, bomUnits.TrimLastZeros);
            strID = "IAngleX1";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfAngle.getDisplayString(beam.AngleX2, bomUnits.TrimLastZeros);
            strID = "IAngleX2";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfAngle.getDisplayString(beam.AngleY1, bomUnits.TrimLastZeros);
            strID = "IAngleY1";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfAngle.getDisplayString(beam.AngleY2, bomUnits.TrimLastZeros);
            strID = "IAngleY2";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Ef, bomUnits.TrimLastZeros);
            strID = "IEf";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Ew, bomUnits.TrimLastZeros);
            strID = "IEw";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Df, bomUnits.TrimLastZeros);
            strID = "IDf";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Dw, bomUnits.TrimLastZeros);
            strID = "IDw";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Length, bomUnits.TrimLastZeros);
            strID = "ILength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IQuantity";
            // For beams, IQuantity and IGlobalQuantity both come from Quantity; the plate and
            // grating builders use GlobalQuantity for the second.
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalQuantity";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INum";
            astGenericString.sAddSEntry(ref strID, ref beam.Num, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPNum";
            astGenericString.sAddSEntry(ref strID, ref beam.NumP, (DSCROOTSCOMLib.eEntry)0);
            strID = "IClass";
            astGenericString.sAddSEntry(ref strID, ref beam.ItemClass, (DSCROOTSCOMLib.eEntry)0);
            strID = "IMaterial";
            astGenericString.sAddSEntry(ref strID, ref beam.MaterialName, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICoating";
            astGenericString.sAddSEntry(ref strID, ref beam.CoatingName, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.UnitWeight, bomUnits.TrimLastZeros);
            strID = "IWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.UnitPaint, bomUnits.TrimLastZeros);
            strID = "IPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.GlobalWeight, bomUnits.TrimLastZeros);
            strID = "IGlobalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.GlobalPaint, bomUnits.TrimLastZeros);
            strID = "IGlobalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.MetreWeight, bomUnits.TrimLastZeros);
            strID = "IWeightMetre";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.MetrePaint, bomUnits.TrimLastZeros);
            strID = "IPaintMetre";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IHoles";
            strValue = beam.NumHoles.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            // Straight beams always report radius "0"; FindSummaryNameBentBeam supplies the real
            // bend radius.
            strID = "IRadius";
            strValue = "0";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INc";
            astGenericString.sAddSEntry(ref strID, ref beam.NCFile, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICommodity";
            astGenericString.sAddSEntry(ref strID, ref beam.Commodity, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDenotation";
            astGenericString.sAddSEntry(ref strID, ref beam.Denotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IAnnotation";
            astGenericString.sAddSEntry(ref strID, ref beam.Annotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IRole";
            astGenericString.sAddSEntry(ref strID, ref beam.RoleName, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPrice";
            strValue = beam.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ITotalPrice";
            strValue = beam.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalPrice";
            strValue = beam.GlobalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ISupplier";
            astGenericString.sAddSEntry(ref strID, ref beam.Supplier, (DSCROOTSCOMLib.eEntry)0);
            // IExternal1 to IExternal4 read External[0] to External[3], so External must hold at
            // least four entries.
            for (int i = 1; i <= 4; i++)
            {
                strID = "IExternal" + i.ToString();
                astGenericString.sAddSEntry(ref strID, ref beam.External[i - 1], (DSCROOTSCOMLib.eEntry)0);
            }

            /// Start main part
            strID = "MNum";
            // Main-part identifiers get fixed or item-based values. MNum is empty and MQuantity is
            // "1", while MUnitAmount and MTotalAmount both come from the item's Quantity.
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MName";
            // MName and SSummary receive the kernel text itself, not an expanded value.
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "SSummary";
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "MQuantity";
            strValue = "1";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.UnitWeight, bomUnits.TrimLastZeros);
            strID = "MUnitWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.UnitPaint, bomUnits.TrimLastZeros);
            strID = "MUnitPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalWeight";
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.TotalWeight, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPaint";
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.TotalPaint, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MX";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MY";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MZ";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitAmount";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalAmount";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitPrice";
            strValue = beam.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPrice";
            strValue = beam.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "SLength";
            strValue = bomUnits.astUnitOfDistance.getDisplayString(beam.SysLength, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "SSawLength";
            strValue = bomUnits.astUnitOfDistance.getDisplayString(beam.SawLength, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            // All assembly identifiers share one empty string.
            strValue = "";

            strID = "MAssembly";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAWeight";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPaint";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAMainAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPrice";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);

            DSCROOTSCOMLib.StringWrap astStringWrap = new StringWrapClass();
            // The kernel is copied into the wrapper and create works on the wrapper, so strKernel
            // and the static kernel field keep their text.
            astStringWrap.text = strKernel;
            // The summary is read back from the wrapper's text after create returns.
            astGenericString.create(astStringWrap);
            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(1);
            // Summary
            beam.Summary = astStringWrap.text;
        }//End of function FindSummaryNameBeam

        /// <summary>
        /// Same scheme as FindSummaryNameBeam with bent-beam values: no saw length, angles or web
        /// and flange dimensions, and the bend radius as IRadius. Afterwards MainPartId is
        /// overwritten with the summary.
        /// </summary>
        static void FindSummaryNameBentBeam(ref string strKernel, ref BomBentBeamItem beam, ref BomUnits bomUnits)
        {
            string unit;
            string strID;
            string strValue;

            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(0);

            GenericString astGenericString = new GenericStringClass();
            StringArray astStringArray = new StringArrayClass();
            FillStringArray(ref astStringArray);
            astGenericString.setStringsArray(astStringArray);
            strID = "IName";
            astStringArray.sAppend(ref strID);
            astGenericString.sAddSEntry(ref strID, ref beam.Name, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDStV";
            astGenericString.sAddSEntry(ref strID, ref beam.DStV, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.SysLength, bomUnits.TrimLastZeros);
            strID = "ISysLength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.Length, bomUnits.TrimLastZeros);
            strID = "ILength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IQuantity";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalQuantity";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INum";
            astGenericString.sAddSEntry(ref strID, ref beam.Num, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPNum";
            astGenericString.sAddSEntry(ref strID, ref beam.NumP, (DSCROOTSCOMLib.eEntry)0);
            strID = "IClass";
            astGenericString.sAddSEntry(ref strID, ref beam.ItemClass, (DSCROOTSCOMLib.eEntry)0);
            strID = "IMaterial";
            astGenericString.sAddSEntry(ref strID, ref beam.MaterialName, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICoating";
            astGenericString.sAddSEntry(ref strID, ref beam.CoatingName, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.UnitWeight, bomUnits.TrimLastZeros);
            strID = "IWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.UnitPaint, bomUnits.TrimLastZeros);
            strID = "IPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.GlobalWeight, bomUnits.TrimLastZeros);
            strID = "IGlobalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.GlobalPaint, bomUnits.TrimLastZeros);
            strID = "IGlobalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.MetreWeight, bomUnits.TrimLastZeros);
            strID = "IWeightMetre";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.MetrePaint, bomUnits.TrimLastZeros);
            strID = "IPaintMetre";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IHoles";
            strValue = beam.NumHoles.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            // The bend radius is formatted as a distance, like the lengths.
            unit = bomUnits.astUnitOfDistance.getDisplayString(beam.BentRadius, bomUnits.TrimLastZeros);
            strID = "IRadius";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "INc";
            astGenericString.sAddSEntry(ref strID, ref beam.NCFile, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICommodity";
            astGenericString.sAddSEntry(ref strID, ref beam.Commodity, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDenotation";
            astGenericString.sAddSEntry(ref strID, ref beam.Denotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IAnnotation";
            astGenericString.sAddSEntry(ref strID, ref beam.Annotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IRole";
            astGenericString.sAddSEntry(ref strID, ref beam.RoleName, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPrice";
            strValue = beam.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ITotalPrice";
            strValue = beam.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalPrice";
            strValue = beam.GlobalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ISupplier";
            astGenericString.sAddSEntry(ref strID, ref beam.Supplier, (DSCROOTSCOMLib.eEntry)0);
            for (int i = 1; i <= 4; i++)
            {
                strID = "IExternal" + i.ToString();
                astGenericString.sAddSEntry(ref strID, ref beam.External[i - 1], (DSCROOTSCOMLib.eEntry)0);
            }

            /// Start main part
            strID = "MNum";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MName";
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "SSummary";
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "MQuantity";
            strValue = "1";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.UnitWeight, bomUnits.TrimLastZeros);
            strID = "MUnitWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.UnitPaint, bomUnits.TrimLastZeros);
            strID = "MUnitPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalWeight";
            unit = bomUnits.astUnitOfWeight.getDisplayString(beam.TotalWeight, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPaint";
            unit = bomUnits.astUnitOfArea.getDisplayString(beam.TotalPaint, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MX";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MY";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MZ";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitAmount";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalAmount";
            strValue = beam.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitPrice";
            strValue = beam.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPrice";
            strValue = beam.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "SLength";
            strValue = bomUnits.astUnitOfDistance.getDisplayString(beam.SysLength, bomUnits.TrimLastZeros);
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strValue = "";

            strID = "MAssembly";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAWeight";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPaint";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAMainAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPrice";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);

            DSCROOTSCOMLib.StringWrap astStringWrap = new StringWrapClass();
            astStringWrap.text = strKernel;
            astGenericString.create(astStringWrap);
            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(1);
            // Summary
            beam.Summary = astStringWrap.text;

            // for the strucured mode this is equal
            beam.MainPartId = beam.Summary;
        }

        /// <summary>
        /// Plate summary built with the plate kernel. Width, thickness, both areas, contour length
        /// and hole count are added, and IGlobalQuantity comes from GlobalQuantity. MainPartId is
        /// overwritten with the resulting summary.
        /// </summary>
        static void FindSummaryNamePlate(ref string strKernel, ref BomPlateItem plate, ref BomUnits bomUnits)
        {
            string unit;
            string strID;
            string strValue;

            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(0);

            GenericString astGenericString = new GenericStringClass();
            StringArray astStringArray = new StringArrayClass();
            FillStringArray(ref astStringArray);
            astGenericString.setStringsArray(astStringArray);
            strID = "IName";
            astGenericString.sAddSEntry(ref strID, ref plate.Name, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDStV";
            astGenericString.sAddSEntry(ref strID, ref plate.DStV, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(plate.Length, bomUnits.TrimLastZeros);
            strID = "ILength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(plate.Width, bomUnits.TrimLastZeros);
            strID = "IWidth";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(plate.Thickness, bomUnits.TrimLastZeros);
            strID = "IThick";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IQuantity";
            strValue = plate.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalQuantity";
            strValue = plate.GlobalQuantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INum";
            astGenericString.sAddSEntry(ref strID, ref plate.Num, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPNum";
            astGenericString.sAddSEntry(ref strID, ref plate.NumP, (DSCROOTSCOMLib.eEntry)0);
            strID = "IClass";
            astGenericString.sAddSEntry(ref strID, ref plate.ItemClass, (DSCROOTSCOMLib.eEntry)0);
            strID = "IMaterial";
            astGenericString.sAddSEntry(ref strID, ref plate.MaterialName, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICoating";
            astGenericString.sAddSEntry(ref strID, ref plate.CoatingName, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(plate.UnitWeight, bomUnits.TrimLastZeros);
            strID = "IWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.UnitPaint, bomUnits.TrimLastZeros);
            strID = "IPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(plate.GlobalWeight, bomUnits.TrimLastZeros);
            strID = "IGlobalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.GlobalPaint, bomUnits.TrimLastZeros);
            strID = "IGlobalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            // Both areas use the area unit and the contour length uses the distance unit.
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.Area1, bomUnits.TrimLastZeros);
            strID = "IArea1";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.Area2, bomUnits.TrimLastZeros);
            strID = "IArea2";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(plate.ContourLength, bomUnits.TrimLastZeros);
            strID = "IContour";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IHoles";
            strValue = plate.NumHoles.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INc";
            astGenericString.sAddSEntry(ref strID, ref plate.NCFile, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICommodity";
            astGenericString.sAddSEntry(ref strID, ref plate.Commodity, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDenotation";
            astGenericString.sAddSEntry(ref strID, ref plate.Denotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IAnnotation";
            astGenericString.sAddSEntry(ref strID, ref plate.Annotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IRole";
            astGenericString.sAddSEntry(ref strID, ref plate.RoleName, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPrice";
            strValue = plate.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ITotalPrice";
            strValue = plate.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalPrice";
            strValue = plate.GlobalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ISupplier";
            astGenericString.sAddSEntry(ref strID, ref plate.Supplier, (DSCROOTSCOMLib.eEntry)0);
            for (int i = 1; i <= 4; i++)
            {
                strID = "IExternal" + i.ToString();
                astGenericString.sAddSEntry(ref strID, ref plate.External[i - 1], (DSCROOTSCOMLib.eEntry)0);
            }

            /// Start main part
            strID = "MNum";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MName";
            strValue = m_strPlateSumName;
            strID = "MName";
            astGenericString.sAddSEntry(ref strID, ref m_strPlateSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "SSummary";
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "MQuantity";
            strValue = "1";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(plate.UnitWeight, bomUnits.TrimLastZeros);
            strID = "MUnitWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.UnitPaint, bomUnits.TrimLastZeros);
            strID = "MUnitPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(plate.TotalWeight, bomUnits.TrimLastZeros);
            strID = "MTotalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(plate.TotalPaint, bomUnits.TrimLastZeros);
            strID = "MTotalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MX";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MY";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MZ";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitAmount";
            strValue = plate.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalAmount";
            strValue = plate.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitPrice";
            strValue = plate.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPrice";
            strValue = plate.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strValue = "";

            strID = "MAAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAMainAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAssembly";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAWeight";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPaint";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPrice";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);

            DSCROOTSCOMLib.StringWrap astStringWrap = new StringWrapClass();
            astStringWrap.text = strKernel;
            astGenericString.create(astStringWrap);
            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(1);
            // Summary
            plate.Summary = astStringWrap.text;

            // for the strucured mode this is equal
            plate.MainPartId = plate.Summary;
        }

        /// <summary>
        /// Grating summary built like the plate summary, with the grating kernel. Width, thickness,
        /// both areas and contour length are added, and MainPartId is overwritten with the
        /// resulting summary.
        /// </summary>
        static void FindSummaryNameGrating(ref string strKernel, ref BomGratingItem grating, ref BomUnits bomUnits)
        {
            string unit;
            string strID;
            string strValue;

            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(0);

            GenericString astGenericString = new GenericStringClass();
            StringArray astStringArray = new StringArrayClass();
            FillStringArray(ref astStringArray);
            astGenericString.setStringsArray(astStringArray);
            strID = "IName";
            astGenericString.sAddSEntry(ref strID, ref grating.Name, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDStV";
            astGenericString.sAddSEntry(ref strID, ref grating.DStV, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(grating.Length, bomUnits.TrimLastZeros);
            strID = "ILength";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(grating.Width, bomUnits.TrimLastZeros);
            strID = "IWidth";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(grating.Thickness, bomUnits.TrimLastZeros);
            strID = "IThick";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IQuantity";
            strValue = grating.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalQuantity";
            strValue = grating.GlobalQuantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INum";
            astGenericString.sAddSEntry(ref strID, ref grating.Num, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPNum";
            astGenericString.sAddSEntry(ref strID, ref grating.NumP, (DSCROOTSCOMLib.eEntry)0);
            strID = "IClass";
            astGenericString.sAddSEntry(ref strID, ref grating.ItemClass, (DSCROOTSCOMLib.eEntry)0);
            strID = "IMaterial";
            astGenericString.sAddSEntry(ref strID, ref grating.MaterialName, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICoating";
            astGenericString.sAddSEntry(ref strID, ref grating.CoatingName, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(grating.UnitWeight, bomUnits.TrimLastZeros);
            strID = "IWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.UnitPaint, bomUnits.TrimLastZeros);
            strID = "IPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(grating.GlobalWeight, bomUnits.TrimLastZeros);
            strID = "IGlobalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.GlobalPaint, bomUnits.TrimLastZeros);
            strID = "IGlobalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.Area1, bomUnits.TrimLastZeros);
            strID = "IArea1";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.Area2, bomUnits.TrimLastZeros);
            strID = "IArea2";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfDistance.getDisplayString(grating.ContourLength, bomUnits.TrimLastZeros);
            strID = "IContour";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "IHoles";
            strValue = grating.NumHoles.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "INc";
            astGenericString.sAddSEntry(ref strID, ref grating.NCFile, (DSCROOTSCOMLib.eEntry)0);
            strID = "ICommodity";
            astGenericString.sAddSEntry(ref strID, ref grating.Commodity, (DSCROOTSCOMLib.eEntry)0);
            strID = "IDenotation";
            astGenericString.sAddSEntry(ref strID, ref grating.Denotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IAnnotation";
            astGenericString.sAddSEntry(ref strID, ref grating.Annotation, (DSCROOTSCOMLib.eEntry)0);
            strID = "IRole";
            astGenericString.sAddSEntry(ref strID, ref grating.RoleName, (DSCROOTSCOMLib.eEntry)0);
            strID = "IPrice";
            strValue = grating.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ITotalPrice";
            strValue = grating.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "IGlobalPrice";
            strValue = grating.GlobalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "ISupplier";
            astGenericString.sAddSEntry(ref strID, ref grating.Supplier, (DSCROOTSCOMLib.eEntry)0);
            for (int i = 1; i <= 4; i++)
            {
                strID = "IExternal" + i.ToString();
                astGenericString.sAddSEntry(ref strID, ref grating.External[i - 1], (DSCROOTSCOMLib.eEntry)0);
            }

            /// Start main part
            strID = "MNum";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MName";
            strValue = m_strGratingSumName;
            strID = "MName";
            astGenericString.sAddSEntry(ref strID, ref m_strGratingSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "SSummary";
            astGenericString.sAddSEntry(ref strID, ref m_strBeamSumName, (DSCROOTSCOMLib.eEntry)0);
            strID = "MQuantity";
            strValue = "1";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(grating.UnitWeight, bomUnits.TrimLastZeros);
            strID = "MUnitWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.UnitPaint, bomUnits.TrimLastZeros);
            strID = "MUnitPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfWeight.getDisplayString(grating.TotalWeight, bomUnits.TrimLastZeros);
            strID = "MTotalWeight";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            unit = bomUnits.astUnitOfArea.getDisplayString(grating.TotalPaint, bomUnits.TrimLastZeros);
            strID = "MTotalPaint";
            astGenericString.sAddSEntry(ref strID, ref unit, (DSCROOTSCOMLib.eEntry)0);
            strID = "MX";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MY";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MZ";
            strValue = "";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitAmount";
            strValue = grating.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalAmount";
            strValue = grating.Quantity.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MUnitPrice";
            strValue = grating.Price.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MTotalPrice";
            strValue = grating.TotalPrice.ToString();
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strValue = "";

            strID = "MAAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAMainAmount";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAssembly";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAWeight";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPaint";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);
            strID = "MAPrice";
            astGenericString.sAddSEntry(ref strID, ref strValue, (DSCROOTSCOMLib.eEntry)0);

            DSCROOTSCOMLib.StringWrap astStringWrap = new StringWrapClass();
            astStringWrap.text = strKernel;
            astGenericString.create(astStringWrap);
            bomUnits.astUnitOfDistance.setUseCosmeticDefaults(1);
            // Summary
            grating.Summary = astStringWrap.text;

            // for the strucured mode this is equal
            grating.MainPartId = grating.Summary;
        }

        internal static void SetTemplateName(string strTemplateName)
        {
            m_strTemplateName = strTemplateName;
        }

        /// <summary>
        /// Every visibility check in this class passes through here with the mask stored by the
        /// last fill.
        /// </summary>
        internal static bool IsItemPresent(eSteelObjects obj)
        {
            return BomUtils.IsItemPresent(m_VisibleItemsMask, (int)obj);
        }

        /// <summary>
        /// Hides each beam that belongs to a compound beam whose behavior is "OneBeam". Only the
        /// first compound beam with a matching Id is examined, and beams with a null or empty
        /// CompoundId are left alone.
        /// </summary>
        private static void removeCompoundComponents(BomBeamItem[] beamItems)
        {
            //'> remove components of compound beams
            foreach (BomBeamItem bItem in beamItems)
            {
                if (bItem.CompoundId != null && bItem.CompoundId != "")
                {
                    foreach (BomCompoundBeamItem cItem in BomCompoundBeams)
                    {
                        if (cItem.Id == bItem.CompoundId)
                        {
                            // The behavior comparison is an exact, case-sensitive string match.
                            if (cItem.behavior == "OneBeam")
                            {
                                bItem.bInVis = true;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes one category element named after the first item's ItemClass, holding totals over
        /// the visible items, then one item element per visible item. items must not be empty,
        /// since items[0] is read without a check.
        /// </summary>
        private static void WriteObjectsByCategory(BomItem[] items, ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            LogicSummaryInfo myInfo = new LogicSummaryInfo();
            double dWeights = 0, dExactWeights = 0, dPaints = 0;
            double dGlWeights = 0, dGlExactWeights = 0, dGlPaints = 0, dPrices = 0, dGlPrices = 0;
            long lUnitNum = 0, lTotalNum = 0;
            /// Initialization category name. The groups of identical items are created by looking at the
            /// 'Summary name'. The acceptable TOC categories are taken from the items automatically. Therefore,
            /// it has to be guaranteed that the classes of all items in each category start with the same
            /// character. In SQL database all TOC categories start with one letter e.g. 'A' for Articles,
            /// 'BB' for Bent beams, ...

            string strCategory = ((BomItem)items[0]).ItemClass;

            // Identical bolts are merged before the sums, because merging hides the duplicates the
            // loops below skip.
            SumIdenticalBolts(items);

            foreach (BomItem item in items)
            {
                // Items hidden by bInVis or bHideFromOutput are left out of both the totals and
                // the output. Non-bolt items call AddAllEqualParts with the whole array before
                // being summed.
                if (!((BomItem)item).bInVis && !item.bHideFromOutput)
                {
                    //add equalparts
                    if (!item.IsBolt)
                        item.AddAllEqualParts(ref items);
                    // Every total is weighted by the item's main-part quantity. Example: an item
                    // with Quantity 2 under a main part with quantity 3 adds 6 to both amount
                    // totals, so MUnitAmount and MTotalAmount come out equal.
                    dWeights += item.GetMainpartQuantity() * item.TotalWeight;
                    dExactWeights += item.GetMainpartQuantity() * item.TotalExactWeight;
                    dPaints += item.GetMainpartQuantity() * item.TotalPaint;
                    dGlWeights += item.GetMainpartQuantity() * item.GlobalWeight;
                    dGlExactWeights += item.GetMainpartQuantity() * item.GlobalExactWeight;
                    dGlPaints += item.GetMainpartQuantity() * item.GlobalPaint;
                    dPrices += item.GetMainpartQuantity() * item.Price;
                    dGlPrices += item.GetMainpartQuantity() * item.GlobalPrice;
                    lUnitNum += item.GetMainpartQuantity() * item.Quantity;
                    lTotalNum += item.GetMainpartQuantity() * item.Quantity;
                }
            }

            /// ALL equal elements added

            writer.WriteStartElement(strCategory);
            {

                writer.WriteElementString("MName", strCategory);
                writer.WriteElementString("MGroup", strCategory);
                writer.WriteElementString("MClass", strCategory);
                writer.WriteElementString("MTOC", strCategory);
                // Weights and paint use the weight and area unit formatters, so the category
                // totals follow the same display settings as the items.
                writer.WriteElementString("MUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(dWeights, bomUnits.TrimLastZeros));
                writer.WriteElementString("MUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(dExactWeights, bomUnits.TrimLastZeros));
                writer.WriteElementString("MUnitPaint", bomUnits.astUnitOfArea.getDisplayString(dPaints, bomUnits.TrimLastZeros));
                writer.WriteElementString("MTotalWeight", bomUnits.astUnitOfWeight.getDisplayString(dGlWeights, bomUnits.TrimLastZeros));
                writer.WriteElementString("MTotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(dGlExactWeights, bomUnits.TrimLastZeros));
                writer.WriteElementString("MTotalPaint", bomUnits.astUnitOfArea.getDisplayString(dGlPaints, bomUnits.TrimLastZeros));
                writer.WriteElementString("MUnitAmount", lUnitNum.ToString());
                writer.WriteElementString("MTotalAmount", lTotalNum.ToString());
                // Prices are written with double.ToString in the current culture, not through a
                // unit formatter.
                writer.WriteElementString("MUnitPrice", dPrices.ToString());
                writer.WriteElementString("MTotalPrice", dGlPrices.ToString());

                // The second pass writes the same visible items in array order, each wrapped in
                // its own item element.
                foreach (BomItem item in items)
                {
                    if (!((BomItem)item).bInVis && !item.bHideFromOutput)
                    {
                        writer.WriteStartElement("item");
                        ((BomItem)item).WriteXml(ref writer, ref bomUnits, false, ref ParentInfo);
                        writer.WriteEndElement();
                    }
                }
            }
            writer.WriteEndElement();
            ParentInfo.AddValuesFrom(myInfo);
        }

        /// <summary>
        /// Hides every later bolt identical to an earlier visible bolt, adding its quantity,
        /// weight, paint and exact weight to the earlier one. Identity means the same set name,
        /// standard, diameter, length, material and coating. Non-bolt items are never merged. When
        /// items[i] is a bolt, every later item is cast to BomBoltItem, so bolts must not be
        /// followed by other item types. Example: identical bolts with quantities 4 and 6 leave one
        /// visible bolt with 10.
        /// </summary>
        private static void SumIdenticalBolts(BomItem[] items)
        {

            for (int i = 0; i < items.Length; i++)
            {
                // Bolts already hidden by an earlier match are not used as the reference.
                if (!items[i].bInVis)
                {
                    bool bIsBolt = items[i].IsBolt;
                    for (int j = i + 1; j < items.Length; j++)
                    {
                        bool AreEqual = false;
                        if (items[j].Num == items[i].Num && !bIsBolt)
                            AreEqual = true;
                        if (bIsBolt)
                        {

                            BomBoltItem b1 = (BomBoltItem)items[i];
                            BomBoltItem b2 = (BomBoltItem)items[j];

                            AreEqual = (b1.SetName == b2.SetName &&
                                            b1.Standard == b2.Standard &&
                                                b1.Diameter == b2.Diameter &&
                                                    b1.BoltLength == b2.BoltLength &&
                                                        b1.MaterialName == b2.MaterialName &&
                                                            b1.CoatingName == b2.CoatingName &&
                                                                b1.SetName == b2.SetName);
                        }

                        if (bIsBolt && AreEqual)
                        {
                            // The later bolt is hidden, not removed, so array positions stay the
                            // same for the output loop.
                            items[j].bInVis = true;
                            ((BomItem)items[i]).Quantity += ((BomItem)items[j]).Quantity;
                            ((BomItem)items[i]).TotalWeight += ((BomItem)items[j]).TotalWeight;
                            ((BomItem)items[i]).TotalPaint += ((BomItem)items[j]).TotalPaint;
                            ((BomItem)items[i]).TotalExactWeight += ((BomItem)items[j]).TotalExactWeight;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Mapping bolts take precedence: with kMappingBolt visible, exploded bolts count as
        /// absent.
        /// </summary>
        internal static bool ExplodedBoltsPresent()
        {
            if (IsItemPresent(eSteelObjects.kMappingBolt))
                return false;
            return IsItemPresent(eSteelObjects.kExplodedBolt);
        }

        internal static bool MappingBoltsPresent()
        {
            return (IsItemPresent(eSteelObjects.kMappingBolt));
        }

        /// <summary>
        /// Builds the same tree as WriteXml without token evaluation and writes into resultDstv
        /// instead of a file. The string starts empty and null is passed as the parent. Unlike
        /// WriteXml, the template name is not copied into Header.
        /// </summary>
        internal static BomLogicGroupTop writeDstv(ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate, out string resultDstv)
        {
            Header.TemplateType = (int)m_BomTemplateType;
            BomLogicGroupTop root = BomLogicGroup.createAllStructure(m_BomTemplateType);
            root.setHeader(Header);
            root.calculateValuesForItems();
            root.groupIdenticalChildren();
            root.calculateValues();
            resultDstv = "";
            root.writeDstv(ref resultDstv, null, ref bomUnits, ref _dstvTemplate);
            return root;
        }

        internal static bool IsDstvTemplate()
        {
            return (m_BomTemplateType == eTemplateType.kDstv);
        }

        /// <summary>
        /// Only DSTV templates with mapping bolts cap the number: the cap is the mapping count of
        /// the bolt table entry for the bolt's key, raised to at least 1. An unknown key keeps
        /// nMaxComponents. Example: a set of 3 with 2 mappings gives 2, a set of 3 with no mappings
        /// gives 1, and a set of 0 stays 0.
        /// </summary>
        internal static int getNumberOfNeccessaryBoltComponents(BomBoltItem bolt, int nMaxComponents)
        {
            int nResult = nMaxComponents;

            if (IsDstvTemplate() && MappingBoltsPresent())
            {
                BoltTableInfo boltTableInfo = m_Table.getBoltTableInfo(bolt.BoltTableKey);
                if (boltTableInfo != null)
                {
                    int nMappings = boltTableInfo.m_Mappings.Count;
                    if (nMappings < 1)
                        nMappings = 1;
                    if (nMappings < nResult)
                        nResult = nMappings;
                }
            }

            return nResult;
        }

        /// <summary>
        /// Expands each site bolt that stands for several equal parts into one bolt per equal part
        /// plus itself, dividing the main-part quantity evenly. Then every site bolt computes its
        /// connected main parts. Example: a bolt with quantity 6 and two equal-part ids becomes
        /// three bolts with 2 each.
        /// </summary>
        private static void ComputeAllConnectedMPsForSiteBolts()
        {
            // The count is captured before the loop so bolts appended inside it are not expanded
            // again.
            int nBoltSiteElementsCount = BomBoltsSite.Length;
            for (int i = 0; i < nBoltSiteElementsCount; i++)
            {
                BomBoltItem currentBolt = BomBoltsSite[i];
                for (int j = 0; j < currentBolt.m_strEqualPartIds.Count; j++)
                {
                    BomBoltItem newBolt = new BomBoltItem(currentBolt);
                    newBolt.Id = (string)currentBolt.m_strEqualPartIds[j];
                    // The copy gets fresh, empty lists so it is not treated as a group itself.
                    // m_strEqualPartAllConnObsIds must have an entry for every id in
                    // m_strEqualPartIds.
                    newBolt.m_strEqualPartIds = new System.Collections.ArrayList();
                    newBolt.m_strEqualPartAllConnObsIds = new System.Collections.ArrayList();
                    newBolt.AllConnObjIds = (string)currentBolt.m_strEqualPartAllConnObsIds[j];

                    newBolt.m_mainPartQuantity = currentBolt.m_mainPartQuantity / (currentBolt.m_strEqualPartIds.Count + 1);

                    Array.Resize(ref BomBoltsSite, BomBoltsSite.Length + 1);
                    BomBoltsSite.SetValue(newBolt, BomBoltsSite.Length - 1);
                }

                // The original is divided after the loop, while its id list still holds the count
                // used for the copies; only then are its lists reset.
                currentBolt.m_mainPartQuantity = currentBolt.m_mainPartQuantity / (currentBolt.m_strEqualPartIds.Count + 1);

                currentBolt.m_strEqualPartIds = new System.Collections.ArrayList();
                currentBolt.m_strEqualPartAllConnObsIds = new System.Collections.ArrayList();

            }

            // Runs over the enlarged list, so the new copies also compute their connected main
            // parts.
            foreach (BomBoltItem currentBolt in BomBoltsSite)
            {
                currentBolt.setAllSiteConnMPs();
            }


        }

        /// <summary>
        /// Splits beams and plates by isUnwindable. Unwindable ones go to FoldedElements, beams
        /// before plates; the others go to BeamsUnfolded or PlatesUnfolded. Each output keeps the
        /// order of the source array, and other item types are not examined.
        /// </summary>
        public static void getUnfoldedElements(out BomItem[] BeamsUnfolded, out BomItem[] PlatesUnfolded, out BomItem[] FoldedElements)
        {
            BeamsUnfolded = new BomItem[0];
            PlatesUnfolded = new BomItem[0];
            FoldedElements = new BomItem[0];

            foreach (BomBeamItem currentBeam in BomBeams)
                if (currentBeam.isUnwindable)
                {
                    Array.Resize(ref FoldedElements, FoldedElements.Length + 1);
                    FoldedElements.SetValue(currentBeam, FoldedElements.Length - 1);
                }
                else
                {
                    Array.Resize(ref BeamsUnfolded, BeamsUnfolded.Length + 1);
                    BeamsUnfolded.SetValue(currentBeam, BeamsUnfolded.Length - 1);

                }
            foreach (BomPlateItem currentPlate in BomPlates)
                if (currentPlate.isUnwindable)
                {
                    Array.Resize(ref FoldedElements, FoldedElements.Length + 1);
                    FoldedElements.SetValue(currentPlate, FoldedElements.Length - 1);
                }
                else
                {
                    Array.Resize(ref PlatesUnfolded, PlatesUnfolded.Length + 1);
                    PlatesUnfolded.SetValue(currentPlate, PlatesUnfolded.Length - 1);
                }
        }
    }

}
