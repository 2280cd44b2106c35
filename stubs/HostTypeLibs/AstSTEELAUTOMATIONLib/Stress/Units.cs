// Stand-in for the host's units interfaces as the design modules see them (AstSTEELAUTOMATIONLib):
// a joint's Units answer the user's unit of each quantity into a unit object, which formats values
// held in the host's base units. The work is done by DSCROOTSCOMLib's Unit and UnitsManager, which
// implement these interfaces (DSCROOTSCOMLib/UnitClass.Stress.cs, UnitsManagerClass.Stress.cs).
namespace AstSTEELAUTOMATIONLib
{
    public partial interface IUnit
    {
        // The unit's keys: unit, representation, precision.
        void getKeys(ref int unitKey, ref int reprKey, ref int precKey);
        int getPrecision();
        double getFactor();
        string getSymbol();
        string getDisplayString(double value, int trimRight);
    }

    public partial interface IUnitsManager
    {
        void getUnitOfDistance(IUnit unit);
        void getUnitOfAngle(IUnit unit);
        void getUnitOfWeight(IUnit unit);
        void getUnitOfArea(IUnit unit);
        void getUnitOfVolume(IUnit unit);
        void getUnitOfForce(IUnit unit);
        void getUnitOfMoment(IUnit unit);
        void getUnitOfWeightPerDistance(IUnit unit);
        void getUnitOfAreaPerDistance(IUnit unit);
        void getUnitOfStress(IUnit unit);
        void getUnitOfSectionModulus(IUnit unit);
        void getUnitOfMomentInertia(IUnit unit);
    }

    /// <summary>Second argument of IUnit.getDisplayString: 1 cuts trailing zeros.</summary>
    public enum eUnitsPrecision
    {
        eUP_1 = 1,
    }

    /// <summary>Unit keys of the imperial distance units (DSCROOTSCOMLib.UnitClass key table).</summary>
    public enum eUnitSystems
    {
        eUSDInch = 10,
        eUSDFoot = 14,
        eUSDYard = 15,
        eUSDMile = 16,
        eUSDMil = 17,
        eUSDNauticalmile = 18,
        eUSDUSSurveyfoot = 19,
    }

    /// <summary>Distance unit keys as the NA modules name them (DSCROOTSCOMLib.UnitClass key table):
    /// inch, fractional inch .. foot, and the two further inch forms.</summary>
    public enum eUnit
    {
        cmInch = 10,
        cmFractionnalInch = 11,
        cmFoot = 14,
        cm_Inch_2 = 20,
        cm_Inch_1 = 21,
    }
}
