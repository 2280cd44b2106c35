// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum ePatternArranger as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>How the holes of a pattern are arranged: 1 circular, 2 rectangular, 3 linear, 4 single hole.</summary>
    public enum ePatternArranger
    {
        kCircularArranger = 1,
        kRectangularArranger = 2,
        kHLinear = 3,
        kSingleHole = 4,
        ArrangeRectangular = 2,
        bPattDirectionX = 3,
        bPattDirectionXY = 2,
        CIRCULAR_ARRANGER = 1,
        eAllHoleAtOnce = 2,
        eCenterOrigin = 2,
        eCircular = 1,
        eCircularArranger = 1,
        eCircularArrg = 1,
        eHOLE_RECTANGULAR_ARRANGER = 2,
        eHPA_Rectangular = 2,
        EPA_RECTANGULAR = 2,
        eRectangleArranger = 2,
        eRECTANGULAR = 2,
        eRectangularArranger = 2,
        eRectangularArrg = 2,
        eRectangularHoleArranger = 2,
        eRectangularPatternArranger = 2,
        eRectArr2Pitch = 2,
        eRECTPATARNGR = 2,
        eSingleHole = 4,
        PATTERNARRANGER_RECTANGULAR = 2,
        RECTANGULAR = 2,
        RECTANGULAR_ARRANGER = 2,
        RectangularArranger = 2,
    }
}
