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
        kUnkown,
        // the names the modules compare a check's result with, all meaning kOK
        CHECK_OK = kOK, etlYes = kOK, kAccepted = kOK, res_OK = kOK, OK = kOK, Error_NoError = kOK,
        eAstCheckOK = kOK, COMPRESSION = kOK
    } 
    
    public enum DesignSystem
    {
        // system type
        Metric,
        Imperial,
        // other names the checks use for the two systems
        SI = Metric, ISO = Metric, MM = Metric, kMetric = Metric,
        English = Imperial, USCustomary = Imperial, IMPERIAL_eDesignSystem = Imperial, EnglishFS = Imperial, ASD = Imperial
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
        TripleGusset,
        BeamSplice = SpliceJoint
    }

    public enum NAStandard
    {
        // design standard
        LRFD, // AISC LRFD standard
        ASD, // AISC ASD standard
        // other names the checks use for the LRFD (resistance factor) branch, and eAISI for ASD
        kLRFD = LRFD, NASTANDARD_LRFD = LRFD, kAISC = LRFD, kAISC_DESIGN_STANDARD_360_10_LRFD = LRFD, AISC = LRFD,
        NAUSA_LRFD = LRFD, CAN_eStandard = LRFD, eAISC = LRFD, eAISI = ASD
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
        X,
        eBoltThreadsInOrAcross = N
    }

}
