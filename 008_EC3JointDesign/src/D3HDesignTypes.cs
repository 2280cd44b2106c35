using System.Windows.Forms;

namespace EC3JointDesign
{
    public enum DesignSystem { Metric, Imperial };

    public enum eDetailedReportFormat { RTF, HTML, OnlyJpeg = RTF };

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

    /// <summary>
    /// Other names of CheckState.kOK that some modules compare the check results with.
    /// </summary>
    static class HelperLib { public static class eCheckState { public const CheckState Ok = CheckState.kOK; } }
    static class eSeverityEC3Annex { public const CheckState eOK = CheckState.kOK; }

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


    // Encodings of the joint parameters that the modules compare with (as int) or use as defaults.

    /// <summary>FlangeHaunch ColumnStiff1..4Type: not used, full web height, to above the bolt, to the level
    /// of the bolt, length given by the user, rafter stiffener of type B.</summary>
    public enum eStiffenerType { eNotUsed = 0, eToAboveBolt = 2, eToLevelWithBolt = 3, eBTypeRafterStiff = 5 };

    /// <summary>Indices of the parts a bolt passes through (FlangeHaunch).</summary>
    public enum eJointConnectedObjects { eEndPlate = 0, eMainMember = 1, eReinforcementPlate = 2 };

    /// <summary>FlangeHaunch S2Side: the side of the joint a stiffener stands on.</summary>
    public enum eSideType { OnBeamA = 0, OnBeamB = 1, OnBoth = 2 };

    /// <summary>FlangeHaunch HaunchHeightSettings: how the haunch height is given.</summary>
    public enum eHaunchHeightSettings { eAdditionalUnderBeamB = 0, eNormalToBeamB = 1, eVerticalToBeamA = 2, eIdentWithBeamALimit = 3 };

    /// <summary>FlangeHaunch HaunchType: 0 no haunch, 1 welded from plates, 2 cut from a rolled section.</summary>
    public enum eHaunchType { NO = 0, eRolled = 2 };

    /// <summary>FlangeHaunch HaunchPosition (0: on the positive side of beam A).</summary>
    public enum eHaunchPosition { eOnBeamAPositive = 0 };

    /// <summary>FlangeHaunch WebDoublerWidthSetting and WebDoublerHeightSetting (0: computed, 1: given by the user).</summary>
    public enum eWebDoublerSetting { eBetweenFilletAreas = 0, eAccordingToStiffeners = 0 };

    /// <summary>FlangeHaunch WebDoublerSide: 0 no doubler, 1 inside, 2 outside, 3 inside and outside.</summary>
    public enum eWebDoublerType { eInsideOutside = 3 };

    /// <summary>FlangeHaunch SlopedStiffCornerFinishType and S2CornerFinish.</summary>
    public enum eCornerFinishType { eNoChamfer = 0 };

    /// <summary>FlangeHaunch SlopedStiffLengthType: 0 top to bottom column flange, 1 given by the user.</summary>
    public enum eSlopedStiffLengthType { eFromTopToBottomColumnFlange = 0 };

    /// <summary>FlangeHaunch SlopedStiffDirection: 0 upward, 1 downward.</summary>
    public enum eSlopedStiffDirectionType { eDownward = 1 };

    /// <summary>Gusset joints CreateEndPlatePg9: no end plate, end plate welded, end plate bolted to the column.</summary>
    public enum eCreateEndPlate { eNoEndPlate = 0, eEndPlateWeld = 1, eEndPlateBolted = 2 };

    /// <summary>Gusset joints BGConnectionType: gusset welded to the column, bolted in a double row,
    /// welded and bolted in a double row.</summary>
    public enum eBoltsGussetColumnConnection { eWeldSingleRow = 1, eDoubleRow = 2, eWeldDoubleRow = 3 };

    /// <summary>Gusset joints Diag<n>GussetWeldLocation: 0 no weld between diagonal and gusset.</summary>
    public enum DiagGussetWeldLocation { eLocation_NOWELD = 0 };

    /// <summary>Gusset joints CreateBoltsInside (1: bolts on both sides of the column web).</summary>
    public enum eCreateBoltsInside { eyes = 1 };

    /// <summary>BoltStrengthCheck.BoltPositionForGussetJoints: 0 bolts on the bracing, 1 bolts of the gusset on the
    /// column, 2 bolts of the end plate.</summary>
    public enum eBoltPositionForGussetJoints { ePositionChecking_UnDetached = 1 };

    /// <summary>SlotDirection of slotted holes: 0 horizontal, 1 vertical.</summary>
    public enum eSlotDirection { sVertical = 1 };
}
