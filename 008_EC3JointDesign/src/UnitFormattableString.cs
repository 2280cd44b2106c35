/*
 * Formats composite strings whose items name a quantity, such as {0:Distance}, in the units of a
 * UnitsManager. Each Format call wraps the current UnitsManager in a new UnitFormatProvider, so
 * replacing the property changes the units of later calls only.
 */
namespace EC3JointDesign
{
  using DotNetRoots;
  using System;

  public class UnitFormattableString
  {
    #region Construction
    public UnitFormattableString(UnitsManager UM, string Str)
    {
      m_Str = Str;
      UnitsManager = UM;
    }
    public UnitFormattableString(UnitsManager UM)
    {
      UnitsManager = UM;
    } 
    #endregion Construction

    #region Member data
    public UnitsManager UnitsManager
    {
      get
      {
        return m_UnitsManager;
      }
      set
      {
        m_UnitsManager = value;
      }
    } 
    #endregion Member data

    #region public members  
    public string Format(String format, params object[] args )
    {
      UnitFormatProvider fmt = new UnitFormatProvider(this.UnitsManager);
      string res = String.Format(fmt, format, args);
      return res;
    } 
    #endregion public members

    #region private members
    private UnitsManager m_UnitsManager;
    private string m_Str; 
    #endregion private members
  }
}
