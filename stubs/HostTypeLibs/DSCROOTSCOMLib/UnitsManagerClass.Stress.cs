// Stand-in for the host's DSCROOTSCOMLib UnitsManager, seen through AstSTEELAUTOMATIONLib.IUnitsManager
// as a joint's Units by the design modules (stress area's part of the class).
namespace DSCROOTSCOMLib
{
    public partial class UnitsManagerClass : AstSTEELAUTOMATIONLib.IUnitsManager
    {
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfDistance(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Distance, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfAngle(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Angle, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfWeight(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Weight, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfArea(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Area, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfVolume(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Volume, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfForce(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Force, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfMoment(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Moment, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfWeightPerDistance(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.WeightPerDistance, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfAreaPerDistance(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.AreaPerDistance, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfStress(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.Stress, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfSectionModulus(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.SectionModulus, (IUnit)unit); }
        void AstSTEELAUTOMATIONLib.IUnitsManager.getUnitOfMomentInertia(AstSTEELAUTOMATIONLib.IUnit unit) { getUnitOf(UnitClass.Quantity.MomentInertia, (IUnit)unit); }
    }
}
