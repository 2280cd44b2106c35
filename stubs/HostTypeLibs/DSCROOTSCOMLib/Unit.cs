// Stand-in for the host's DSCROOTSCOMLib type library: Unit, one unit of measure with its display format.
// A unit is three keys: the unit key (which unit, table below), the representation key and the
// precision key (number of decimals = precision key modulo 10). Values are held in the host's base
// units: mm, kg, rad, mm2, mm3, kN, kN*m, N/mm2 (the design modules compute moments in kN*m, as
// 1000*M/h and Fy*Wpl/1000 with kN and mm, and hand stresses over in kN/mm2 times 1000);
// getDisplayString converts to the unit and formats.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace DSCROOTSCOMLib
{
    [Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00001")]
    public partial interface IUnit
    {
        int UseRegionalSettings { get; set; }
        void getKeys(out int unitKey, out int reprKey, out int precKey);
        void setKeys(int unitKey, int reprKey, int precKey);
        int getPrecision();
        string getDisplayString(double pValue, int pTrimRight);
        double getFactor();
        string getSymbol();
        void setUseCosmeticDefaults(int pValue);
    }

    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00002"), CoClass(typeof(UnitClass))]
    public partial interface Unit : IUnit
    {
    }

    public partial class UnitClass : Unit
    {
        /// <summary>The quantities the units manager keeps a unit for.</summary>
        internal enum Quantity { Distance, Weight, Angle, Area, WeightPerDistance, AreaPerDistance, Volume, Force, Moment, Stress, SectionModulus, MomentInertia }

        sealed class UnitInfo
        {
            public string Symbol;
            public double Factor; // base units per one of this unit
            public UnitInfo(string symbol, double factor) { Symbol = symbol; Factor = factor; }
        }

        // Unit keys. Distance 1-99 (metric 3-6, imperial 10-21), weight 1000s, angle 2000s, area 3000s,
        // weight and area per distance 4000s, volume 5000s, force 6000s, moment 7000s, stress 8000s,
        // section modulus 9000s, moment of inertia 9500s.
        static readonly Dictionary<int, UnitInfo> s_units = new Dictionary<int, UnitInfo>
        {
            { 3, new UnitInfo("mm", 1.0) },
            { 4, new UnitInfo("cm", 10.0) },
            { 5, new UnitInfo("m", 1000.0) },
            { 6, new UnitInfo("km", 1.0e6) },
            { 10, new UnitInfo("in", 25.4) },
            { 11, new UnitInfo("in", 25.4) },       // fractional inch
            { 12, new UnitInfo("ft", 304.8) },      // feet and inches
            { 13, new UnitInfo("ft", 304.8) },      // feet and fractional inches
            { 14, new UnitInfo("ft", 304.8) },
            { 15, new UnitInfo("yd", 914.4) },
            { 16, new UnitInfo("mi", 1609344.0) },
            { 17, new UnitInfo("mil", 0.0254) },
            { 18, new UnitInfo("nmi", 1852000.0) },
            { 19, new UnitInfo("ft", 1200000.0 / 3937.0) }, // US survey foot
            { 20, new UnitInfo("in", 25.4) },
            { 21, new UnitInfo("in", 25.4) },
            { 1001, new UnitInfo("g", 0.001) },
            { 1002, new UnitInfo("kg", 1.0) },
            { 1003, new UnitInfo("t", 1000.0) },
            { 1010, new UnitInfo("lb", 0.45359237) },
            { 1011, new UnitInfo("kip", 453.59237) },
            { 2001, new UnitInfo("rad", 1.0) },
            { 2006, new UnitInfo("°", Math.PI / 180.0) },
            { 3001, new UnitInfo("mm²", 1.0) },
            { 3002, new UnitInfo("cm²", 100.0) },
            { 3005, new UnitInfo("m²", 1.0e6) },
            { 3010, new UnitInfo("in²", 645.16) },
            { 3014, new UnitInfo("ft²", 92903.04) },
            { 4001, new UnitInfo("kg/m", 0.001) },
            { 4010, new UnitInfo("lb/ft", 0.45359237 / 304.8) },
            { 4100, new UnitInfo("m²/m", 1000.0) },
            { 4110, new UnitInfo("ft²/ft", 304.8) },
            { 5001, new UnitInfo("mm³", 1.0) },
            { 5002, new UnitInfo("cm³", 1000.0) },
            { 5005, new UnitInfo("m³", 1.0e9) },
            { 5010, new UnitInfo("in³", 16387.064) },
            { 5014, new UnitInfo("ft³", 28316846.592) },
            { 6001, new UnitInfo("N", 0.001) },
            { 6002, new UnitInfo("kN", 1.0) },
            { 6010, new UnitInfo("lbf", 0.0044482216152605) },
            { 6011, new UnitInfo("kip", 4.4482216152605) },
            { 7001, new UnitInfo("Nmm", 1.0e-6) },
            { 7002, new UnitInfo("kNm", 1.0) },
            { 7010, new UnitInfo("kip-in", 4.4482216152605 * 0.0254) },
            { 7011, new UnitInfo("kip-ft", 4.4482216152605 * 0.3048) },
            { 8001, new UnitInfo("N/mm²", 1.0) },
            { 8002, new UnitInfo("MPa", 1.0) },
            { 8010, new UnitInfo("psi", 0.0068947572931684) },
            { 8011, new UnitInfo("ksi", 6.8947572931684) },
            { 9001, new UnitInfo("cm³", 1000.0) },
            { 9002, new UnitInfo("mm³", 1.0) },
            { 9010, new UnitInfo("in³", 16387.064) },
            { 9501, new UnitInfo("cm⁴", 1.0e4) },
            { 9502, new UnitInfo("mm⁴", 1.0) },
            { 9510, new UnitInfo("in⁴", 416231.4256) },
        };

        int m_unitKey = 3, m_reprKey = 3, m_precKey = 1;
        int m_useRegionalSettings;

        public virtual int UseRegionalSettings
        {
            get { return m_useRegionalSettings; }
            set { m_useRegionalSettings = value; }
        }

        public virtual void getKeys(out int unitKey, out int reprKey, out int precKey)
        {
            unitKey = m_unitKey;
            reprKey = m_reprKey;
            precKey = m_precKey;
        }

        public virtual void setKeys(int unitKey, int reprKey, int precKey)
        {
            if (!s_units.ContainsKey(unitKey))
                throw new ArgumentException("unknown unit key " + unitKey, "unitKey");
            m_unitKey = unitKey;
            m_reprKey = reprKey;
            m_precKey = precKey;
        }

        public virtual int getPrecision()
        {
            return m_precKey;
        }

        /// <summary>Formats a value given in base units: converted, rounded to the precision, trailing
        /// zeros cut when pTrimRight is nonzero. No symbol is appended.</summary>
        public virtual string getDisplayString(double pValue, int pTrimRight)
        {
            int decimals = Math.Abs(m_precKey) % 10;
            double value = Math.Round(pValue / getFactor(), decimals, MidpointRounding.AwayFromZero);
            NumberFormatInfo format = m_useRegionalSettings != 0 ? CultureInfo.CurrentCulture.NumberFormat : CultureInfo.InvariantCulture.NumberFormat;
            string text = value.ToString("F" + decimals, format);
            if (pTrimRight != 0 && decimals > 0)
                text = text.TrimEnd('0').TrimEnd(format.NumberDecimalSeparator.ToCharArray());
            if (text == "-0")
                text = "0";
            return text;
        }

        /// <summary>Base units per one of this unit.</summary>
        public virtual double getFactor()
        {
            return s_units[m_unitKey].Factor;
        }

        public virtual string getSymbol()
        {
            return s_units[m_unitKey].Symbol;
        }

        public virtual void setUseCosmeticDefaults(int pValue)
        {
            // This stand-in formats the same way with or without the cosmetic defaults.
        }
    }
}
