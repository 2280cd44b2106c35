using System.Windows.Forms;

namespace EC3JointDesign
{
    public enum DesignSystem { Metric, Imperial };

    public enum eDetailedReportFormat { RTF, HTML };

    /// <summary>
    /// Values are set explicitly, so each joint type keeps its number if stored or cast as an
    /// integer; reordering or inserting members must not change existing numbers.
    /// </summary>
    public enum EC3Joints { ShearPlate = 0, ClipAngle = 1, MomentEndPlate = 2, SingleSideEndPlate = 3, 
        ClipAngleSkewed = 4, FlangeHaunch = 5, SingleGusset = 6, DoubleGusset = 7, TripleGusset = 8}

    /// <summary>
    /// kUnkown is spelled as it stands; renaming it breaks any code that refers to it by name.
    /// </summary>
    public enum CheckState { kOK, kNotOK, kUnkown };

    public enum eBoltThreadCondition { Threaded, Unthreaded };

    public enum UnitType
        {
            kDistance,
            kAngle,
            kWeight,
            kArea,
            kVolume,
            kForce,
            kMoment,
            kWeightPerDistance,
            kAreaPerDistance,
            kStress,
            kSectionModulus,
            kMomentInertia,
            kRotationalStiffness,
        };


}
