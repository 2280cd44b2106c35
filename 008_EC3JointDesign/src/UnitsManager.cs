/*
 * Reads unit settings from the host's automation units manager. Each public method creates a fresh
 * COM Unit object and has ASUnitsManager fill it with the unit configured for the requested
 * quantity type. It then returns that unit's display text, conversion factor or symbol. Nothing is
 * stored between calls, so each call reads the unit the host reports at that moment.
 */
namespace EC3JointDesign
{
  using AstSTEELAUTOMATIONLib;
  using DotNetRoots;
  public class UnitsManager
  {
    #region public members
    /// <summary>
    /// Every method calls through this directly, so it must be non-null before any of them runs.
    /// Assigning a new manager changes the units of later calls.
    /// </summary>
    public IUnitsManager ASUnitsManager
    {
      get
      {
        return m_ASUnitsManager;
      }
      set
      {
        m_ASUnitsManager = value;
      }
    }
    /// <summary>
    /// Returns the value converted and rounded by the unit at eUP_1 precision, with the unit symbol
    /// appended directly and no space between them.
    /// </summary>
    public string GetDisplayString(UnitType type, double value)
    {


      IUnit Unit = (IUnit)new DSCROOTSCOMLib.Unit();
      double dVal = value;
      switch (type)
      {
        case UnitType.kDistance:
          ASUnitsManager.getUnitOfDistance(Unit);
          break;

        case UnitType.kAngle:
          ASUnitsManager.getUnitOfAngle(Unit);
          break;

        case UnitType.kWeight:
          ASUnitsManager.getUnitOfWeight(Unit);
          break;

        case UnitType.kArea:
          ASUnitsManager.getUnitOfArea(Unit);
          break;

        case UnitType.kVolume:
          ASUnitsManager.getUnitOfVolume(Unit);
          break;

        case UnitType.kForce:
          ASUnitsManager.getUnitOfForce(Unit);
          break;

        case UnitType.kMoment:
          ASUnitsManager.getUnitOfMoment(Unit);
          break;

        case UnitType.kWeightPerDistance:
          ASUnitsManager.getUnitOfWeightPerDistance(Unit);
          break;

        case UnitType.kAreaPerDistance:
          ASUnitsManager.getUnitOfAreaPerDistance(Unit);
          break;

        case UnitType.kStress:
          ASUnitsManager.getUnitOfStress(Unit);
          // Stress alone is multiplied by 1000 before display, so an input of 0.235 is passed to
          // the unit as 235. GetFactor and GetSymbol apply no such scaling.
          dVal *= 1000.0;
          break;

        case UnitType.kSectionModulus:
          ASUnitsManager.getUnitOfSectionModulus(Unit);
          break;

        case UnitType.kMomentInertia:
          ASUnitsManager.getUnitOfMomentInertia(Unit);
          break;

        // Rotational stiffness reuses the moment unit; UnitFormatProvider adds the "/rad" suffix.
        case UnitType.kRotationalStiffness:
          ASUnitsManager.getUnitOfMoment(Unit);
          break;
        // An unlisted type leaves the Unit as created, without asking the host for any unit.
        default:
          break;
      }

      return (Unit.getDisplayString(dVal, (int)eUnitsPrecision.eUP_1) + Unit.getSymbol());
    }

    /// <summary>
    /// Returns the conversion factor of the chosen unit as the host reports it. Unlike
    /// GetDisplayString, no type is scaled here.
    /// </summary>
    public double GetFactor(UnitType type)
    {

      IUnit Unit = (IUnit)new DSCROOTSCOMLib.Unit();
      switch (type)
      {
        case UnitType.kDistance:
          ASUnitsManager.getUnitOfDistance(Unit);
          break;

        case UnitType.kAngle:
          ASUnitsManager.getUnitOfAngle(Unit);
          break;

        case UnitType.kWeight:
          ASUnitsManager.getUnitOfWeight(Unit);
          break;

        case UnitType.kArea:
          ASUnitsManager.getUnitOfArea(Unit);
          break;

        case UnitType.kVolume:
          ASUnitsManager.getUnitOfVolume(Unit);
          break;

        case UnitType.kForce:
          ASUnitsManager.getUnitOfForce(Unit);
          break;

        case UnitType.kMoment:
          ASUnitsManager.getUnitOfMoment(Unit);
          break;

        case UnitType.kWeightPerDistance:
          ASUnitsManager.getUnitOfWeightPerDistance(Unit);
          break;

        case UnitType.kAreaPerDistance:
          ASUnitsManager.getUnitOfAreaPerDistance(Unit);
          break;

        case UnitType.kStress:
          ASUnitsManager.getUnitOfStress(Unit);
          break;

        case UnitType.kSectionModulus:
          ASUnitsManager.getUnitOfSectionModulus(Unit);
          break;

        case UnitType.kMomentInertia:
          ASUnitsManager.getUnitOfMomentInertia(Unit);
          break;

        case UnitType.kRotationalStiffness:
          ASUnitsManager.getUnitOfMoment(Unit);
          break;
        default:
          break;
      }

      return Unit.getFactor();
    }

    public string GetSymbol(UnitType type)
    {

      IUnit Unit = (IUnit)new DSCROOTSCOMLib.Unit();
      switch (type)
      {
        case UnitType.kDistance:
          ASUnitsManager.getUnitOfDistance(Unit);
          break;

        case UnitType.kAngle:
          ASUnitsManager.getUnitOfAngle(Unit);
          break;

        case UnitType.kWeight:
          ASUnitsManager.getUnitOfWeight(Unit);
          break;

        case UnitType.kArea:
          ASUnitsManager.getUnitOfArea(Unit);
          break;

        case UnitType.kVolume:
          ASUnitsManager.getUnitOfVolume(Unit);
          break;

        case UnitType.kForce:
          ASUnitsManager.getUnitOfForce(Unit);
          break;

        case UnitType.kMoment:
          ASUnitsManager.getUnitOfMoment(Unit);
          break;

        case UnitType.kWeightPerDistance:
          ASUnitsManager.getUnitOfWeightPerDistance(Unit);
          break;

        case UnitType.kAreaPerDistance:
          ASUnitsManager.getUnitOfAreaPerDistance(Unit);
          break;

        case UnitType.kStress:
          ASUnitsManager.getUnitOfStress(Unit);
          break;

        case UnitType.kSectionModulus:
          ASUnitsManager.getUnitOfSectionModulus(Unit);
          break;

        case UnitType.kMomentInertia:
          ASUnitsManager.getUnitOfMomentInertia(Unit);
          break;
        // Types without a case here, kRotationalStiffness among them, return the symbol of a Unit
        // the host never filled.
        default:
          break;
      }

      return Unit.getSymbol();
    }
    #endregion public members

    #region Construction

    public UnitsManager(IUnitsManager ASUnitsManager)
    {
      m_ASUnitsManager = ASUnitsManager;
    }
    #endregion Construction

    #region private members
    private IUnitsManager m_ASUnitsManager;
    #endregion private members
  }
}
