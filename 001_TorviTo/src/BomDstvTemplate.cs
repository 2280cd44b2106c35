/*
 * Holds a DSTV nc1 export template that is backed by an XmlDocument. The constructor loads 17
 * slots of tag arrays from BomDbAccess, then readTemplate copies the root element's children into
 * fields: extension, range, min/max, bolt-assembly mode, separator, space flag, Z part folder and
 * up to 17 Part blocks of H-numbered tags. Callers change values through the properties or through
 * the arrays returned by getDstvTagAt. Reading XML or XMLforExport first runs writeTemplate, which
 * pushes the fields back into the same elements, and then returns the document text. IsInRange
 * tests a number against Min and Max unless Range is "All".
 */
using System;
using System.Xml;

namespace TorviTo
{
    /// <summary>
    /// Class for Dstv nc1 templates
    /// </summary>
    public class BomDstvTemplate
    {
        /// <summary>
        /// Get/Set the separator between the dstv tags
        /// </summary>
        public string Separator
        {
            get { return m_strSeparator; }
            set { m_strSeparator = value; }
        }

        /// <summary>
        /// Get/Set the extension for the export files
        /// </summary>
        public string Extension
        {
            get { return m_strExtension; }
            set { m_strExtension = value; }
        }

        /// <summary>
        /// Get/Set the behavior for dstv export if there are no parts connected to the
        /// main part. The default value is "Unconnected parts".
        /// It will be used as the folder name in Z part of the dstv data
        /// </summary>
        public string ZPart
        {
            get { return m_strZPart; }
            set { m_strZPart = value; }
        }

        /// <summary>
        /// Get/Set the flag for using bolt assemblies
        /// 0 => Don't use
        /// 1 => Use exploded
        /// 2 => Use unexploded
        /// </summary>
        public int UseExplodedBoltAssemblies
        {
            // Any int is accepted here, but when the template is read back, values other than 0
            // and 1 become 2 (see readTemplate).
            get { return m_nUseExplodedBoltAssemblies; }
            set { m_nUseExplodedBoltAssemblies = value; }
        }

        /// <summary>
        /// Get/Set if empty values are exported
        /// </summary>
        public bool PutSpaceForEmptyValues
        {
            // Stored in the "Space" element as "1" or "0".
            get { return m_bSpace; }
            set { m_bSpace = value; }
        }

        /// <summary>
        /// Returns true if the template XML structure is valid
        /// </summary>
        public bool IsValid
        {
            // False when the document has no root element; readTemplate and writeTemplate then do
            // nothing, and XML and XMLforExport return an empty string.
            get { return !(null == m_XmlDoc.DocumentElement); }
        }

        /// <summary>
        /// Returns the template as XML string
        /// </summary>
        public string XML
        {
            get
            {
                // writeTemplate runs first so the text reflects every property change since
                // construction; it edits m_XmlDoc in place, so the XmlDocument passed to the
                // constructor changes as well.
                if (IsValid)
                {
                    // update
                    writeTemplate();
                    return m_XmlDoc.InnerXml;
                }
                return "";
            }
        }

        /// <summary>
        /// Returns the Xml string for export
        /// </summary>
        public string XMLforExport
        {
            get
            {
                // Same flow as XML: refresh the document from the fields, then return its text.
                if (IsValid)
                {
                    // update
                    writeTemplate();
                    return m_XmlDoc.InnerXml;
                }
                return "";
            }
        }

        /// <summary>
        /// Inclusive lower bound used by IsInRange; when the "Min" element's text does not parse,
        /// the value becomes 0.
        /// </summary>
        public long Min
        {
            get { return m_lMin; }
            set { m_lMin = value; }
        }

        /// <summary>
        /// Inclusive upper bound used by IsInRange, read and written like Min.
        /// </summary>
        public long Max
        {
            get { return m_lMax; }
            set { m_lMax = value; }
        }

        /// <summary>
        /// Only the exact, case-sensitive value "All" switches off the Min/Max check in IsInRange.
        /// </summary>
        public string Range
        {
            get { return m_strRange; }
            set { m_strRange = value; }
        }

