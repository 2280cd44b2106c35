/*
 * Represents a straight steel beam line in a bill of materials. It can be created empty, built
 * from a part XML node, or copied from another beam, and it is written back out as XML in display
 * units. The XML constructor reads the section, lengths, end angles, weight and flags. Only when
 * the saw-cut flag equals kValid does it also read four saw lengths and derive Bf, Bw, Cf and Cw
 * through CalculateSawCutDimensions. WriteXml lets the base class write its elements first, then
 * appends the beam elements, including the bevel text from BevelledNote.
 */
using System.Xml;

using DSCROOTSCOMLib;

namespace TorviTo
{
    public class BomBeamItem : BomItem
    {
        public BomBeamItem()
        {
            // Within this class, only this constructor allocates External, with four slots.
            External = new string[4];

            m_nType = eSteelObjects.kBeam;
            SawCutInfo = eBeamSawCut.kInvalid;
            Unwindable = false;

            Df = 0.0; Dw = 0.0; Ef = 0.0; Ew = 0.0; Bf = 0.0; Bw = 0.0; Cf = 0.0; Cw = 0.0;
        }

        /// <summary>
        /// Each optional child under part/ is read only when present, so a missing element keeps
        /// the default set just below. double.Parse throws on text it cannot read, while the
        /// saw-length reads further down use TryParse.
        /// </summary>
        public BomBeamItem(XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart)
            : base(XmlSrc, mainPartQuantity, _MainPart)
        {
            m_nType = eSteelObjects.kBeam;
            SawCutInfo = eBeamSawCut.kInvalid;
            Unwindable = false;
           
            Radius = 0.0;
            MetreWeight = 0.0;
            MetrePaint = 0.0;

            SectionKey = "";
            SectionName = "";

            Df = 0.0; Dw = 0.0; Ef = 0.0; Ew = 0.0; Bf = 0.0; Bw = 0.0; Cf = 0.0; Cw = 0.0;

            XmlAttribute attrs;

            // The first section node supplies the key and name attributes; a missing attribute
            // leaves that value as set above.
            if (XmlSrc.SelectNodes("part/section").Count > 0)
            {
                 attrs = BomUtils.FindAttributeByName(XmlSrc.SelectNodes("part/section").Item(0).Attributes, "key");
                 if (attrs != null)
                {
                    SectionKey = attrs.Value;
                }

                XmlAttribute attrs2 = BomUtils.FindAttributeByName(XmlSrc.SelectNodes("part/section").Item(0).Attributes, "name");
                if (attrs2 != null)
                {
                    SectionName = attrs2.Value;
                }
            }

            if (XmlSrc.SelectNodes("part/sysLength").Count > 0)
            {
                // SawLength and the four angles must be read before CalculateSawCutDimensions runs
                // further down, because it derives its results from them.
                SysLength = double.Parse(XmlSrc.SelectNodes("part/sysLength").Item(0).InnerText);
            }

            if (XmlSrc.SelectNodes("part/sawLength").Count > 0)
            {
                SawLength = double.Parse(XmlSrc.SelectNodes("part/sawLength").Item(0).InnerText);
            }

            if (XmlSrc.SelectNodes("part/angleX1").Count > 0)
            {
                AngleX1 = double.Parse(XmlSrc.SelectNodes("part/angleX1").Item(0).InnerText);
            }

            if (XmlSrc.SelectNodes("part/angleY1").Count > 0)
            {
                AngleY1 = double.Parse(XmlSrc.SelectNodes("part/angleY1").Item(0).InnerText);
            }

            if (XmlSrc.SelectNodes("part/angleX2").Count > 0)
            {
                AngleX2 = double.Parse(XmlSrc.SelectNodes("part/angleX2").Item(0).InnerText);
            }
            if (XmlSrc.SelectNodes("part/angleY2").Count > 0)
            {
                AngleY2 = double.Parse(XmlSrc.SelectNodes("part/angleY2").Item(0).InnerText);
            }

            int TmpInt;
            // A failed int parse leaves SawCutInfo at kInvalid. Any integer that parses is cast
            // with no range check, so only the exact kValid value enables the saw-cut block below.
            if (XmlSrc.SelectNodes("part/SawCutInfo").Count > 0)
            {
                if (int.TryParse(XmlSrc.SelectNodes("part/SawCutInfo").Item(0).InnerText, out TmpInt))
                {
                    SawCutInfo = (eBeamSawCut)TmpInt;
                }
            }

            // TryParse writes 0.0 into its out field on failure, so a malformed saw length becomes
            // 0.0 rather than throwing. Without kValid, all eight saw-cut values stay 0.0.
            if (SawCutInfo == eBeamSawCut.kValid) 
            {
                if (XmlSrc.SelectNodes("part/SawLengthFlangeAtStart").Count > 0)
                {
                    double.TryParse(XmlSrc.SelectNodes("part/SawLengthFlangeAtStart").Item(0).InnerText, out Ef);
                }

                if (XmlSrc.SelectNodes("part/SawLengthWebAtStart").Count > 0)
                {
                    double.TryParse(XmlSrc.SelectNodes("part/SawLengthWebAtStart").Item(0).InnerText, out  Ew);
                }

                if (XmlSrc.SelectNodes("part/SawLengthFlangeAtEnd").Count > 0)
                {
                    double.TryParse(XmlSrc.SelectNodes("part/SawLengthFlangeAtEnd").Item(0).InnerText, out  Df);
                }

                if (XmlSrc.SelectNodes("part/SawLengthWebAtEnd").Count > 0)
                {
                    double.TryParse(XmlSrc.SelectNodes("part/SawLengthWebAtEnd").Item(0).InnerText, out  Dw);
                }

                CalculateSawCutDimensions();
            }

            if (XmlSrc.SelectNodes("part/weightPerMeter").Count > 0)
            {
                MetreWeight = double.Parse(XmlSrc.SelectNodes("part/weightPerMeter").Item(0).InnerText);
            }

            if (XmlSrc.SelectNodes("part/isUnwidable").Count > 0)
            {
                // Only the exact text "0" clears the flag; any other content, including empty
                // text, sets Unwindable to true.
                if (XmlSrc.SelectNodes("part/isUnwidable").Item(0).InnerText == "0")
                {
                    Unwindable = false;
                }
                else
                {
                    Unwindable = true;
                }
            }


            // This runs even when no section node was found, and then registers the values set at
            // the top of the constructor.
            ProfileTypeClass.add(SectionName, SectionKey);
        }
        public BomBeamItem(BomBeamItem src) : base(src)
        {
            SectionKey = src.SectionKey;
            SectionName = src.SectionName;
            SysLength = src.SysLength;
            SawLength = src.SawLength;
            AngleX1 = src.AngleX1;
            AngleY1 = src.AngleY1;
            AngleX2 = src.AngleX2;
            AngleY2 = src.AngleY2;
            Radius = src.Radius;
            MetreWeight = src.MetreWeight;
            MetrePaint = src.MetrePaint;
            SawCutInfo = src.SawCutInfo;
            Unwindable = src.Unwindable;

            Df = src.Df; Ef = src.Ef; Dw = src.Dw; Ew = src.Ew; Bf = src.Bf; Bw = src.Bw; Cf = src.Cf; Cw = src.Cw;
        }

