/*
 * Assigns reusable numbers to distinct bolt, site-bolt and connector descriptions through a static
 * tracker. It also supplies helpers for reading and writing position and size attributes on XML
 * nodes, for comparing sort keys and for sorting item arrays in place. The comparisons return 1
 * when the first value sorts before the second, 0 when tied and -1 when it sorts after, and every
 * quicksort here moves values that return 1 toward the start. BomSorting reads key names and a
 * direction from XML and always appends a final "SortId" key; the sorts take their key types and
 * direction from BomSorting instances held on BomItem and BomMainPart. Tracker state is static and
 * shared by the whole process, so resetAll must run before a fresh numbering pass.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;

using System.Collections;
using System.Globalization;

namespace TorviTo
{
    /// <summary>
    /// Process-wide registry that remembers each distinct bolt, site bolt and connector description
    /// together with the number given to it, and holds counters for the next numbers and a running
    /// order value. It has a private constructor and only static members, so all callers see the
    /// same lists until resetAll replaces them.
    /// </summary>
    public class BomDstvGlobalItemTracker
    {
        /// <summary>
        /// Description of a bolt set; two values count as the same bolt when every field except
        /// nNumber matches exactly (see IsEqual_BoltData).
        /// </summary>
        public struct BoltData
        {
            /// <summary>
            /// Number assigned to this description; IsBoltUsed and IsBoltSiteUsed return it, but it
            /// never takes part in equality.
            /// </summary>
            public long nNumber;

            public String sStandard;
            public String sSetName;
            public double dBoltLength;
            public double dDiameter;
            public String sExternal1;
            public String sExternal3;
        }

        /// <summary>
        /// Description of a connector whose identity is its standard plus its diameter; nNumber
        /// only carries the assigned number.
        /// </summary>
        public struct ConnectorData
        {
            public long nNumber;

            public String sStandard;
            public double dDiameter;
        }

        private static int m_nOrder=1;	        // since the 620000 order is used to sort the bolts at BLG+PLG they
												// must be in the same logical group to have the bolt table printed 
												// one time for each mark type

        private static long      m_nBoltNumber = 500000;         // bolt CSC number units low
        private static long      m_nBoltSiteNumber = 600000;     // site bolt CSC number units low
        private static long      m_nConnectorNumber = 550000;    // connector CSC number units low

        /// <summary>
        /// Untyped lists of BoltData or ConnectorData values in insertion order; lookups scan them
        /// linearly and the first equal entry wins, so an equal entry added later is never
        /// returned.
        /// </summary>
        private static System.Collections.ArrayList m_BoltTraker = new System.Collections.ArrayList();
        /// <summary>
        /// Kept apart from the bolt list, so the same BoltData can carry one number as a bolt and
        /// another as a site bolt.
        /// </summary>
        private static System.Collections.ArrayList m_BoltSiteTraker = new System.Collections.ArrayList();
        private static System.Collections.ArrayList m_ConnectorTraker = new System.Collections.ArrayList();

		#region Getters and Setters

		public static int Order
		{
			get { return m_nOrder; }
			set { m_nOrder = value; }
		}

		/// <summary>
		/// The tracker never advances BoltNumber, BoltSiteNumber or ConnectorNumber itself; they
		/// change only through these setters and resetAll, so advancing them is up to the callers.
		/// </summary>
		public static long BoltNumber 
		{
			get { return m_nBoltNumber; }
			set { m_nBoltNumber = value; }
		}

		public static long BoltSiteNumber 
		{
			get { return m_nBoltSiteNumber; }
			set { m_nBoltSiteNumber = value; }
		}

		public static long ConnectorNumber 
		{
			get { return m_nConnectorNumber; }
			set { m_nConnectorNumber = value; }
		}

		#endregion
		#region Contructors

        private BomDstvGlobalItemTracker()
		{
		}
		#endregion

        /// <summary>
        /// Strings are compared with ==, which is ordinal and case-sensitive, and doubles with
        /// exact ==, so a diameter of 16.0 and one of 16.0000001 make different bolts. nNumber is
        /// ignored, so a lookup key can carry any number.
        /// </summary>
        private static bool IsEqual_BoltData(BomDstvGlobalItemTracker.BoltData bd1, BomDstvGlobalItemTracker.BoltData bd2)
        {
            bool bResult = false;
            if (bd1.sStandard == bd2.sStandard &&
                bd1.sSetName == bd2.sSetName &&
                bd1.dBoltLength == bd2.dBoltLength &&
                bd1.dDiameter == bd2.dDiameter &&
                bd1.sExternal1 == bd2.sExternal1 &&
                bd1.sExternal3 == bd2.sExternal3)
            {
                bResult = true;
            }
            return bResult;
        }

        /// <summary>
        /// Same exact-match rules as IsEqual_BoltData, applied to standard and diameter only.
        /// </summary>
        private static bool IsEqual_ConnectorData(BomDstvGlobalItemTracker.ConnectorData cd1, BomDstvGlobalItemTracker.ConnectorData cd2)
        {
            bool bResult = false;
            if (cd1.sStandard == cd2.sStandard &&
                cd1.dDiameter == cd2.dDiameter)
            {
                bResult = true;
            }
            return bResult;
        }

		#region methods
		
		/// <summary>
		/// Resets only the order counter; the number counters and the tracked lists are left as
		/// they are.
		/// </summary>
		public static void resetOrder()
		{
			m_nOrder = 1;
		}

		/// <summary>
		/// Post-increment: returns the current order and then advances it, so after resetOrder or
		/// resetAll the first call returns 1 and the next returns 2.
		/// </summary>
		public static int getNextOrder()
		{
			return m_nOrder++;
		}

        /// <summary>
        /// Returns the number stored with the first tracked connector equal to cd, or -1 when none
        /// matches; the number carried in cd itself is ignored. AddUsedConnector does not check for
        /// duplicates, so the lookup is what keeps one number per description.
        /// </summary>
        public static long IsConnectorUsed(BomDstvGlobalItemTracker.ConnectorData cd)
		{
            long nConnDscrNumber = -1;
            foreach (BomDstvGlobalItemTracker.ConnectorData cdVar in m_ConnectorTraker)
            {
                if (BomDstvGlobalItemTracker.IsEqual_ConnectorData(cdVar, cd))
                {
                    nConnDscrNumber = cdVar.nNumber;
                    break;
                }
            }
            return nConnDscrNumber;
		}

        /// <summary>
        /// Appends cd as given, including its nNumber, without checking whether an equal entry
        /// already exists.
        /// </summary>
        public static void AddUsedConnector(BomDstvGlobalItemTracker.ConnectorData cd)
		{
            m_ConnectorTraker.Add(cd);
		}

        /// <summary>
        /// Same lookup as IsConnectorUsed over the bolt list, with -1 meaning not yet tracked; the
        /// site bolt list is not searched.
        /// </summary>
        public static long IsBoltUsed(BomDstvGlobalItemTracker.BoltData bd)
		{
            long nBoltDscrNumber = -1;
            foreach (BomDstvGlobalItemTracker.BoltData bdVar in m_BoltTraker)
            {
                if (BomDstvGlobalItemTracker.IsEqual_BoltData(bdVar, bd))
                {
                    nBoltDscrNumber = bdVar.nNumber;
                    break;
                }
            }
            return nBoltDscrNumber;
		}

        /// <summary>
        /// Appends without a duplicate check; if an equal bolt is added twice, lookups keep
        /// returning the first number.
        /// </summary>
        public static void AddUsedBolt(BomDstvGlobalItemTracker.BoltData bd)
		{
            m_BoltTraker.Add(bd);
		}

        /// <summary>
        /// Searches only the site bolt list, so a bolt already tracked through AddUsedBolt still
        /// returns -1 here.
        /// </summary>
        public static long IsBoltSiteUsed(BomDstvGlobalItemTracker.BoltData bd)
		{
            long nBoltSiteDscrNumber = -1;
            foreach (BomDstvGlobalItemTracker.BoltData bdVar in m_BoltSiteTraker)
            {
                if (BomDstvGlobalItemTracker.IsEqual_BoltData(bdVar, bd))
                {
                    nBoltSiteDscrNumber = bdVar.nNumber;
                    break;
                }
            }
            return nBoltSiteDscrNumber;
		}

        public static void AddUsedBoltSite(BomDstvGlobalItemTracker.BoltData bd)
		{
            m_BoltSiteTraker.Add(bd);
		}
		
		/// <summary>
		/// Restores every counter to its starting value and replaces the three lists with new empty
		/// ones, so no earlier description can match afterwards.
		/// </summary>
		public static void resetAll()
		{
			m_nOrder = 1;
			m_nBoltNumber = 500000;          // bolt CSC number units low
			m_nBoltSiteNumber = 600000;      // site bolt CSC number units low
			m_nConnectorNumber= 550000;      // connector CSC number units low	
			m_BoltTraker = new System.Collections.ArrayList();
			m_BoltSiteTraker = new System.Collections.ArrayList();
			m_ConnectorTraker = new System.Collections.ArrayList();
		}
		#endregion
	}

    /// <summary>
    /// Stateless helpers used by the report code, apart from the two public static fields below.
    /// </summary>
    static class BomUtils
    {
        public static Boolean AutomaticTests = false;              // set to true only automatic test case usage

        #region Microsoft Load first Bug Fix
        //
        // thos variable is used to save the native number format that will be overwritten 
        // by the Asia To please MicroSoft Load First Bug
        //
        public static NumberFormatInfo m_OriginalNumberFormat = null;

        /// <summary>
        /// XmlAttributeCollection's string indexer returns null when no attribute has that name, so
        /// callers test the result for null.
        /// </summary>
        public static System.Xml.XmlAttribute FindAttributeByName(XmlAttributeCollection listNodes, String nodeName)
        {
            return listNodes[nodeName];
        }

        /// <summary>
        /// Reads Height, Left, Top and Width in that order, parsing each with the current culture
        /// and truncating toward zero through the int cast, so "12.7" gives 12 and "-3.9" gives -3;
        /// text that does not parse gives 0. Returns false at the first missing attribute, after
        /// the earlier outputs have already been overwritten.
        /// </summary>
        public static bool FindControlRect(XmlAttributeCollection collection, ref double height, ref double left, ref double top, ref double width)
        {


            XmlAttribute attr = FindAttributeByName(collection, "Height");
            if (attr == null)
            {
                return false;
            }
            double.TryParse(attr.Value, out height);
            height = (int)height;

            attr = FindAttributeByName(collection, "Left");
            if (attr == null)
            {
                return false;
            }
            double.TryParse(attr.Value, out left);
            left = (int)left;

            attr = FindAttributeByName(collection, "Top");
            if (attr == null)
            {
                return false;
            }
            double.TryParse(attr.Value, out top);
            top = (int)top;

            attr = FindAttributeByName(collection, "Width");
            if (attr == null)
            {
                return false;
            }
            double.TryParse(attr.Value, out width);
            width = (int)width;

            return true;
        }

        /// <summary>
        /// Rejects a negative height before touching the node, and returns false without changes
        /// when the Height attribute is absent; otherwise writes the value with current-culture
        /// formatting and returns true.
        /// </summary>
        public static bool SetSectionHeight(XmlAttributeCollection sectionAttributes, double dSectionHeight)
        {
            XmlAttribute attr = FindAttributeByName(sectionAttributes, "Height");
            if (dSectionHeight < 0)
            {
                return false;
            }
            if (attr == null)
            {
                return false;
            }
            String sHight = attr.Value;
            double dOrgSectionlHight = 0.0;
            double.TryParse(sHight, out dOrgSectionlHight);
            attr.Value = dSectionHeight.ToString();
            return true;
        }


        /// <summary>
        /// Writes Height, Left, Top and Width in that order with current-culture formatting; if a
        /// later attribute is missing it returns false with the earlier ones already changed, which
        /// can leave the rectangle partly updated.
        /// </summary>
        public static bool SetControlRect(XmlAttributeCollection collection, double height, double left, double top, double width)
        {
            XmlAttribute attr = FindAttributeByName(collection, "Height");
            if (attr == null)
            {
                return false;
            }
            attr.Value = height.ToString();
            attr = FindAttributeByName(collection, "Left");
            if (attr == null)
            {
                return false;
            }
            attr.Value = left.ToString();
            attr = FindAttributeByName(collection, "Top");
            if (attr == null)
            {
                return false;
            }
            attr.Value = top.ToString();
            attr = FindAttributeByName(collection, "Width");
            if (attr == null)
            {
                return false;
            }
            attr.Value = width.ToString();
            return true;
        }

        /// <summary>
        /// Searches every part element in the whole document, however deeply nested, and returns
        /// true for the first whose class attribute text equals steelObj exactly; no part elements
        /// gives false. Every part element must carry a class attribute, because a missing one
        /// yields null and the InnerText read throws.
        /// </summary>
        public static bool isTypePresent(String steelObj, XmlDocument bomDoc)
        {
            XmlNodeList nodeList = bomDoc.SelectNodes("//part");
            if (nodeList.Count > 0)
            {
                foreach (XmlNode node in nodeList)
                {
                    if (FindAttributeByName(node.Attributes, "class").InnerText == steelObj)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        #endregion

        /// <summary>
        /// Numeric comparator in the file's convention: with bSortUp true it returns 1 when d1 &lt;
        /// d2, -1 when d1 &gt; d2 and 0 when Equals holds, and bSortUp false negates this. Example:
        /// (2, 5, true) gives 1 and (2, 5, false) gives -1. double.Equals treats NaN as equal to
        /// NaN, so two NaNs tie, while a NaN against a number falls through to 1.
        /// </summary>
        public static int isLower(double d1, double d2, bool bSortUp)
        {
            int nReturn = 1;

            if (d1.Equals(d2))
            {
                nReturn = 0;
            }
            else if (d1 > d2)
            {
                nReturn = -1;
            }
            if (!bSortUp)
            {
                nReturn = -nReturn;
            }
            return nReturn;
        }

        /// <summary>
        /// Natural-order comparison: each string is split into runs of digits and non-digits, and
        /// runs are compared pairwise, digit runs by numeric value and the others with
        /// culture-sensitive CompareTo. With bSortUp true, "a2" against "a10" ties on "a", then 2
        /// against 10 gives CompareTo -1, which is negated to 1, so "a2" sorts first. When one
        /// string runs out with all compared runs equal, the shorter string sorts first when
        /// sorting up and last otherwise.
        /// </summary>
        public static int isLower(string s1, string s2, bool bSortUp)
        {
            // Null and empty strings are settled before the direction is considered: both empty
            // tie, an empty s1 returns -1 and an empty s2 returns 1, whatever bSortUp is.
            if (string.IsNullOrEmpty(s1) && string.IsNullOrEmpty(s2))
            {
                return 0;
            }
            else if (string.IsNullOrEmpty(s1))
            {
                return -1;
            }
            else if (string.IsNullOrEmpty(s2))
            {
                return 1;
            }

            int strLen1 = s1.Length;
            int strLen2 = s2.Length;
            // Loop while neither index has reached the end of the string
            int index1 = 0;
            int index2 = 0;
            while (index1 < strLen1 && index2 < strLen2)
            {
                char s1Char = s1[index1];
                char s2Char = s2[index2];
                // Buffers are sized to the whole string so any run fits; a new pair is allocated
                // for every run compared.
                char[] part1 = new char[strLen1];
                int part1Count = 0;

                char[] part2 = new char[strLen2];
                int part2Count = 0;
                // Find the next integer or non-integer for string 1.  

                do
                {
                    // Collects one run: the first character always goes in, and collection
                    // continues while each next character is of the same kind (digit or not) as
                    // the run's first character, stopping at the end of the string.
                    part1[part1Count++] = s1Char;
                    index1++;
                    if (index1 >= strLen1)
                        break;
                    s1Char = s1[index1];
                }
                while (char.IsDigit(s1Char) == char.IsDigit(part1[0]));

                do
                {
                    part2[part2Count++] = s2Char;
                    index2++;
                    if (index2 >= strLen2)
                        break;
                    s2Char = s2[index2];
                }
                while (char.IsDigit(s2Char) == char.IsDigit(part2[0]));

                string part1Str = new string(part1);
                string part2Str = new string(part2);
                int result;

                // If both parts are integers.  
                if (char.IsDigit(part1[0]) && char.IsDigit(part2[0]))
                {
                    long longPart1 = 0;
                    long longPart2 = 0;

                    // Digit runs compare by value, so "007" ties with "7"; if TryParse fails, as
                    // for a run longer than a long can hold, that run counts as 0.
                    long.TryParse(part1Str, out longPart1);
                    long.TryParse(part2Str, out longPart2);

                    result = longPart1.CompareTo(longPart2);
                }
                else
                {
                    result = part1Str.CompareTo(part2Str);
                }

                // If the integers or non-integers are different, return the difference.  
                if (result != 0)
                {
                    // Sorting up returns the negated comparison, so the smaller run gives 1 and
                    // sorts first; sorting down returns the comparison as is.
                    if (bSortUp)
                    {
                        return -result;
                    }
                    else
                    {
                        return result;
                    }
                }
            }

            // Index equals string length, so return the difference.  
            if (bSortUp)
            {
                return Math.Sign(strLen2 - strLen1);
            }
            else
            {
                return Math.Sign(strLen1 - strLen2);
            }
        }

        /// <summary>
        /// Compares two sort-key arrays key by key and returns the first non-zero result, so
        /// earlier keys take precedence. sorting.SortType is read at the same index as the keys and
        /// must be at least as long as the shorter array. A null array gives -1 against a non-null
        /// one, and like every result here it is negated at the end when the direction is kDown.
        /// </summary>
        public static int BomItemIsLower(String[] s1, String[] s2, BomSorting sorting)
        {
            int n1 = 1;     // the default is s1 > s2
            int nReturn = n1;

            if (s1 == null && s2 == null)
            {
                // means that they are equal
                n1 = 0;
                nReturn = n1;
            }
            else if (s1 == null)
            {
                // means that s1 < s2
                n1 = -1;
                nReturn = n1;
            }
            else if (s2 == null)
            {
                // means that s1 > s2
                n1 = 1;
                nReturn = n1;
            }
            else
            {

                int nSize1 = s1.Length;                // number of keys to be compared
                int nSize2 = s2.Length;                // number of keys to be compared

                int maxSize = nSize1;
                if (nSize2 < nSize1)
                {
                    maxSize = nSize2;
                }

                // the pools that contain less keys is always lower
                n1 = 0;
                // This length-based value survives only when the shorter array is empty, because
                // every pass of the loop below assigns n1; when the arrays share keys and all of
                // them tie, the result is 0 whatever the lengths.
                if (nSize1 != nSize2)
                {
                    if (nSize1 < nSize2)
                    {
                        n1 = 1;
                    }
                    else
                    {
                        n1 = -1;
                    }
                }

                for (int i = 0; i < maxSize; i++)
                {

                    String v1 = s1[i];
                    String v2 = s2[i];

                    // verifies that both are != from "" and null
                    if (v1 != null && v2 != null && v1 != "" && v2 != "")
                    {
                        // Under kDown this branch negates once here and once more at the end, so
                        // the net reversal comes from isLower's own bSortUp argument: for "a2"
                        // against "a10", isLower returns -1, this negation gives 1 and the final
                        // one gives -1, so "a2" sorts after "a10".
                        if (sorting.SortType[i] == eSortType.kLexicographic)
                        {
                            n1 = isLower(v1, v2, sorting.direction == eSortingDirection.kUp);
                            if (sorting.direction == eSortingDirection.kDown)
                            {
                                n1 = -n1;
                            }
                        }
                        // 0 = btLexicographic, 1 = btAlphaNumeric, 2 =  btNumericOnly
                        else if (sorting.SortType[i] == eSortType.kNumericOnly)
                        {
                            double d1 = 0.0;              // if it is not possible to convert to double, will be 0
                            double d2 = 0.0;              // if it is not possible to convert to double, will be 0
                            double.TryParse(v1, out d1);
                            double.TryParse(v2, out d2);
                            // Same double negation as the lexicographic branch: comparing 2 with
                            // 10 under kDown, isLower gives -1, this line gives 1 and the end
                            // gives -1, so larger numbers come first.
                            n1 = isLower(d1, d2, sorting.direction == eSortingDirection.kUp);
                            if (sorting.direction == eSortingDirection.kDown)
                            {
                                n1 = -n1;
                            }
                        }
                        else
                        {
                            // Alphanumeric keys, and any other SortType value, including the
                            // SortId key that BomSorting appends, use culture-sensitive
                            // String.CompareTo without splitting out digit runs, so "10" sorts
                            // before "9" when sorting up; a smaller v1 maps to 1.
                            int n = v1.CompareTo(v2);
                            if (n > 0)
                            {
                                n1 = -1;
                            }
                            else if (n < 0)
                            {
                                n1 = 1;
                            }
                            else
                            {
                                n1 = 0;
                            }
                        }
                    }
                    else if ((v1 == null && v2 == null) ||
                        (v1 == "" && v2 == ""))
                    {
                        // if they are equal both NULL or both == ""
                        n1 = 0;
                    }
                    else if (v1 == null || v1 == "")
                    {
                        // if the first is lower than second one
                        n1 = -1;
                    }
                    else
                    {
                        // if the fist is greater than second one
                        n1 = 1;
                    }

                    // if it is not a zero result, is already comuted a result
                    if (n1 != 0)
                    {
                        break;
                    }
                }

                nReturn = n1;
            }
            // Applied to every outcome, including the null-array cases above, so kDown reverses
            // the whole ordering.
            if (sorting.direction == eSortingDirection.kDown)
            {
                nReturn = -nReturn;
            }
            return nReturn;
        }

        /// <summary>
        /// Hoare-style quicksort over the inclusive range startPos..endPos of an ArrayList whose
        /// items must all be BomLogicGroupDetailDrawing, ordered by the strLexSort keys of their
        /// detail drawings. Elements that compare as 1 against the pivot move left, and each side
        /// is then sorted recursively. bUseSPSorting true selects BomItem.SPSorting and false
        /// selects BomItem.DSorting. The sort is not stable, so items with tied keys can change
        /// order.
        /// </summary>
        public static void QSortBomLogicGroupDetailDrawings(System.Collections.ArrayList srcArray, int startPos, int endPos, bool bUseSPSorting)
        {
            int i = startPos;
            int j = endPos;

            if (i >= j)
            {
                return;
            }

            // Holds the middle element's key array reference, so the pivot keys stay fixed even
            // after that element is swapped elsewhere.
            String[] x = ((BomLogicGroupDetailDrawing)srcArray[(startPos + endPos) / 2]).DetailDrawing.strLexSort;

            BomSorting sorting = BomItem.SPSorting;
            if (!bUseSPSorting)
            {
                sorting = BomItem.DSorting;
            }

            while (i <= j)
            {

                // Elements that tie with the pivot stop both scans and get swapped, which spreads
                // equal keys over both halves.
                while (BomItemIsLower(((BomLogicGroupDetailDrawing)srcArray[i]).DetailDrawing.strLexSort, x, sorting) == 1)
                {
                    i++;
                }

                while (BomItemIsLower(((BomLogicGroupDetailDrawing)srcArray[j]).DetailDrawing.strLexSort, x, sorting) == -1)
                {
                    j--;
                }

                // After a swap both indices step past the exchanged pair; once they cross,
                // startPos..j and i..endPos are the halves still to sort.
                if (i <= j)
                {
                    // do the exchange 
                    BomLogicGroupDetailDrawing temp = (BomLogicGroupDetailDrawing)srcArray[i];
                    srcArray[i] = srcArray[j];
                    srcArray[j] = temp;

                    i++;
                    j--;
                }
            }

            if (startPos < j)
            {
                QSortBomLogicGroupDetailDrawings(srcArray, startPos, j, bUseSPSorting);
            }

            if (i < endPos)
            {
                QSortBomLogicGroupDetailDrawings(srcArray, i, endPos, bUseSPSorting);
            }
        }

        /// <summary>
        /// Same partition scheme as QSortBomLogicGroupDetailDrawings, for an ArrayList of
        /// BomLogicItem ordered by their m_myItem.strLexSort keys, always under BomItem.SPSorting.
        /// </summary>
        public static void QSortBomLogicItems(System.Collections.ArrayList srcArray, int startPos, int endPos)
        {
            int i = startPos;
            int j = endPos;

            if (i >= j)
            {
                return;
            }

            String[] x = ((BomLogicItem)srcArray[(startPos + endPos) / 2]).m_myItem.strLexSort;

            while (i <= j)
            {

                while (BomItemIsLower(((BomLogicItem)srcArray[i]).m_myItem.strLexSort, x, BomItem.SPSorting) == 1)
                {
                    i++;
                }

                while (BomItemIsLower(((BomLogicItem)srcArray[j]).m_myItem.strLexSort, x, BomItem.SPSorting) == -1)
                {
                    j--;
                }

                if (i <= j)
                {
                    // do the exchange 
                    BomLogicItem temp = (BomLogicItem)srcArray[i];
                    srcArray[i] = srcArray[j];
                    srcArray[j] = temp;

                    i++;
                    j--;
                }
            }

            if (startPos < j)
            {
                QSortBomLogicItems(srcArray, startPos, j);
            }

            if (i < endPos)
            {
                QSortBomLogicItems(srcArray, i, endPos);
            }
        }

        /// <summary>
        /// Same quicksort on a BomItem array, with the flag in the opposite sense to
        /// QSortBomLogicGroupDetailDrawings: bUseDSorting true selects BomItem.DSorting. swapItem
        /// serves only as the swap temporary; afterwards it holds the element last moved by any
        /// swap in the recursion, or stays unchanged if no swap happened.
        /// </summary>
        public static void QSortBomItems(BomItem[] srcArray, int startPos, int endPos, ref BomItem swapItem, bool bUseDSorting)
        {
            int i = startPos;
            int j = endPos;

            if (i >= j)
            {
                return;
            }

            String[] x = srcArray[(startPos + endPos) / 2].strLexSort;

            BomSorting sorting = BomItem.SPSorting;
            if (bUseDSorting)
            {
                sorting = BomItem.DSorting;
            }

            while (i <= j)
            {
                while (BomItemIsLower(srcArray[i].strLexSort, x, sorting) == 1)
                {
                    i++;
                }

                while (BomItemIsLower(srcArray[j].strLexSort, x, sorting) == -1)
                {
                    j--;
                }

                if (i <= j)
                {
                    // do the exchange 
                    swapItem = srcArray[i];
                    srcArray[i] = srcArray[j];
                    srcArray[j] = swapItem;

                    i++;
                    j--;
                }
            }

            if (startPos < j)
            {
                QSortBomItems(srcArray, startPos, j, ref swapItem, bUseDSorting);
            }

            if (i < endPos)
            {
                QSortBomItems(srcArray, i, endPos, ref swapItem, bUseDSorting);
            }
        }

        /// <summary>
        /// Sorts assemblies by Name with the natural-order string comparison, always ascending, so
        /// "A2" comes before "A10" and null or empty names go to the end; swapItem is only the swap
        /// temporary.
        /// </summary>
        public static void QSortAssemblies(BomAssembly[] srcArray, int startPos, int endPos, ref BomAssembly swapItem)
        {
            int i = startPos;
            int j = endPos;

            if (i >= j)
            {
                return;
            }

            String x = srcArray[(startPos + endPos) / 2].Name;

            while (i <= j)
            {
                while (isLower(srcArray[i].Name, x, true) == 1)
                {
                    i++;
                }

                while (isLower(srcArray[j].Name, x, true) == -1)
                {
                    j--;
                }

                if (i <= j)
                {
                    // do the exchange 
                    swapItem = srcArray[i];
                    srcArray[i] = srcArray[j];
                    srcArray[j] = swapItem;

                    i++;
                    j--;
                }
            }

            if (startPos < j)
            {
                QSortAssemblies(srcArray, startPos, j, ref swapItem);
            }

            if (i < endPos)
            {
                QSortAssemblies(srcArray, i, endPos, ref swapItem);
            }
        }

        /// <summary>
        /// Sorts main parts by their m_strMPLexSort keys under BomMainPart.MPSorting, with the same
        /// partition scheme and swap temporary as QSortBomItems.
        /// </summary>
        public static void QSortMainParts(BomMainPart[] srcArray, int startPos, int endPos, ref BomMainPart swapItem)
        {
            int i = startPos;
            int j = endPos;

            if (i >= j)
            {
                return;
            }

            String[] x = srcArray[(startPos + endPos) / 2].m_strMPLexSort;

            while (i <= j)
            {
                while (BomItemIsLower(srcArray[i].m_strMPLexSort, x, BomMainPart.MPSorting) == 1)
                {
                    i++;
                }

                while (BomItemIsLower(srcArray[j].m_strMPLexSort, x, BomMainPart.MPSorting) == -1)
                {
                    j--;
                }

                if (i <= j)
                {
                    // do the exchange 
                    swapItem = srcArray[i];
                    srcArray[i] = srcArray[j];
                    srcArray[j] = swapItem;

                    i++;
                    j--;
                }
            }

            if (startPos < j)
            {
                QSortMainParts(srcArray, startPos, j, ref swapItem);
            }

            if (i < endPos)
            {
                QSortMainParts(srcArray, i, endPos, ref swapItem);
            }
        }

        /// <summary>
        /// Builds a per-process file path in the temp folder from the XmlDataSource setting by
        /// dropping its last four characters and appending the process id plus ".xml", so a setting
        /// of "Data.xml" in process 1234 gives "Data1234.xml" under the temp path. Concurrent
        /// processes get separate files, while repeated calls in one process return the same path.
        /// </summary>
        public static String GetProcessXMLFullPath()
        {
            // Gets the temp directory.
            string sFullPath = Path.GetTempPath() + Properties.Settings.Default.XmlDataSource;
            sFullPath = sFullPath.Remove(sFullPath.Length - 4);
            sFullPath += System.Diagnostics.Process.GetCurrentProcess().Id + ".xml";

            return sFullPath;
        }

        /// <summary>
        /// Temp path unique per process and index: process 1234 with index 2 gives
        /// "grWmfTemp_1234_2.wmf" in the temp folder, and the same pair always yields the same
        /// path.
        /// </summary>
        public static String GetGrWmfTempFullPath(int nIndex)
        {
            String sGrWmfTempPath = Path.GetTempPath() + "grWmfTemp_" +
                System.Diagnostics.Process.GetCurrentProcess().Id + "_" + nIndex + ".wmf";
            return sGrWmfTempPath;
        }

        /// <summary>
        /// Returns at most the first length characters, and the whole text when it is shorter. A
        /// negative length throws, and a length of 0 returns "" without reading text, which is the
        /// only case where text may be null.
        /// </summary>
        public static String Left(string text, int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length", length, "length must be > 0");
            else if (length == 0 || text.Length == 0)
                return "";
            else if (text.Length <= length)
                return text;
            else
                return text.Substring(0, length);
        }

        /// <summary>
        /// method used to evaluate if a string numeric value follows the pattern from PC IT numeric fields
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static bool IsNumeric(string str)
        {
            Boolean bRet = true;

            // Accepts only digits, '.' and ',' and does not check their order or count, so
            // "1,234.5" and "1.2.3" pass while "-1" and " 1" fail; an empty string returns true
            // and a null one throws.
            const String regExpNfo = "0123456789.,";
            for (int i = 0; i < str.Length; i++)
            {
                if (!regExpNfo.Contains(str.Substring(i, 1)))
                {
                    bRet = false;
                    break;
                }
            }
            return bRet;
        }

        /// <summary>
        /// Tests bit nObj of the mask: with mask 10 (binary 1010), nObj 1 and 3 are present and 0
        /// is not. C# masks an int shift count to its low five bits, so nObj 32 tests bit 0 again.
        /// </summary>
        public static bool IsItemPresent(int nVisibleItemsMask, int nObj)
        {
            return ((nVisibleItemsMask & (1 << nObj)) != 0);
        }
    }

    /// <summary>
    /// Key names, key types and direction for the key-array comparisons; the field defaults survive
    /// only when the constructor finds no Sort elements to replace them.
    /// </summary>
    public class BomSorting
    {
        public string[] Sort = new string[] { "INum" };
        public eSortType[] SortType = new eSortType[] {eSortType.kLexicographic};        // 0 = btLexicographic, 1 = btAlphaNumeric, 2 =  btNumericOnly
        public eSortingDirection direction = eSortingDirection.kUp;                   	 // Sorting Direction

        /// <summary>
        /// Without an XML node the keys are IPNum then IName, ascending. Otherwise the Sort
        /// elements found by the XPath supply the keys in document order, all typed kLexicographic,
        /// with an empty name for any Sort lacking a key attribute. In every case "SortId" is
        /// appended as a final kAlphaNumeric key, so two Sort elements yield three keys.
        /// </summary>
        public BomSorting(System.Xml.XmlNode ReportTypeNode, bool bIsMPSorting)
        {
            if (ReportTypeNode == null)
            {
                direction = eSortingDirection.kUp;
                Sort = new string[] { "IPNum", "IName" };
                SortType = new eSortType[] { eSortType.kLexicographic, eSortType.kLexicographic};        // 0 = btLexicographic, 1 = btAlphaNumeric, 2 =  btNumericOnly
            }
            else
            {
                // The XPath starts with //, so it searches the whole document that owns
                // ReportTypeNode, not only the node's descendants.
                String sXPath = "//Sorting/Sort";
                if (bIsMPSorting)
                {
                    // For main-part sorting, when no MPSorting/Sort element exists, the fallback
                    // is a single empty key name, which ends up as { "", "SortId" }.
                    sXPath = "//MPSorting/Sort";
                    Sort = new string[] { "" };
                    SortType = new eSortType[] { eSortType.kLexicographic };
                }

                XmlNodeList SortAttList = ReportTypeNode.SelectNodes(sXPath);
                if (SortAttList.Count > 0)
                {
                    // Only the first Sort element sets the direction: "Up" in any letter case
                    // gives kUp, any other value gives kDown, and a missing dir attribute keeps
                    // kUp.
                    XmlAttribute att = BomUtils.FindAttributeByName(SortAttList[0].Attributes, "dir");
                    if (att != null)
                    {
                        if (string.Compare(att.Value, "Up", StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            direction = eSortingDirection.kUp;
                        }
                        else
                        {
                            direction = eSortingDirection.kDown;
                        }
                    }
                    Sort = new string[SortAttList.Count];
                    SortType = new eSortType[SortAttList.Count];
                    for (int i = 0; i < SortAttList.Count; i++)
                    {
                        att = BomUtils.FindAttributeByName(SortAttList[i].Attributes, "key");
                        string sSortName = "";
                        if (att != null)
                        {
                            sSortName = att.Value;
                        }

                        Sort[i] = sSortName;
                        SortType[i] = eSortType.kLexicographic;
                    }
                }
            }
            // Resizing keeps the existing keys and adds one slot to each array, so Sort and
            // SortType stay the same length.
            int n = Sort.Length;
            Array.Resize(ref Sort, n + 1);
            Array.Resize(ref SortType, n + 1);

            // adding a default last key 
            Sort[n] = "SortId";
            SortType[n] = eSortType.kAlphaNumeric;
        }
    }

    /// <summary>
    /// this class represents the information that is the order list at BOM reports
    /// </summary>
    public class BomLogicGroupDetailDrawingsForObject : BomLogicGroupDetailDrawing
    {
        /// <summary>
        /// Passes the logic group type to the base constructor unchanged.
        /// </summary>
        public BomLogicGroupDetailDrawingsForObject(LogicGroupType nType)
            : base(nType)
        {
        }

        /// <summary>
        /// This method override the original one to customize at a specific way the way this specific class
        /// shows itself at the xml file
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="bomUnits"></param>
        public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
        {
            // Writes a single MTOC element holding m_strClassName; the units and parent summary
            // arguments are not used.
            writer.WriteElementString("MTOC", m_strClassName);
        }
    }
}
