/*
 * Defines the numeric codes shared by the BOM and DSTV report code: item, object and group kinds,
 * DSTV line and template slots, output operations, report categories and locations, sort settings,
 * template types, token kinds and prompt numbers. Several enums give two names to one value, so a
 * switch cannot list both aliases as separate cases. ePresenteItemOptions is built from
 * eSteelObjects positions, so reordering eSteelObjects changes those option values too.
 */
namespace TorviTo
{
    public enum LogicItemType
    {
        kUnknown,
        kArticle,
        kBeam,
        kBeamBent,
        kBeamCompound,
        kBolt,
        kBoltShop,
        kBoltSite,
        kConnectorPattern,
        kPlate,
        kDetailDrawing,
        kDetail,
        kGrating
    };

    public enum eBeamSawCut
    {
        kInvalid = -1,
        kNoShortening = 0,
        kValid = 1
    };

    public enum eBehaviour
    {
        kSkipImport,
        kCreateNew,
        kOverwriteOld
    };

    /// <summary>
    /// Not public, so only this assembly can name it; values start at 1, so a default of 0 matches
    /// no member.
    /// </summary>
    enum eBoltType
    {
        kBolt = 1,
        kShearStud = 2,
        kTieBolt = 3
    };

    public enum eDetailingObjectType
    {
        kOverview,
        kSinglePart,
        kMainPart
    };

    /// <summary>
    /// The first three values match eDetailingObjectType (0 to 2); kUnknown adds 3.
    /// </summary>
    public enum eDrawingType
    {
        kOverview,
        kSinglepart,
        kMainPart,
        kUnknown
    };

    public enum eDstvDisplayContent
    {
        kDstvTemplateSettings,
        kDstvTemplateChildList,
        kDstvTemplatePart
    };

    /// <summary>
    /// Values run from kHeader 0 to kLast 7, which counts the header plus the six line letters.
    /// </summary>
    public enum eDstvPart
    {
        kHeader,
        kH,
        kZ,
        kW,
        kS,
        kN,
        kA,
        kLast
    };

    public enum eDstvTemplatePart
    {
        kDstvTag_Header,
        kDstvTagH_Beam,
        kDstvTagH_Plate,
        kDstvTagZ_Header,
        kDstvTagW_Beam,
        kDstvTagW_Plate,
        kDstvTagS_Bolt,
        kDstvTagS_BoltS,
        kDstvTagS_BoltE,
        kDstvTagS_Other,
        kDstvTagN_Beam,
        kDstvTagA_Beam,
        kDstvTagA_Plate,
        kDstvTagA_Bolt,
        kDstvTagA_BoltS,
        kDstvTagA_BoltE,
        kDstvTagA_Other,
        /// <summary>
        /// kLast is 17, the number of slots; the aliases below reuse values 0 to 16, so they add
        /// none.
        /// </summary>
        kLast,

        // The same slots under the names BomDstvTemplate uses.
        kHeader = kDstvTag_Header, kQuad = kDstvTagH_Beam, kCircle = kDstvTagH_Plate, kZpart = kDstvTagZ_Header,
        kWChamfer = kDstvTagW_Beam, kWRound = kDstvTagW_Plate, kSCut = kDstvTagS_Bolt, kSLine = kDstvTagS_BoltS,
        kSSquare = kDstvTagS_BoltE, kSRound = kDstvTagS_Other, kNotch = kDstvTagN_Beam, kNthRound = kDstvTagA_Beam,
        kNnthRound = kDstvTagA_Plate, kNthLine = kDstvTagA_Bolt, kNthFixedPoint = kDstvTagA_BoltS,
        kNthCorner = kDstvTagA_BoltE, kNthRB = kDstvTagA_Other
    };

    public enum eModelExtractOptions
    {
        kUseFromDb,
        kUseDetailDwg,
        kUseExtractExample
    };

    /// <summary>
    /// Values are explicit and not contiguous: no member has 5, and kViewer is 1001.
    /// </summary>
    public enum eOperation
    {
        kWmf = 1,
        kRdf = 2,
        kExcel = 3,
        kHtml = 4,
        kTxt = 6,
        kViewer = 1001
    };

    public enum eReportCategory
    {
        kBom = 1,
        kDstv = 2,
        kDrawing = 3,
        kDerivedDocuments = 4
    };

