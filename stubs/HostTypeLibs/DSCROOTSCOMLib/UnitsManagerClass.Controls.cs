// Stand-in for the host's DSCROOTSCOMLib UnitsManager, seen through the control library's
// ValsaVel.IUnitsManager: the dialogs cast a joint's Units to it and hand it to the unit controls
// (controls' part of the class). A unit handed in must be one of this library's units; the distance
// units of the screen (GUI) and of heights are the distance unit; the units dialog is not rebuilt.
using ValsaVel;

namespace DSCROOTSCOMLib
{
    public partial class UnitsManagerClass : ValsaVel.IUnitsManager
    {
        void ValsaVel.IUnitsManager.getUnitOfDistance(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfDistance(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfWeight(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Weight, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfWeight(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Weight, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfAngle(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Angle, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfAngle(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Angle, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfArea(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Area, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfArea(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Area, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfVolume(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Volume, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfVolume(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Volume, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfDistanceGUI(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfDistanceGUI(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfForce(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Force, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfForce(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Force, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfMoment(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Moment, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfMoment(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Moment, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfWeightPerDistance(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.WeightPerDistance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfWeightPerDistance(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.WeightPerDistance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfAreaPerDistance(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.AreaPerDistance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfAreaPerDistance(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.AreaPerDistance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfStress(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Stress, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfStress(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Stress, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfSectionModulus(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.SectionModulus, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfSectionModulus(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.SectionModulus, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfMomentInertia(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.MomentInertia, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfMomentInertia(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.MomentInertia, (IUnit)retval); }
        void ValsaVel.IUnitsManager.getUnitOfDistanceHeight(ValsaVel.IUnit retval) { getUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }
        void ValsaVel.IUnitsManager.setUnitOfDistanceHeight(ValsaVel.IUnit retval) { setUnitOf(UnitClass.Quantity.Distance, (IUnit)retval); }

        // The units dialog pages are not rebuilt either: the units stay as they are, as after OK.
        void ValsaVel.IUnitsManager.doModal() { }
        void ValsaVel.IUnitsManager.doModalWithChooseFirstPage(eFirstPage firstPageNo) { }
        void ValsaVel.IUnitsManager.doModalUnitPage(eFirstPage pageNo) { }
        void ValsaVel.IUnitsManager.doModalUnitPages(int pagesSelection, eFirstPage page) { }
        void ValsaVel.IUnitsManager.doModalWithCaptionUnitPages(string caption, int pagesSelection, eFirstPage page) { }
    }
}
