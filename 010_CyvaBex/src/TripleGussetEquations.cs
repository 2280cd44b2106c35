using AstSTEELAUTOMATIONLib;
using ValsaVel;

namespace CyvaBex
{
    /// <summary>
    /// Result of a single design check, with kUnkown used when the outcome cannot be determined.
    /// </summary>
    public enum CheckState
    {
        kOK,
        kNotOK,
        kUnkown
    } 
    
    public enum DesignSystem
    {
        // system type
        Metric,
        Imperial
    }

    /// <summary>
    /// Every joint type in this set. TripleGusset is the one designed by TripleGussetDesign.
    /// </summary>
    public enum NAJoints
    {
        ShearPlate,
        ClipAngle,
        SingleSideEndPlate,
        ClipAngleSkewed,
        ThroughPlate,
        DoubleSideClipAngle,
        DoubleSideEndPlate,
        SpliceJoint,
        FrontPlateSplice,
        GableWallEndPlate,
        MomentEndPlate,
        BracingToPlate,
        SingleGusset,
        DoubleGusset,
        TripleGusset
    }

    public enum NAStandard
    {
        // design standard
        LRFD, // AISC LRFD standard
        ASD // AISC ASD standard
    }

    /// <summary>
    /// Kinds of quantity, used to pick which unit applies to a value.
    /// </summary>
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
        kMomentInertia
    }

    /// <summary>
    /// Bolt thread condition, with its two cases named N and X.
    /// </summary>
    public enum eBoltThreadCondition
    {
        N, 
        X
    }

}
