// Stand-in for the host's DSCROOTSCOMLib type library: UnitsManager, the units chosen for each quantity.
// get* copies the chosen keys into the caller's unit, set* takes them from it. The host's defaults are
// metric; the units dialog of the host is not rebuilt (doModalWithCaption keeps the units as they are).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace DSCROOTSCOMLib
{
    [ComImport, Guid("6F0C1B7E-1D2A-4C11-9E5B-0A3E51D00004"), CoClass(typeof(UnitsManagerClass))]
    public partial interface UnitsManager
    {
        int UseRegionalSettings { get; set; }
        void getUnitOfDistance(Unit unit);
        void setUnitOfDistance(Unit unit);
        void getUnitOfWeight(Unit unit);
        void setUnitOfWeight(Unit unit);
        void getUnitOfWeightPerDistance(Unit unit);
        void setUnitOfWeightPerDistance(Unit unit);
        void getUnitOfAreaPerDistance(Unit unit);
        void setUnitOfAreaPerDistance(Unit unit);
        void getUnitOfAngle(Unit unit);
        void setUnitOfAngle(Unit unit);
        void getUnitOfArea(Unit unit);
        void setUnitOfArea(Unit unit);
        void doModalWithCaption(string caption);
    }

    public partial class UnitsManagerClass : UnitsManager
    {
        // quantity -> (unit key, representation key, precision key)
        readonly Dictionary<UnitClass.Quantity, int[]> m_keys = new Dictionary<UnitClass.Quantity, int[]>
        {
            { UnitClass.Quantity.Distance, new[] { 3, 3, 1 } },
            { UnitClass.Quantity.Weight, new[] { 1002, 1009, 112 } },
            { UnitClass.Quantity.Angle, new[] { 2006, 2006, 82 } },
            { UnitClass.Quantity.Area, new[] { 3001, 3003, 1 } },
            { UnitClass.Quantity.WeightPerDistance, new[] { 4001, 3, 2 } },
            { UnitClass.Quantity.AreaPerDistance, new[] { 4100, 3, 3 } },
            { UnitClass.Quantity.Volume, new[] { 5002, 3, 2 } },
            { UnitClass.Quantity.Force, new[] { 6002, 3, 2 } },
            { UnitClass.Quantity.Moment, new[] { 7002, 3, 2 } },
            { UnitClass.Quantity.Stress, new[] { 8001, 3, 1 } },
            { UnitClass.Quantity.SectionModulus, new[] { 9001, 3, 2 } },
            { UnitClass.Quantity.MomentInertia, new[] { 9501, 3, 2 } },
        };
        int m_useRegionalSettings;

        public virtual int UseRegionalSettings
        {
            get { return m_useRegionalSettings; }
            set { m_useRegionalSettings = value; }
        }

        /// <summary>Copies the chosen keys of a quantity into a unit.</summary>
        internal void getUnitOf(UnitClass.Quantity quantity, IUnit unit)
        {
            int[] keys = m_keys[quantity];
            unit.setKeys(keys[0], keys[1], keys[2]);
            unit.UseRegionalSettings = m_useRegionalSettings;
        }

        /// <summary>Takes the keys of a unit as the choice for a quantity.</summary>
        internal void setUnitOf(UnitClass.Quantity quantity, IUnit unit)
        {
            int unitKey, reprKey, precKey;
            unit.getKeys(out unitKey, out reprKey, out precKey);
            m_keys[quantity] = new[] { unitKey, reprKey, precKey };
        }

        public virtual void getUnitOfDistance(Unit unit) { getUnitOf(UnitClass.Quantity.Distance, unit); }
        public virtual void setUnitOfDistance(Unit unit) { setUnitOf(UnitClass.Quantity.Distance, unit); }
        public virtual void getUnitOfWeight(Unit unit) { getUnitOf(UnitClass.Quantity.Weight, unit); }
        public virtual void setUnitOfWeight(Unit unit) { setUnitOf(UnitClass.Quantity.Weight, unit); }
        public virtual void getUnitOfWeightPerDistance(Unit unit) { getUnitOf(UnitClass.Quantity.WeightPerDistance, unit); }
        public virtual void setUnitOfWeightPerDistance(Unit unit) { setUnitOf(UnitClass.Quantity.WeightPerDistance, unit); }
        public virtual void getUnitOfAreaPerDistance(Unit unit) { getUnitOf(UnitClass.Quantity.AreaPerDistance, unit); }
        public virtual void setUnitOfAreaPerDistance(Unit unit) { setUnitOf(UnitClass.Quantity.AreaPerDistance, unit); }
        public virtual void getUnitOfAngle(Unit unit) { getUnitOf(UnitClass.Quantity.Angle, unit); }
        public virtual void setUnitOfAngle(Unit unit) { setUnitOf(UnitClass.Quantity.Angle, unit); }
        public virtual void getUnitOfArea(Unit unit) { getUnitOf(UnitClass.Quantity.Area, unit); }
        public virtual void setUnitOfArea(Unit unit) { setUnitOf(UnitClass.Quantity.Area, unit); }

        public virtual void doModalWithCaption(string caption)
        {
            // The host's units dialog is not rebuilt: the units stay as they are, as after OK.
        }
    }
}