        /// <summary>
        /// A non-empty CompoundId makes the item listed even when bHideFromOutput is set; otherwise
        /// the result is just the negation of that flag.
        /// </summary>
        public override bool usedForList()
        {
            bool isNonZeroIAQ = !bHideFromOutput;
            if (!string.IsNullOrEmpty(CompoundId))
            {
                // compound parts are always used for list
                isNonZeroIAQ = true;
            }
            return isNonZeroIAQ;
        }

        public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured,
            ref LogicSummaryInfo ParentInfo)
        {
            // The base writes into a fresh summary, which is merged into ParentInfo only after
            // every beam element has been written, so the base elements come first in the output.
            LogicSummaryInfo DummyInfo = new LogicSummaryInfo();
            
            base.WriteXml(ref writer, ref bomUnits, isStructured, ref DummyInfo);

            writer.WriteElementString("ISysLength", bomUnits.astUnitOfDistance.getDisplayString(SysLength, bomUnits.TrimLastZeros));
            writer.WriteElementString("ISawLength", bomUnits.astUnitOfDistance.getDisplayString(SawLength, bomUnits.TrimLastZeros));
            // Angles are written with plain ToString, so they get no unit conversion and use the
            // current culture's number format, unlike the distances that go through
            // astUnitOfDistance.
            writer.WriteElementString("IAngleX1", AngleX1.ToString());
            writer.WriteElementString("IAngleY1", AngleY1.ToString());
            writer.WriteElementString("IAngleX2", AngleX2.ToString());
            writer.WriteElementString("IAngleY2", AngleY2.ToString());
            writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(Radius, bomUnits.TrimLastZeros));
            writer.WriteElementString("IWeightMetre", bomUnits.astUnitOfWeight.getDisplayString(MetreWeight, bomUnits.TrimLastZeros));
            writer.WriteElementString("IMetrePaint", bomUnits.astUnitOfArea.getDisplayString(MetrePaint, bomUnits.TrimLastZeros));
            writer.WriteElementString("IBevelledNote", BevelledNote);