    public enum eReportLocation
    {
        kAdvance,
        kUser,
        kProject,
        /// <summary>
        /// An alias for kAdvance, both 0, so the two cannot be told apart at run time.
        /// </summary>
        kSystem = kAdvance
    };

    public enum eSortType
    {
        kAlphaNumeric,
        kLexicographic,
        kNumericOnly
    };

    public enum eSortingDirection
    {
        kUp,
        kDown
    };

    /// <summary>
    /// Positions run from kBeam 0 through kWasher 31 to kLast 32, so each member before kLast has
    /// its own bit in a 32-bit int, kWasher taking the sign bit.
    /// </summary>
    public enum eSteelObjects
    {
        kBeam,
        kBentBeam,
        kPlate,
        kBoltPattern,
        kBoltPatternOnSite,
        kExplodedBolt,
        kConnectorPattern,
        kArticle,
        kBeamPackage,
        kPlatePackage,
        kBoltPackage,
        kArticlePackage,
        kIncludedInPackage,
        kMappingBolt,
        kAdditPartPackage,
        kCompoundBeam,
        kIssuedDrawing,
        kNotIssuedDrawings,
        kSinglePartObject,
        kMainPartObject,
        kOverviewObject,
        kGrating,
        kBeamWithSawCuts,
        kBeamWithHoles,
        kTieBoltPatternOnSite,
        kFoldedElement,
        kLastFromTable,
        kDetailDrawing,
        kDetail,
        kNut,
        kBolt,
        kWasher,
        kLast
    };

    public enum eTemplateType
    {
        /// <summary>
        /// kNormal is -1 and kDstv 0, so the list types count up from kGeneralList 1 to
        /// kDerivedDocumentsObjectsList 13.
        /// </summary>
        kNormal = -1,
        kDstv = 0,
        kGeneralList,
        kPartsList,
        kStructuredList,
        kSummaryList,
        kMainPartsList,
        kTypesList,
        kSummaryTypesList,
        kCompoundBeamsList,
        kGeneralPartsList,
        kDerivedDocumentsList,
        kDerivedDocumentsSectionsList,
        kDerivedDocumentsStructuredList,
        kDerivedDocumentsObjectsList
    };

    public enum eTokenType
    {
        kTxtDetail,
        kTxtHeader,
        kPicture,
        kReportDetail = kTxtDetail,
        kReportHeader = kTxtHeader
    };

    /// <summary>
    /// Options of a DSTV list, added to the visible-items mask. The mask is read by eSteelObjects
    /// bit (BomUtils.IsItemPresent), so each option is the bit of the objects it brings in.
    /// </summary>
    public enum ePresenteItemOptions
    {
        /// <summary>
        /// Worked values: kBentBeam is position 1, so this option is 1 &lt;&lt; 1 = 2; kPlate at 2
        /// gives 4, kGrating at 21 gives 2097152, and kFoldedElement at 25 gives 33554432.
        /// </summary>
        kItemQuantityOption = 1 << (int)eSteelObjects.kBentBeam,
        kItemMaterialOption = 1 << (int)eSteelObjects.kPlate,
        kItemAssemblyPosNum = 1 << (int)eSteelObjects.kBoltPattern,
        kRemoveItemDuplicate = 1 << (int)eSteelObjects.kBoltPatternOnSite,
        kVisibleProfileSurface = 1 << (int)eSteelObjects.kGrating,
        kSummationOption = 1 << (int)eSteelObjects.kFoldedElement,
        kUseExplodedBoltAssemblyOption = 1 << (int)eSteelObjects.kExplodedBolt,
        kUseSpecialBoltAssemblyExploding = 1 << (int)eSteelObjects.kMappingBolt
    };

    /// <summary>Prompt numbers (ErrorMessages) of the copy-template dialog.</summary>
    public enum DialogPromptId
    {
        kOkText = 27005,
        kCancelText = 27006,
        kCloneTemplateText = 27061,
        kAdvanceItemText = 27124,
        kUserItemText = 27125,
        kProjectItemText = 27126,
        kCloneDestSourceText = 27128
    };

    /// <summary>Prompt numbers (ErrorMessages) of the DSTV template texts.</summary>
    public enum ePromptId
    {
        kConnectedFolderZPart = 27186
    };
}
