/*
 * Declares the string constants of the static partial class BomDbAccess, whose other members, such
 * as getPrompt, are used by the forms beside it. Each value is the literal text of an XML element,
 * a template node or attribute, a token marker, a folder or a file name, so the code that writes a
 * name and the code that reads it agree only while both use the same constant. Being const, every
 * value is built into each assembly that refers to it, so after changing one those assemblies must
 * be rebuilt too.
 */
namespace TorviTo
{
    /// <summary>
    /// Names shared by the process XML writers, the report templates and the update request
    /// (BomTemplate.getUpdReqToken), and the paths and files of the reports.
    /// </summary>
    public static partial class BomDbAccess
    {
        // Element names of the item rows the report writers emit (BomLogicItem*.cs).
        public const string kIAngleX1 = "IAngleX1";
        public const string kIAngleX2 = "IAngleX2";
        public const string kIAngleY1 = "IAngleY1";
        public const string kIAngleY2 = "IAngleY2";
        public const string kIAnnotation = "IAnnotation";
        public const string kIArea1 = "IArea1";
        public const string kIArea2 = "IArea2";
        public const string kIB = "IB";
        public const string kIBevelledNote = "IBevelledNote";
        public const string kIC = "IC";
        public const string kIClass = "IClass";
        public const string kICoating = "ICoating";
        public const string kICoatingInside = "ICoatingInside";
        public const string kICoatingOutside = "ICoatingOutside";
        public const string kICommodity = "ICommodity";
        /// <summary>
        /// The constant name is shorter than its value: the element written and read is
        /// IContourLength, so a search of the output must look for that text, not IContour.
        /// </summary>
        public const string kIContour = "IContourLength";
        /// <summary>
        /// Four values here begin with ID (ID, IDStV, IDenotation, IDiameter), so only an exact,
        /// case-sensitive comparison picks out this one; a prefix test on ID matches all four.
        /// </summary>
        public const string kID = "ID";
        public const string kIDStV = "IDStV";
        public const string kIDenotation = "IDenotation";
        public const string kIDiameter = "IDiameter";
        public const string kIE = "IE";
        public const string kIElementID = "IElementID";
        public const string kIExactWeight = "IExactWeight";
        /// <summary>
        /// The numbered names are separate constants, not built from a base name and an index, so
        /// code that goes through all of them needs its own list of these constants.
        /// </summary>
        public const string kIExternal1 = "IExternal1";
        public const string kIExternal2 = "IExternal2";
        public const string kIExternal3 = "IExternal3";
        public const string kIExternal4 = "IExternal4";
        public const string kIGlobalExactWeight = "IGlobalExactWeight";
        public const string kIGlobalPaint = "IGlobalPaint";
        public const string kIGlobalQuantity = "IGlobalQuantity";
        public const string kIGlobalWeight = "IGlobalWeight";
        public const string kILength = "ILength";
        public const string kIMAAmount = "IMAAmount";
        public const string kIMAMainAmount = "IMAMainAmount";
        public const string kIMAssembly = "IMAssembly";
        public const string kIMAttachedParts = "IMAttachedParts";
        public const string kIMName = "IMName";
        public const string kIMNote = "IMNote";
        public const string kIMNum = "IMNum";
        public const string kIMNumConnOnSite = "IMNumConnOnSite";
        public const string kIMQuantity = "IMQuantity";
        public const string kIMTotalAmount = "IMTotalAmount";
        public const string kIMUnitAmount = "IMUnitAmount";
        public const string kIMainPartNum = "IMainPartNum";
        public const string kIMaterial = "IMaterial";
        public const string kIName = "IName";
        public const string kINum = "INum";
        public const string kIPNum = "IPNum";
        public const string kIPaint = "IPaint";
        public const string kIPaintMetre = "IPaintMetre";
        public const string kIQuantity = "IQuantity";
        public const string kIRadius = "IRadius";
        public const string kIRole = "IRole";
        public const string kISawLength = "ISawLength";
        public const string kISet = "ISet";
        public const string kIStandard = "IStandard";
        public const string kISysLength = "ISysLength";
        public const string kIThick = "IThick";
        public const string kITotalPaint = "ITotalPaint";
        public const string kITotalWeight = "ITotalWeight";
        public const string kIUserAttr1 = "IUserAttr1";
        /// <summary>
        /// As in every group of this class, the constants run in ordinal order of their names, so
        /// 10 sorts between 1 and 2; a new name keeps its sorted place, which also makes a
        /// duplicate easy to spot.
        /// </summary>
        public const string kIUserAttr10 = "IUserAttr10";
        public const string kIUserAttr2 = "IUserAttr2";
        public const string kIUserAttr3 = "IUserAttr3";
        public const string kIUserAttr4 = "IUserAttr4";
        public const string kIUserAttr5 = "IUserAttr5";
        public const string kIUserAttr6 = "IUserAttr6";
        public const string kIUserAttr7 = "IUserAttr7";
        public const string kIUserAttr8 = "IUserAttr8";
        public const string kIUserAttr9 = "IUserAttr9";
        public const string kIWeight = "IWeight";
        public const string kIWeightMetre = "IWeightMetre";
        public const string kIWidth = "IWidth";

