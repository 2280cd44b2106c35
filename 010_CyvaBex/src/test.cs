/*
 * Renders numbers as text in the units set in an AstSTEELAUTOMATIONLib units manager, and declares
 * the entry points of a native joint-utilities DLL. UnitFormattableString.Format wraps its
 * UnitsManager in a UnitFormatProvider and hands it to string.Format, which asks GetFormat for an
 * ICustomFormatter and then calls Format once per placeholder. A placeholder whose format starts
 * with a quantity name, such as "{0:Distance}", goes to UnitsManager.GetDisplayString. That method
 * fills a new COM unit object from the wrapped manager and returns the value with the unit symbol
 * appended. Other formattable values get ordinary formatting, and "N" formats are cleaned up
 * afterwards; Utilsx64 and Utilsx86 bind the same four functions to 64-bit and 32-bit DLL builds.
 */
using System;


using System.Globalization;

using System.Linq;

using System.Runtime.InteropServices;



namespace CyvaBex
{
    /// <summary>
    /// Custom formatter that maps a placeholder's format string to a unit quantity; it keeps no
    /// state but the UnitsManager used for each conversion.
    /// </summary>
    class UnitFormatProvider : System.IFormatProvider, ICustomFormatter
    {
        #region variable
        UnitsManager m_UM;
        #endregion
        #region constructor
        public UnitFormatProvider(UnitsManager UM)
        {
            m_UM = UM;
        }
        #endregion
        #region properties
        public UnitsManager UnitsManager
        {
            get { return m_UM; }
            set { m_UM = value; }
        }
        #endregion
        #region methods
        /// <summary>
        /// string.Format calls this first: returning itself for ICustomFormatter routes every
        /// placeholder through Format below. Any other request, including NumberFormatInfo, gets
        /// null, so number formatting falls back to the current culture.
        /// </summary>
        public object GetFormat(System.Type service)
        {
            if (service == typeof(ICustomFormatter))
            {
                return this;
            }
            else
            {
                return null;
            }
        }
        /// <summary>
        /// A null format, as in "{0}", skips all unit handling. For a unit format, arg must be a
        /// boxed double: the (double) casts are unboxing casts, so a boxed int or float throws
        /// InvalidCastException.
        /// </summary>
        public string Format(string format, object arg, IFormatProvider provider)
        {
            string strArg = null;

            // Tests use StartsWith, so text after the quantity name (e.g. "Distance2") still
            // selects that quantity.
            if (format != null)
            {
                if (format.StartsWith("Distance"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kDistance, (double)arg);
                }
                else if (format.StartsWith("Angle"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kAngle, (double)arg);
                }
                else if (format.StartsWith("Weight") && !format.StartsWith("WeightPerDistance"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kWeight, (double)arg);
                }
                else if (format.StartsWith("Area") && !format.StartsWith("AreaPerDistance"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kArea, (double)arg);
                }
                else if (format.StartsWith("Volume"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kVolume, (double)arg);
                }
                else if (format.StartsWith("Force"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kForce, (double)arg);
                }
                else if (format.StartsWith("Moment"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kMoment, (double)arg);
                }
                else if (format.StartsWith("WeightPerDistance"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kWeightPerDistance, (double)arg);
                }
                else if (format.StartsWith("AreaPerDistance"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kAreaPerDistance, (double)arg);
                }
                else if (format.StartsWith("Stress"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kStress, (double)arg);
                }
                else if (format.StartsWith("SectionModulus"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kSectionModulus, (double)arg);
                }
                else if (format.StartsWith("kMomentInertia"))
                {
                    strArg = UnitsManager.GetDisplayString(UnitType.kMomentInertia, (double)arg);
                }
                else if (arg is IFormattable)
                {
                    strArg = ((IFormattable)arg).ToString(format, provider);
                    // Removes trailing fractional zeros and group separators and forces a dot as
                    // the decimal mark. For 1234.5 with "N2" in en-US, "1,234.50" becomes
                    // "1,234.5", then "1234.5". In de-DE, "1.234,50" becomes "1.234,5", then
                    // "1234,5", then "1234.5".
                    if (format.StartsWith("N"))
                    {
                        // Trimming runs only when a decimal separator is present, so zeros in a
                        // whole number such as "1,200" (format "N0") are never trimmed.
                        if (strArg.Contains(NumberFormatInfo.GetInstance(provider).NumberDecimalSeparator))
                        {
                            // If every decimal is zero, the separator is left dangling and the
                            // next two trims remove it. For example, "1,234.00" becomes "1,234."
                            // and then "1,234", and "1.234,00" becomes "1.234," and then "1.234".
                            strArg = strArg.TrimEnd('0');
                            strArg = strArg.TrimEnd(',');
                            strArg = strArg.TrimEnd('.');
                        }
                        string groupSeparator = NumberFormatInfo.GetInstance(provider).NumberGroupSeparator;
                        if (!string.IsNullOrEmpty(groupSeparator))
                        {
                            // Group separators must go before the comma-to-dot swap below, or an
                            // en-US "1,234" would turn into "1.234".
                            strArg = strArg.Replace(groupSeparator, "");
                        }
                        strArg = strArg.Replace(",", ".");
                    }
                }
                else if (arg != null)
                {
                    // A value that is not IFormattable ignores the format and uses its own
                    // ToString.
                    strArg = arg.ToString();
                }
            }
            else
            {
                strArg = string.Format("{0}", arg);
            }
            return strArg;
        }
        #endregion
    }
    /// <summary>
    /// Front end for callers: holds the UnitsManager that each Format call passes into a fresh
    /// UnitFormatProvider.
    /// </summary>
    public class UnitFormattableString
    {
        UnitsManager m_UnitsManager;
        string m_Str;
        public UnitFormattableString(UnitsManager UM, String Str)
        {
            m_Str = Str;
            UnitsManager = UM;
        }
        public UnitFormattableString(UnitsManager UM)
        {
            UnitsManager = UM;
        }
        public UnitsManager UnitsManager
        {
            get { return m_UnitsManager; }
            set { m_UnitsManager = value; }
        }
        /// <summary>
        /// Placeholders take a quantity name as their format, e.g. "{0:Stress}", and the matching
        /// argument must be a double.
        /// </summary>
        public string Format(String format, params object[] args)
        {
            UnitFormatProvider provider = new UnitFormatProvider(UnitsManager);
            string result = string.Format(provider, format, args);
            return result;
        }
    }
    /// <summary>
    /// Wraps the automation library's units manager. Each method reads the ASUnitsManager property
    /// on every call, so assigning a new manager takes effect on the next call.
    /// </summary>
    public class UnitsManager
    {
        #region variable
        AstSTEELAUTOMATIONLib.IUnitsManager m_ASUnitsManager;
        #endregion
        #region properties
        public AstSTEELAUTOMATIONLib.IUnitsManager ASUnitsManager
        {
            get { return m_ASUnitsManager; }
            set { m_ASUnitsManager = value; }
        }
        #endregion
        #region methods
        /// <summary>
        /// A new COM unit object is created on every call and filled by the getUnitOf* method that
        /// matches the quantity. For a UnitType that no case lists, the object is left as created.
        /// </summary>
        public string GetDisplayString(UnitType type, double value)
        {
            AstSTEELAUTOMATIONLib.IUnit unit = (AstSTEELAUTOMATIONLib.IUnit)new DSCROOTSCOMLib.Unit();
            double dvalue = value;
            switch (type)
            {
                case UnitType.kDistance:
                    ASUnitsManager.getUnitOfDistance(unit);
                    break;
                case UnitType.kAngle:
                    ASUnitsManager.getUnitOfAngle(unit);
                    break;
                case UnitType.kWeight:
                    ASUnitsManager.getUnitOfWeight(unit);
                    break;
                case UnitType.kArea:
                    ASUnitsManager.getUnitOfArea(unit);
                    break;
                case UnitType.kVolume:
                    ASUnitsManager.getUnitOfVolume(unit);
                    break;
                case UnitType.kForce:
                    ASUnitsManager.getUnitOfForce(unit);
                    break;
                case UnitType.kMoment:
                    ASUnitsManager.getUnitOfMoment(unit);
                    break;
                case UnitType.kWeightPerDistance:
                    ASUnitsManager.getUnitOfWeightPerDistance(unit);
                    break;
                case UnitType.kAreaPerDistance:
                    ASUnitsManager.getUnitOfAreaPerDistance(unit);
                    break;
                case UnitType.kStress:
                    ASUnitsManager.getUnitOfStress(unit);
                    // Only the display path scales stress: 0.25 is passed on as 250. GetFactor and
                    // GetSymbol do not apply this factor.
                    dvalue *= 1000;
                    break;
                case UnitType.kSectionModulus:
                    ASUnitsManager.getUnitOfSectionModulus(unit);
                    break;
                case UnitType.kMomentInertia:
                    ASUnitsManager.getUnitOfMomentInertia(unit);
                    break;
            }
            // The symbol is appended with no space between it and the number.
            return unit.getDisplayString(dvalue, 1) + unit.getSymbol();
        }