        private long m_lMin;
        private long m_lMax;
        /// <summary>
        /// Kept as a one-character string; the template stores it as a decimal character code.
        /// </summary>
        private string m_strSeparator = "";
        private string m_strRange = "";
        private bool m_bSpace;
        private string m_strExtension = "";
        private string m_strZPart = "";
        private XmlDocument m_XmlDoc;
        /// <summary>
        /// One tag array per template part, indexed by eDstvTemplatePart cast to int; the k-th Part
        /// element in the XML maps to slot k, so the order of Part elements decides which slot each
        /// one fills.
        /// </summary>
        private DstvTag[][] m_DstvTagParts;
        private int m_nUseExplodedBoltAssemblies;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_xmlDoc"></param>
        public BomDstvTemplate(XmlDocument _xmlDoc)
        {
            // The document is kept by reference, not copied, because writeTemplate later edits it
            // in place.
            m_XmlDoc = _xmlDoc;

            // initialize the DstvTag array
            m_DstvTagParts = new DstvTag[17][];
            // Exceptions from loading tags or reading the template are caught, so construction
            // always completes; slots filled before a failure keep their arrays and later ones
            // stay null.
            try
            {
                // The tag arrays must be loaded before readTemplate, because readTemplate writes
                // template values into them.
                m_DstvTagParts[(int)eDstvTemplatePart.kHeader] = BomDbAccess.getDstvTagsAt(eDstvPart.kHeader);
                // Several template parts draw on the same DSTV block type: kQuad and kCircle use
                // kH, kSCut to kSRound use kS, and the six Nth slots use kA.
                m_DstvTagParts[(int)eDstvTemplatePart.kQuad] = BomDbAccess.getDstvTagsAt(eDstvPart.kH);
                m_DstvTagParts[(int)eDstvTemplatePart.kCircle] = BomDbAccess.getDstvTagsAt(eDstvPart.kH);
                m_DstvTagParts[(int)eDstvTemplatePart.kZpart] = BomDbAccess.getDstvTagsAt(eDstvPart.kZ);
                m_DstvTagParts[(int)eDstvTemplatePart.kWChamfer] = BomDbAccess.getDstvTagsAt(eDstvPart.kW);
                m_DstvTagParts[(int)eDstvTemplatePart.kWRound] = BomDbAccess.getDstvTagsAt(eDstvPart.kW);
                m_DstvTagParts[(int)eDstvTemplatePart.kSCut] = BomDbAccess.getDstvTagsAt(eDstvPart.kS);
                m_DstvTagParts[(int)eDstvTemplatePart.kSLine] = BomDbAccess.getDstvTagsAt(eDstvPart.kS);
                m_DstvTagParts[(int)eDstvTemplatePart.kSSquare] = BomDbAccess.getDstvTagsAt(eDstvPart.kS);
                m_DstvTagParts[(int)eDstvTemplatePart.kSRound] = BomDbAccess.getDstvTagsAt(eDstvPart.kS);
                m_DstvTagParts[(int)eDstvTemplatePart.kNotch] = BomDbAccess.getDstvTagsAt(eDstvPart.kN);
                m_DstvTagParts[(int)eDstvTemplatePart.kNthRound] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);
                m_DstvTagParts[(int)eDstvTemplatePart.kNnthRound] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);
                m_DstvTagParts[(int)eDstvTemplatePart.kNthLine] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);
                m_DstvTagParts[(int)eDstvTemplatePart.kNthFixedPoint] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);
                m_DstvTagParts[(int)eDstvTemplatePart.kNthCorner] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);
                m_DstvTagParts[(int)eDstvTemplatePart.kNthRB] = BomDbAccess.getDstvTagsAt(eDstvPart.kA);

                readTemplate();
            }
            catch (XmlException)
            { }
            catch
            { }
        }

        /// <summary>
        /// Reads the class variables from the underlying XmlDocument
        /// </summary>
        private void readTemplate()
        {
            if (!IsValid)
                return;

            // Counts Part elements seen so far, so the first Part fills slot 0, the second slot 1,
            // and so on.
            int index = 0;
            // Only direct children of the root are examined; unknown names are ignored, and if a
            // name repeats, the later element wins.
            foreach (XmlNode elem in m_XmlDoc.DocumentElement.ChildNodes)
            {
                switch (elem.Name)
                {
                    case "Extension":
                        m_strExtension = elem.InnerText;
                        break;
                    case "Range":
                        m_strRange = elem.InnerText;
                        break;
                    case "Min":
                        // TryParse sets the field to 0 when the text is not a 64-bit integer, for
                        // example "" or "1.5".
                        Int64.TryParse(elem.InnerText, out m_lMin);
                        break;
                    case "Max":
                        Int64.TryParse(elem.InnerText, out m_lMax);
                        break;
                    case "Exploded":
                        // Case-insensitive "False", "Falsch" or "0" give mode 0 and "1" gives 1;
                        // anything else, including "True", "2" or empty text, gives 2.
                        if (0 == String.Compare(elem.InnerText, "False", System.StringComparison.InvariantCultureIgnoreCase) ||
                            0 == String.Compare(elem.InnerText, "Falsch", System.StringComparison.InvariantCultureIgnoreCase) ||
                            0 == String.Compare(elem.InnerText, "0", System.StringComparison.InvariantCultureIgnoreCase))
                            m_nUseExplodedBoltAssemblies = 0;
                        else if (0 == String.Compare(elem.InnerText, "1", System.StringComparison.InvariantCultureIgnoreCase))
                            m_nUseExplodedBoltAssemblies = 1;
                        else
                            m_nUseExplodedBoltAssemblies = 2;

                        break;
                    case "Separator":
                        {
                            Int64 iSep = 0;
                            // The text is a decimal character code, so "59" becomes ";" and "9" a
                            // tab; non-numeric text leaves the previous separator.
                            if (Int64.TryParse(elem.InnerText, out iSep))
                            {
                                try
                                {
                                    // Convert.ToChar throws OverflowException for codes outside 0
                                    // to 65535, such as -1 or 70000; the separator then stays
                                    // unchanged.
                                    m_strSeparator = System.Convert.ToChar(iSep).ToString();
                                }
                                catch (OverflowException)
                                {
                                    //// There was no character with the corresponding Unicode value matching the value
                                }
                            }
                        }
                        break;
                    case "Space":
                        // Uses the same false words as Exploded; any other text, including empty
                        // text, turns the flag on.
                        if (0 == String.Compare(elem.InnerText, "False", System.StringComparison.InvariantCultureIgnoreCase) ||
                            0 == String.Compare(elem.InnerText, "Falsch", System.StringComparison.InvariantCultureIgnoreCase) ||
                            0 == String.Compare(elem.InnerText, "0", System.StringComparison.InvariantCultureIgnoreCase)
                            )
                            m_bSpace = false;
                        else
                            m_bSpace = true;
                        break;
                    case "ZPart":
                        m_strZPart = elem.InnerText;
                        // Empty ZPart text is replaced by the localized prompt, which falls back
                        // to "Unconnected parts".
                        if (string.IsNullOrEmpty(m_strZPart))
                            m_strZPart = BomDbAccess.getPrompt((int)ePromptId.kConnectedFolderZPart, "Unconnected parts");
                        break;
                    case "Part":
                        // continue moves to the next root child without incrementing index, so
                        // every Part after the 17th is ignored.
                        if (index >= 17)    // maximum 17 parts
                            continue;
                        DstvTag[] dstvParts = m_DstvTagParts[index];

                        foreach (XmlNode tag in elem.ChildNodes)
                        {
                            // Only child elements named H followed by digits are used, and the
                            // number is 1-based, so H4 sets tag index 3; names such as "H" or "Hx"
                            // are skipped, and numbers past the array length are dropped.
                            if (tag.NodeType == XmlNodeType.Element &&
                                tag.Name.StartsWith("H") &&
                                1 != tag.Name.Length)
                            {
                                int nIndex = 0;
                                if (int.TryParse(tag.Name.Substring(1), out nIndex))
                                {
                                    nIndex--;
                                    if (nIndex < dstvParts.Length)
                                        dstvParts[nIndex].Value = tag.InnerText;
                                }
                            }
                        }
                        index++;
                        break;
                    default:
                        break;
                }
            }
            // check Part12, Part13, ..., Part17 tag H4 - is necessary
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNthRound][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNthRound][3].Value = "%IOrder";
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNnthRound][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNnthRound][3].Value = "%IOrder";
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNthLine][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNthLine][3].Value = "%IOrder";
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNthFixedPoint][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNthFixedPoint][3].Value = "%IOrder";
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNthCorner][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNthCorner][3].Value = "%IOrder";
            if (String.IsNullOrEmpty(m_DstvTagParts[(int)eDstvTemplatePart.kNthRB][3].Value))
                m_DstvTagParts[(int)eDstvTemplatePart.kNthRB][3].Value = "%IOrder";
        }

        /// <summary>
        /// Writes the class variables to the underlying XmlDocument
        /// </summary>
        private void writeTemplate()
        {
            // Mirrors readTemplate over the same root children in the same order, overwriting
            // their text; it never adds elements, so a value whose element is absent from the
            // document is not saved.
            if (!IsValid)
                return;

            int index = 0;
            foreach (XmlNode elem in m_XmlDoc.DocumentElement.ChildNodes)
            {
                switch (elem.Name)
                {
                    case "Extension":
                        elem.InnerText = m_strExtension;
                        break;
                    case "Range":
                        elem.InnerText = m_strRange;
                        break;
                    case "Min":
                        elem.InnerText = m_lMin.ToString();
                        break;
                    case "Max":
                        elem.InnerText = m_lMax.ToString();
                        break;
                    case "Exploded":
                        // Written as a number, so a template that said "False" is saved as "0" and
                        // one that said "True" as "2".
                        elem.InnerText = m_nUseExplodedBoltAssemblies.ToString();
                        break;
                    case "Separator":
                        {
                            // An empty separator leaves the element's existing text untouched;
                            // otherwise the first character's code is written, so ";" becomes
                            // "59".
                            if (!string.IsNullOrEmpty(m_strSeparator))
                            {
                                Int64 i = m_strSeparator[0];
                                elem.InnerText = i.ToString();
                            }
                        }
                        break;
                    case "Space":
                        elem.InnerText = m_bSpace ? "1" : "0";
                        break;
                    case "ZPart":
                        elem.InnerText = m_strZPart;
                        break;
                    case "Part":
                        // Counts slots the same way as readTemplate, so the k-th Part element
                        // receives slot k's tag values.
                        if (index >= 17)
                            continue;
                        DstvTag[] dstvParts = m_DstvTagParts[index];

                        foreach (XmlNode tag in elem.ChildNodes)
                        {
                            if (tag.NodeType == XmlNodeType.Element &&
                                tag.Name.StartsWith("H") &&
                                1 != tag.Name.Length
                                )
                            {
                                int nIndex = 0;
                                // Same 1-based H numbering as readTemplate: H1 receives
                                // dstvParts[0].
                                if (int.TryParse(tag.Name.Substring(1), out nIndex))
                                {
                                    nIndex--;
                                    if (nIndex < dstvParts.Length)
                                        tag.InnerText = dstvParts[nIndex].Value;
                                }
                            }
                        }
                        index++;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Returns the stored array itself, not a copy, so tag values the caller changes are what
        /// writeTemplate later saves.
        /// </summary>
        public DstvTag[] getDstvTagAt(eDstvTemplatePart _dstvPart)
        {
            return m_DstvTagParts[(int)_dstvPart];
        }

        /// <summary>
        /// Check if the template is valid for the parameter that is it in the Num-Range
        /// </summary>
        /// <param name="NumP">the parameter</param>
        /// <returns>True if it is in Num-Range, otherwise false</returns>
        public bool IsInRange(String NumP)
        {
            bool bResult = true;
            // Any text that is not a 64-bit integer returns true, so such parameters always count
            // as in range.
            if (BomUtils.IsNumeric(NumP))
            {
                long lNum = 0;
                if (Int64.TryParse(NumP, out lNum))
                {
                    // Bounds are inclusive: with Min 100 and Max 199, "150" and "199" are in range
                    // and "200" is not, unless Range is "All".
                    bResult = (m_strRange == "All" || (lNum >= m_lMin && lNum <= m_lMax));
                }
            }
            return bResult;
        }

    };
}
