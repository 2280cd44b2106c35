/*
 * Supplies unit-aware formatting to String.Format. GetFormat offers the object itself as the
 * ICustomFormatter, so String.Format sends every format item, together with its text after the
 * colon, to Format. Format picks a quantity type from the leading keyword of that text and asks
 * the UnitsManager for the value rendered in the host's current unit with its symbol. Other
 * IFormattable values go through ordinary .NET format strings: "Nrad" takes its decimals from the
 * angle unit's precision, and "N" results are compacted. UnitFormattableString creates one of
 * these per call.
 */
namespace EC3JointDesign
{
  using AstSTEELAUTOMATIONLib;
  using DotNetRoots;
  using System;
  using System.Globalization;
  class UnitFormatProvider : IFormatProvider, ICustomFormatter
  {
    #region Construction

    public UnitFormatProvider(UnitsManager UM)
    {
      m_UM = UM;
    }
    #endregion Construction

    #region Member data

    public UnitsManager UnitsManager
    {
      get
      {
        return m_UM;
      }
      set
      {
        m_UM = value;
      }
    } 
    #endregion Member data

    #region IFormatProvider interface
    /// <summary>
    /// Any other service request gets null.
    /// </summary>
    public object GetFormat(Type service)
    {
      if (service == typeof(ICustomFormatter))
      {
        return this;
      }
      else
        return null;
    } 
    #endregion IFormatProvider interface

    #region ICustomFormatter interface
    /// <summary>
    /// Keywords are tested as prefixes in order, so any text after a keyword is ignored. Weight and
    /// Area skip their PerDistance forms, which are caught further down; "WeightPerDistance" fails
    /// the Weight test and reaches the kWeightPerDistance branch. The unit branches unbox arg as
    /// double, so an int argument throws InvalidCastException.
    /// </summary>
    public string Format(string format, object arg, IFormatProvider provider)
    {
      string sRes = null;
      if (format != null)
      {
        if (format.StartsWith("Distance"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kDistance, (double)arg);
        }
        else if (format.StartsWith("Angle"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kAngle, (double)arg);
        }
        else if (format.StartsWith("Weight") && !format.StartsWith("WeightPerDistance"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kWeight, (double)arg);
        }
        else if (format.StartsWith("Area") && !format.StartsWith("AreaPerDistance"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kArea, (double)arg);
        }
        else if (format.StartsWith("Volume"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kVolume, (double)arg);
        }
        else if (format.StartsWith("Force"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kForce, (double)arg);
        }
        else if (format.StartsWith("Moment"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kMoment, (double)arg);
        }
        else if (format.StartsWith("WeightPerDistance"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kWeightPerDistance, (double)arg);
        }
        else if (format.StartsWith("AreaPerDistance"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kAreaPerDistance, (double)arg);
        }
        else if (format.StartsWith("Stress"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kStress, (double)arg);
        }
        else if (format.StartsWith("SectionModulus"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kSectionModulus, (double)arg);
        }
        else if (format.StartsWith("kMomentInertia"))
        {
          sRes = UnitsManager.GetDisplayString(UnitType.kMomentInertia, (double)arg);
        }
        else if (format.StartsWith("RotationalStiffness"))
        {
          // Rotational stiffness is shown in the moment unit, followed by "/rad".
          sRes = UnitsManager.GetDisplayString(UnitType.kRotationalStiffness, (double)arg) + "/rad";
        }
        else if (arg is IFormattable)
        {

          // Builds a standard "N" format whose decimal count follows the host's angle precision.
          if (format.StartsWith("Nrad"))
          {
            IUnit pAngleUnit = (IUnit)new DSCROOTSCOMLib.Unit();
            UnitsManager.ASUnitsManager.getUnitOfAngle(pAngleUnit);
            int precision = pAngleUnit.getPrecision();
            int decimals = 0;

            // Each division by ten counts one decimal. A precision equal to eUP_1 times 1000 ends
            // with decimals = 3, giving the format "N3".
            while (precision != (int)eUnitsPrecision.eUP_1)
            {
              precision /= 10;
              decimals++;
            }

            string str = "N";
            string str1 = decimals.ToString("N0", provider);
            string str2 = str.Insert(str.Length, str1);
            sRes = ((IFormattable)arg).ToString(str2, provider);
          }
          else
          {
            sRes = ((IFormattable)arg).ToString(format, provider);
            // N results are compacted in four steps: group separators are removed; then, if a
            // decimal separator is present, trailing zeros and a trailing dot or comma are
            // trimmed; finally any comma becomes a dot. With a comma decimal separator, 1234.5
            // formatted as N3 goes from "1.234,500" to "1234,500" to "1234,5" to "1234.5". Zeros
            // are trimmed only when a decimal separator is found, so "100" stays "100".
            if (format.StartsWith("N"))
            {
              NumberFormatInfo nfi = NumberFormatInfo.GetInstance(provider);
              if (nfi.NumberGroupSeparator.Length > 0)
                sRes = sRes.Replace(nfi.NumberGroupSeparator, "");
              if (nfi.NumberDecimalSeparator.Length > 0 && sRes.Contains(nfi.NumberDecimalSeparator))
              {
                sRes = sRes.TrimEnd(new char[] { '0' });
                sRes = sRes.TrimEnd(new char[] { '.' });
                sRes = sRes.TrimEnd(new char[] { ',' });
              }
              sRes = sRes.Replace(",", ".");
            }
          }
        }
        else if (arg != null)
        {
          // A non-null argument that is not IFormattable falls back to its ToString and ignores
          // the format.
          sRes = arg.ToString();
        }
      }
      else
      {
        // Without a format string the argument is formatted plainly, and a null argument yields an
        // empty string.
        sRes = string.Format("{0}", arg);
      }
      return sRes;
    } 

    #endregion ICustomFormatter interface

    #region private members

    private UnitsManager m_UM;

    #endregion private members
  }
}