        /// <summary>
        /// Uses the same switch as GetDisplayString to select the unit, then returns the factor
        /// that the unit object reports for the current setting.
        /// </summary>
        public double GetFactor(UnitType type)
        {
            AstSTEELAUTOMATIONLib.IUnit unit = (AstSTEELAUTOMATIONLib.IUnit)new DSCROOTSCOMLib.Unit();
            switch (type)
            {
                case UnitType.kDistance:
                    ASUnitsManager.getUnitOfDistance(unit);
                    break;
                case UnitType.kAngle:
                    ASUnitsManager.getUnitOfAngle(unit);
                    break;
                case UnitType.kWeight:
                    ASUnitsManager.getUnitOfWeight(unit);
                    break;
                case UnitType.kArea:
                    ASUnitsManager.getUnitOfArea(unit);
                    break;
                case UnitType.kVolume:
                    ASUnitsManager.getUnitOfVolume(unit);
                    break;
                case UnitType.kForce:
                    ASUnitsManager.getUnitOfForce(unit);
                    break;
                case UnitType.kMoment:
                    ASUnitsManager.getUnitOfMoment(unit);
                    break;
                case UnitType.kWeightPerDistance:
                    ASUnitsManager.getUnitOfWeightPerDistance(unit);
                    break;
                case UnitType.kAreaPerDistance:
                    ASUnitsManager.getUnitOfAreaPerDistance(unit);
                    break;
                case UnitType.kStress:
                    ASUnitsManager.getUnitOfStress(unit);
                    break;
                case UnitType.kSectionModulus:
                    ASUnitsManager.getUnitOfSectionModulus(unit);
                    break;
                case UnitType.kMomentInertia:
                    ASUnitsManager.getUnitOfMomentInertia(unit);
                    break;
            }
            return unit.getFactor();
        }

