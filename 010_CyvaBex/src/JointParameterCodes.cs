namespace CyvaBex
{
    // Codes of the joint parameters that the design modules compare by name. The values are those
    // the sister modules compare as numbers for the same parameters.

    // DoubleSideClipAngleDesign
    public enum PartsStaggered { NONE = 0, MAIN_BEAM = 1, BOTH = 2, SECONDARY_BEAM_UPHILL = 3, SECONDARY_BEAM_DOWNHILL = 4 }
    public enum StaggerAngle { NONE = 0, SAME_AS_MAIN_BEAM = 1, SAME_AS_SEC_BEAM_2 = 2 }
    public enum StaggerShortening { NONE = 0, NO_STAGGER = 1, BOTH_ENDS_0_5_X = 2 }
    public enum ParameterVariation { FIRST_ITEM = 0, CUSTOM = 1 }
    public enum StaggerSetOut { USE = 0, SET_OT_BOLT_EDGE = 1 }
    public enum ReferenceStaggeredAt { MAIN_BEAM = 0, SECONDARY_BEAM_1 = 1 }
    public enum Slots { NONE = 0, YES = 1 }
    public enum SlotDirection { HORIZONTAL = 0 }
    public enum SlottedParts { ANGLE = 1, SECONDARY_BEAM = 2, BOTH = 3 }
    public enum CopeDepthOrigin { ON_BEAM_FLANGE = 0, ON_BEAM_WEB = 1, CHECK_FLANCH = 3 }
    public enum CopeTopFaceOrigin { ON_BEAM_FLANGE = 1, ON_BEAM_WEB = 2 }
    public enum CopeBottomFaceOrigin { ON_BEAM_FLANGE = 1, ON_BEAM_WEB = 2 }
    public enum HorizSetOut { ClientAngleEnd = 0, SetToAngleEnd = 1 }
    // DefaultUniformLoad 0 = reaction by the standard; UFLType 0 = plastic analysis
    public enum UniformLoadType { BY_STANDARD = 0, PLASTIC_ANALYSIS = 0 }
    public enum WeldBoltConnection { Bolts = 0, Weld = 1 }

    // ClipAngleSkewedDesign (NoAngles 0 = two angles; WeldedAt 3 = both legs welded)
    public enum eNoAngles { eBoth = 0, eLeft = 1, eRight = 2 }
    public enum eCopes { eNoCope = 0, eCopeLength = 1 }
    public enum eSetting { eFlangeFaceBeamCL = 0, eLeftCenterline = 1, eRightCenterline = 2, eNoOffset = 3 }
    public enum eStaggerType { e100mmGauge = 1, e150mmGauge = 2, eOneLessOnMain = 3, eOneLessOnSec = 4 }
    public enum eSlotDirection { eHoriz = 0 }
    public enum eAngleWeldedAt { eBothLegs = 3 }
    public enum eCopeAlignment { eHoriz = 0 }
    public enum eForceType { eLinear = 0 }

    // MomentEndPlateDesign
    public enum eYesNoStr { NO = 0, YES = 1 }
    public enum eYesNo { NO = 0, YES = 1 }
    public enum eSlottedHoleOptions { SECONDARY = 1, WEB = 2, BOTH = 3 }
    public enum eAddElimStiffeners { ADD_TRANS_STIFF = 0, ADD_SAME_PLACE = 1 }
    public enum eLengthOptions { LENGTH_FULL = 0 }
    public enum eMomentIntrinsicCapacity { PLASTIC = 0 }
    public enum eUniformEffortType { SINGLE_VALUE = 0 }

    // BracingToPlateDesign (ConnectionAtMember: 1 fillet, 2 through bolt, 3-5 bolt bearing; Centered 2)
    public enum ConnectionType { WeldedGusset = 1, WeldedBracing = 2, CleatPlane = 3, CleatBended = 4, BoltedBracing = 5 }
    public enum CenteredGusset { Centered = 2 }
    public enum HeightLayoutPWBMi { Gusset = 0, Plate = 1 }

    // TripleGussetDesign, ShearPlateNewDesign
    public enum NoYes { No = 0, Yes = 1 }
    public enum eBinaryOption { Disable = 0, Enable = 1 }

    // Utils.getConfigurationData defaults: uniform load "M R TR L TL", UFL type
    public enum DesignOption { M = 0, R, TR, L, TL }
    public enum UFLType { AutomaticPerPair = 0 }
}