            // All eight saw-cut dimensions are written every time and are 0.0 on items without a
            // valid saw cut.
            writer.WriteElementString("IEf", bomUnits.astUnitOfDistance.getDisplayString(Ef, bomUnits.TrimLastZeros));
            writer.WriteElementString("IDf", bomUnits.astUnitOfDistance.getDisplayString(Df, bomUnits.TrimLastZeros));
            writer.WriteElementString("IEw", bomUnits.astUnitOfDistance.getDisplayString(Ew, bomUnits.TrimLastZeros));
            writer.WriteElementString("IDw", bomUnits.astUnitOfDistance.getDisplayString(Dw, bomUnits.TrimLastZeros));
            writer.WriteElementString("IBf", bomUnits.astUnitOfDistance.getDisplayString(Bf, bomUnits.TrimLastZeros));
            writer.WriteElementString("ICf", bomUnits.astUnitOfDistance.getDisplayString(Cf, bomUnits.TrimLastZeros));
            writer.WriteElementString("IBw", bomUnits.astUnitOfDistance.getDisplayString(Bw, bomUnits.TrimLastZeros));
            writer.WriteElementString("ICw", bomUnits.astUnitOfDistance.getDisplayString(Cw, bomUnits.TrimLastZeros));

            ParentInfo.AddValuesFrom(DummyInfo);
        }

        public bool hasHoles()
        {
            return NumHoles > 0;
        }

        public bool HasValidSawCut
        {
            get
            {
                return SawCutInfo == eBeamSawCut.kValid;
            }
        }

        public string BevelledNote
        {
            get
            {
                // The prompt lookup receives an id and a literal text; when HasValidSawCut is
                // false the note is empty, so IBevelledNote is written empty.
                if (HasValidSawCut)
                    return BomDbAccess.getPrompt(27187, "Bev'd");

                return "";
            }
        }
        public bool isUnwindable
        {
            get
            {
                return Unwindable;
            }
        }

        /// <summary>
        /// Derives Bw and Cw from the web saw lengths and the Y angles, and Bf and Cf from the
        /// flange saw lengths and the X angles, each against SawLength. Angles within ±0.0001 count
        /// as zero. A negative AngleY1 falls through to the AngleY2 test. Example: SawLength 1000,
        /// AngleY1 5, AngleY2 0, Dw 20, Ew 30 gives Bw = 1000 − 50 = 950 and Cw = 1000.
        /// </summary>
        private void CalculateSawCutDimensions()
        {
            if (AngleY1 > 0.0001)
            {
                if (AngleY2 > 0.0001)
                {
                    Bw = SawLength - Dw;
                    Cw = SawLength - Ew;
                }
                else
                {
                    Bw = SawLength - (Dw + Ew);
                    Cw = SawLength;
                }
            }
            else if (AngleY2 < -0.0001)
            {
                Bw = SawLength - Ew;
                Cw = SawLength - Dw;
            }
            else
            {
                Bw = SawLength;
                Cw = SawLength - (Dw + Ew);
            }
            // The flange branches mirror the web branches, but B and C are swapped in the
            // one-sided and level cases. Example: SawLength 1000, AngleX1 5, AngleX2 0, Df 20, Ef
            // 30 gives Bf = 1000 and Cf = 950.
            if (AngleX1 > 0.0001)
            {
                if (AngleX2 > 0.0001)
                {
                    Bf = SawLength - Df;
                    Cf = SawLength - Ef;
                }
                else
                {
                    Bf = SawLength;
                    Cf = SawLength - (Df + Ef);
                }
            }
            else if (AngleX2 < -0.0001)
            {
                Bf = SawLength - Ef;
                Cf = SawLength - Df;
            }
            else
            {
                Bf = SawLength - (Df + Ef);
                Cf = SawLength;
            }
        }
    


        /// <summary>
        /// Private; within this class they are used only for the ProfileTypeClass registration and
        /// for copying.
        /// </summary>
        private string SectionKey;
        private string SectionName;

        public eBeamSawCut SawCutInfo;

        public double SysLength;
        public double SawLength;
        public double AngleX1;
        public double AngleY1;
        public double AngleX2;
        public double AngleY2;
        public double Radius;
        public double MetreWeight;
        public double MetrePaint;
        public bool Unwindable;
        /// <summary>
        /// Ef, Ew, Df and Dw come from the XML saw lengths at start and end; Bf, Bw, Cf and Cw are
        /// derived from them by CalculateSawCutDimensions.
        /// </summary>
        public double Df, Dw, Ef, Ew, Bf, Bw, Cf, Cw;
    }
}
