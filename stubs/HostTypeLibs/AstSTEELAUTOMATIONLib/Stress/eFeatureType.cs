// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eFeatureType, the
// kind of a beam feature, as the design modules test a beam's features for its shortening (the code
// also compares the number itself: 206 is a beam shortening), and a feature's kind as they read it.
namespace AstSTEELAUTOMATIONLib
{
    public enum eFeatureType
    {
        FeatureType_BeamShortening = 206,
        efcBeamShortening = 206,
    }

    public abstract partial class FeatureClass
    {
        /// <summary>The feature's kind. A beam's features array hands out its items dynamically, so the
        /// design modules' comparisons with eFeatureType bind to this member.</summary>
        public new eFeatureType Type
        {
            get { return this is BeamShorteningClass ? eFeatureType.FeatureType_BeamShortening : default(eFeatureType); }
        }
    }
}
