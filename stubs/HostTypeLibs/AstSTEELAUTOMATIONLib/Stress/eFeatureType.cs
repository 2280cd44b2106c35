// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eFeatureType, the
// kind of a beam feature, as the design modules test a beam's features for its shortening. Values
// follow the feature classes of eClassType.
namespace AstSTEELAUTOMATIONLib
{
    public enum eFeatureType
    {
        FeatureType_BeamShortening = 710,
        efcBeamShortening = 710,
    }
}