        /// <summary>
        /// Returns only the unit symbol for the quantity, with no number and no stress scaling.
        /// </summary>
        public string GetSymbol(UnitType type)
        {
            AstSTEELAUTOMATIONLib.IUnit unit = (AstSTEELAUTOMATIONLib.IUnit)new DSCROOTSCOMLib.Unit();
            switch (type)
            {
                case UnitType.kDistance:
                    ASUnitsManager.getUnitOfDistance(unit);
                    break;
                case UnitType.kAngle:
                    ASUnitsManager.getUnitOfAngle(unit);
                    break;
                case UnitType.kWeight:
                    ASUnitsManager.getUnitOfWeight(unit);
                    break;
                case UnitType.kArea:
                    ASUnitsManager.getUnitOfArea(unit);
                    break;
                case UnitType.kVolume:
                    ASUnitsManager.getUnitOfVolume(unit);
                    break;
                case UnitType.kForce:
                    ASUnitsManager.getUnitOfForce(unit);
                    break;
                case UnitType.kMoment:
                    ASUnitsManager.getUnitOfMoment(unit);
                    break;
                case UnitType.kWeightPerDistance:
                    ASUnitsManager.getUnitOfWeightPerDistance(unit);
                    break;
                case UnitType.kAreaPerDistance:
                    ASUnitsManager.getUnitOfAreaPerDistance(unit);
                    break;
                case UnitType.kStress:
                    ASUnitsManager.getUnitOfStress(unit);
                    break;
                case UnitType.kSectionModulus:
                    ASUnitsManager.getUnitOfSectionModulus(unit);
                    break;
                case UnitType.kMomentInertia:
                    ASUnitsManager.getUnitOfMomentInertia(unit);
                    break;
            }
            return unit.getSymbol();
        }
        #endregion
        #region constructors
        /// <summary>
        /// Stores the manager as given; every method calls through it, so it must be set before any
        /// of them is used.
        /// </summary>
        public UnitsManager(AstSTEELAUTOMATIONLib.IUnitsManager ASUnitsManager)
        {
            m_ASUnitsManager = ASUnitsManager;
        }
        #endregion
    }