        // Element names of the main-part and group rows.
        public const string kMAAmount = "MAAmount";
        public const string kMAExactWeight = "MAExactWeight";
        public const string kMAMainAmount = "MAMainAmount";
        public const string kMAPaint = "MAPaint";
        public const string kMAWeight = "MAWeight";
        public const string kMAssembly = "MAssembly";
        public const string kMAttachedParts = "MAttachedParts";
        public const string kMGroup = "MGroup";
        public const string kMName = "MName";
        public const string kMNote = "MNote";
        public const string kMNum = "MNum";
        public const string kMQuantity = "MQuantity";
        public const string kMTotalAmount = "MTotalAmount";
        public const string kMTotalExactWeight = "MTotalExactWeight";
        public const string kMTotalPaint = "MTotalPaint";
        public const string kMTotalWeight = "MTotalWeight";
        public const string kMUnitAmount = "MUnitAmount";
        public const string kMUnitExactWeight = "MUnitExactWeight";
        public const string kMUnitPaint = "MUnitPaint";
        public const string kMUnitWeight = "MUnitWeight";
        public const string kMX = "MX";
        public const string kMY = "MY";
        public const string kMZ = "MZ";
        /// <summary>
        /// MainAmount sorts after MZ because in ordinal order lower-case letters follow all
        /// capitals; kMAMainAmount is this value with MA in front, so the two are distinct fields.
        /// </summary>
        public const string kMainAmount = "MainAmount";

        // Element names of the summary rows and the header amounts.
        public const string kAmount = "Amount";
        public const string kSArea = "SArea";
        public const string kSLength = "SLength";
        public const string kSSawLength = "SSawLength";

        // Element names of the drawing rows (BomLogicGroupDetailDrawing, BomLogicItemDetail).
        public const string kDDetailChangedOn = "DDetailChangedOn";
        /// <summary>
        /// The detail rows use the singular MP and SP, the drawing rows the plural DDrawingMPs and
        /// DDrawingSPs, and the exact spelling must match the element.
        /// </summary>
        public const string kDDetailMP = "DDetailMP";
        public const string kDDetailSP = "DDetailSP";
        public const string kDDetailScale = "DDetailScale";
        public const string kDDetailStatus = "DDetailStatus";
        public const string kDDetailStyle = "DDetailStyle";
        public const string kDDetailTitle = "DDetailTitle";
        public const string kDDetailType = "DDetailType";
        public const string kDDetailedObject = "DDetailedObject";
        public const string kDDetailedObjectType = "DDetailedObjectType";
        public const string kDDrawingDate = "DDrawingDate";
        public const string kDDrawingIssueDate = "DDrawingIssueDate";
        public const string kDDrawingMPs = "DDrawingMPs";
        public const string kDDrawingName = "DDrawingName";
        public const string kDDrawingNumber = "DDrawingNumber";
        public const string kDDrawingPath = "DDrawingPath";
        public const string kDDrawingSPs = "DDrawingSPs";
        public const string kDDrawingType = "DDrawingType";
        public const string kDDrawingUpdateStatus = "DDrawingUpdateStatus";
        public const string kDDwgList = "DDwgList";
        public const string kDProcessName = "DProcessName";
        public const string kDPrototypeName = "DPrototypeName";
        public const string kDRevisionAuthor = "DRevisionAuthor";
        public const string kDRevisionDate = "DRevisionDate";
        public const string kDRevisionDescription = "DRevisionDescription";
        public const string kDRevisionMark = "DRevisionMark";

        // Node names of the ReportType block of a template definition.
        public const string kKeyNode = "Key";
        /// <summary>
        /// XML names are case-sensitive, so this attribute matches only when spelled name in lower
        /// case; Name or NAME on a node would not be found.
        /// </summary>
        public const string kNameAttribute = "name";
        public const string kObjectNamesNode = "ObjectNames";
        public const string kObjectNode = "Object";
        /// <summary>
        /// The value is ReportTemplateType, which the constant name does not spell out, so compare
        /// against the value.
        /// </summary>
        public const string kReportTypeType = "ReportTemplateType";
        public const string kStartLevelNode = "StartLevel";
        public const string kSumBeamNode = "SumBeam";
        public const string kSumGratingNode = "SumGrating";
        public const string kSumPlateNode = "SumPlate";
        public const string kTagNode = "Tag";
        public const string kVisibleItemsNode = "VisibleItems";
        public const string kXSLNode = "XSL";

        // Field of the used object ids, tokens in template texts ("_ name _") and the mapping-key marker written for "#".
        public const string kEndToken = "_";
        /// <summary>
        /// Start and end markers are the same character, so the token for kIName reads _IName_;
        /// changing only one of the two makes the markers differ and existing tokens no longer
        /// match.
        /// </summary>
        public const string kStartToken = "_";
        public const string kUpdReqUsedIds = "UpdReqUsedIds";
        public const string kXXXTemplateMappingKey = "XXX";

        // Folders below the model folder and names of the exported files.
        public const string kBOMDirectory = "BOM";
        /// <summary>
        /// Folder names hold no separator: Path.Combine of a model folder and kBOMDirectory gives
        /// that folder followed by \BOM on Windows, and the same holds for kExtractsDirectory.
        /// </summary>
        public const string kExtractsDirectory = "Extracts";
        public const string kHtmlExport = "HtmlExport";
        public const string kTextExport = "TextExport";
        /// <summary>
        /// Both extensions carry their leading dot, so they are appended as they are: the base name
        /// Report plus kTextExtension gives Report.txt, and plus kXlsExtension gives Report.xls.
        /// </summary>
        public const string kTextExtension = ".txt";
        public const string kXlsExport = "XlsExport";
        public const string kXlsExtension = ".xls";

        // Calculated fields of the saw-cut pictures.
        public const string kSawCutFlange = "SawCutFlange";
        public const string kSawCutWeb = "SawCutWeb";
    }
}
