/*
 * Enumerates the kinds a BomLogicGroup is constructed with: the top group, category groups per
 * object kind with and without summary, assembly and main-part groups, and detail-drawing groups.
 * Values follow declaration order from 0, so kTopGroup is 0 and kAssembly 11; inserting a member
 * shifts every later value.
 */
using DSCROOTSCOMLib;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace TorviTo
{
    public enum LogicGroupType
    {
        kTopGroup,
        kCategAll,
        kCategAllBeams,
        kCategAllBentBeams,
        kCategAllCompoundBeams,
        kCategAllPlates,
        kCategAllFoldedElements,
        kCategAllGratings,
        kCategAllBolts,
        kCategAllArticles,
        kCategAllConnectorPatterns,
        kAssembly,
        kMainPart,
        kCategAllWithSummaryBeams,
        kCategAllWithSummaryBentBeams,
        kCategAllWithSummaryCompoundBeams,
        kCategAllWithSummaryPlates,
        kCategAllWithSummaryGratings,
        kCategAllWithSummaryBolts,
        kCategAllWithSummaryArticles,
        kCategAllWithSummaryConnectors,
        kCategAllWithSummaryDstv,
        kCategAllWithSummaryDstvBeam,
        kCategAllWithSummaryDstvPlate,
        kCategAllWithSummaryDstvGrating,
        kCategCompoundBeam,
        kCategDetailDrawing,
        kCategDetailDrawingsForObject,
        kCategDetailDrawingWithMGroup,
        kCategDetailDrawingWithSections,
        kCategAllDetails,
        kCategAllObjectsCustom
    };
}