    /// <summary>
    /// P/Invoke bindings to the 64-bit DLL; the DLL is resolved on the first call, and loading a
    /// build of the wrong bitness fails with BadImageFormatException.
    /// </summary>
    class Utilsx64
    {
        /// <summary>
        /// Each class binds the same entry points by name, so it differs from the other only in the
        /// DLL file it names.
        /// </summary>
        const string strJointUtilitiesDLL = "JointsUtilities9x64.dll";
        /// <summary>
        /// Interface parameters are marshalled as COM interface pointers by default; points is
        /// passed by ref, so the native side may replace the array reference it receives.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "SortPoints")]

        public static extern void SortPoints(ref AstSTEELAUTOMATIONLib.IPoint3dArray points, AstSTEELAUTOMATIONLib.IVector3d vector);

        /// <summary>
        /// The distance comes back through out; the bool is marshalled by default as a 4-byte Win32
        /// BOOL.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "GetGaugeLinesDist")]

        public static extern void GetGaugeLinesDist(AstSTEELAUTOMATIONLib.IBeam beam, out double gaugeDist, bool bLargestDist);

        /// <summary>
        /// The result is written into the double passed by ref, so the caller's variable must be
        /// set before the call.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "getDistPlFromUpperFl_SSEndPLate")]

        public static extern void getDistPlFromUpperFl_SSEndPLate(AstSTEELAUTOMATIONLib.IStressModuleJoint pCurSMJoint, AstSTEELAUTOMATIONLib.IStraightBeam mainBeam, AstSTEELAUTOMATIONLib.IStraightBeam secBeam, ref double dDistPlFromUpperFl);

        /// <summary>
        /// Results come back through the isTop and isBottom ints passed by ref, not through a
        /// return value.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "checkIfAutocopeIsEnabled")]

        public static extern void checkIfAutocopeIsEnabled(ref int isTop, ref int isBottom, int nConnType, AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam);
    }

    /// <summary>
    /// 32-bit bindings matching Utilsx64 one for one; the caller chooses between the two classes to
    /// match the process bitness.
    /// </summary>
    class Utilsx86
    {
        /// <summary>
        /// Names the 32-bit DLL build; all four entry points below load from it.
        /// </summary>
        const string strJointUtilitiesDLL = "JointsUtilities9x86.dll";
        [DllImport(strJointUtilitiesDLL, EntryPoint = "SortPoints")]

        public static extern void SortPoints(ref AstSTEELAUTOMATIONLib.IPoint3dArray points, AstSTEELAUTOMATIONLib.IVector3d vector);

        [DllImport(strJointUtilitiesDLL, EntryPoint = "GetGaugeLinesDist")]

        public static extern void GetGaugeLinesDist(AstSTEELAUTOMATIONLib.IBeam beam, out double gaugeDist, bool bLargestDist);

        /// <summary>
        /// Same signature as the 64-bit binding; the result is written into the double passed by
        /// ref.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "getDistPlFromUpperFl_SSEndPLate")]

        public static extern void getDistPlFromUpperFl_SSEndPLate(AstSTEELAUTOMATIONLib.IStressModuleJoint pCurSMJoint, AstSTEELAUTOMATIONLib.IStraightBeam mainBeam, AstSTEELAUTOMATIONLib.IStraightBeam secBeam, ref double dDistPlFromUpperFl);

        /// <summary>
        /// Same signature as the 64-bit binding; the flags come back through the ints passed by
        /// ref.
        /// </summary>
        [DllImport(strJointUtilitiesDLL, EntryPoint = "checkIfAutocopeIsEnabled")]

        public static extern void checkIfAutocopeIsEnabled(ref int isTop, ref int isBottom, int nConnType, AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam);
    }

}
