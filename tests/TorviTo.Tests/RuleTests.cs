/*
 * Runs the database templates 1 to 4 through Model.Run on the example extract. It then reads what
 * each run produces: the process XML written to the temp folder, the DSTV text the template keeps
 * in m_strDstvResult, and the update object that lists the used objects with their tokens. The
 * process XML file is named only after the process id, so every run overwrites it. For that reason
 * each test runs its template right before reading.
 */
using System.Collections.Generic;
using System.Xml;
using Xunit;

namespace TorviTo.Tests
{
    /// <summary>The logic the reports rest on: grouping per template type, sums, sorting, DSTV output, used tokens.</summary>
    public class RuleTests
    {
        /// <summary>
        /// Inner texts are collected in document order, so the list asserts check the order as well
        /// as the content.
        /// </summary>
        static List<string> Texts(XmlDocument doc, string xpath)
        {
            List<string> texts = new List<string>();
            foreach (XmlNode node in doc.SelectNodes(xpath))
                texts.Add(node.InnerText);
            return texts;
        }

        [Fact]
        public void PartsListGroupsByObjectKindAndSortsByName()
        {
            Model.Run(1);
            XmlDocument xml = Model.ProcessXml();
            // Items are split into Beams and Plates by kind, and each list is sorted by name
            // within its kind.
            Assert.Equal(new[] { "HEA200", "IPE300" }, Texts(xml, "/report/Beams/item/IName"));
            Assert.Equal(new[] { "PL 10x150", "PL 15x160", "PL 20x300" }, Texts(xml, "/report/Plates/item/IName"));
        }

        [Fact]
        public void StructuredListGroupsPartsUnderTheirMainPart()
        {
            Model.Run(2);
            XmlDocument xml = Model.ProcessXml();
            Assert.Equal(new[] { "HEA200", "PL 20x300", "M20" }, Texts(xml, "//MainPart[MNum='C1']/SItem/IName"));
        }

        [Fact]
        public void SummaryListGroupsPlatesByThickness()
        {
            Model.Run(3);
            // The expected order is 10, 20, 15, so the summary is not sorted by number.
            Assert.Equal(new[] { "10", "20", "15" }, Texts(Model.ProcessXml(), "/report/Plates/Summary/MName"));
        }

        [Fact]
        public void QuantitiesAndWeightsAreMultipliedAndSummed()
        {
            Model.Run(1);
            XmlDocument xml = Model.ProcessXml();
            Assert.Equal("2", xml.SelectSingleNode("//item[INum='C1']/IQuantity").InnerText);
            // 338.4 is 2 × 169.2, which is the weight on C1's DSTV line in template 4.
            Assert.Equal("338.4", xml.SelectSingleNode("//item[INum='C1']/IGlobalWeight").InnerText);
            Assert.Equal("16", xml.SelectSingleNode("/report/Bolts/item/IQuantity").InnerText);
            Assert.Equal("646.5", xml.SelectSingleNode("/report/header/Weight").InnerText);
        }

        [Fact]
        public void DstvListWritesHeaderAssemblyAndPartLines()
        {
            string[] lines = Model.Run(4).m_strDstvResult.Split('\n');
            Assert.Equal("0;P-2031", lines[0]);
            Assert.Contains("Z;HEA200", lines);
            // The fields, in order: tag H, part number, profile, 1, length 4000, grade and weight
            // 169.2.
            Assert.Contains("H;C1;HEA200;1;4000;S355JR;169.2", lines);
            Assert.Contains("Z;Unconnected parts", lines);
        }

        [Fact]
        public void DstvListExplodesBoltSetsIntoTheirItems()
        {
            string[] lines = Model.Run(4).m_strDstvResult.Split('\n');
            // A bolt set is written as one A line per item (nut, washer), each with its own count.
            Assert.Contains("A;M20 nut;4;;4", lines);
            Assert.Contains("A;M20 washer;8;;3", lines);
        }

        [Fact]
        public void UsedObjectsCarryTheTokensTheTemplateShows()
        {
            DSCROOTSCOMLib.UpdReqDerivedObject update = Model.Run(1).UpdDerivedObject();
            Assert.Equal(1, update.TemplateKey);
            List<string> tokens = new List<string>();
            // Only the tokens of the used object 1A01 are collected. Other objects may list other
            // tokens.
            for (int i = 0; i < update.UsedObjLength; i++)
                if (update.get_UsedObj(i).ObjectId == "1A01")
                    for (int j = 0; j < update.get_UsedObj(i).TokensLength; j++)
                        tokens.Add(update.get_UsedObj(i).get_token(j));
            Assert.Contains("kName", tokens);
            Assert.Contains("kSPNum", tokens);
            Assert.Contains("kMaterial", tokens);
            Assert.Equal(2, update.SelectionLength);
        }

        [Fact]
        public void MainPartWeightTagFlagsTheMainPartOnly()
        {
            // A DSTV tag "%MUnitWeight" evaluated for main part M1 and its attached part S1.
            BomTemplate template = Model.Run(4);
            // The tracker is cleared first, so findAllDstvUsedTokens sees only the two entries
            // added next.
            BomUpdReqUsedObjDataTracker.resetAll();
            foreach (string id in new[] { "M1", "S1" })
                BomUpdReqUsedObjDataTracker.m_ObjsInfo.Add(id, new UpdReqUsedObjData { id = id, MainPartId = "M1", tokens = new System.Collections.ArrayList { "%MUnitWeight" } });
            template.findAllDstvUsedTokens();
            Dictionary<string, int> flags = new Dictionary<string, int>();
            for (int i = 0; i < template.UpdDerivedObject().UsedObjLength; i++)
                flags[template.UpdDerivedObject().get_UsedObj(i).ObjectId] = template.UpdDerivedObject().get_UsedObj(i).HasGeometryTokens;
            // M1 is flagged with HasGeometryTokens = 1. S1 is left out of the used objects
            // entirely, not listed with a 0 flag.
            Assert.True(flags.ContainsKey("M1") && flags["M1"] == 1);
            Assert.False(flags.ContainsKey("S1"));
        }
    }
}
