// Stand-in for the host's RTF engine type library (RTFENGINECOMLib): its constants, with the
// members the callers use.
namespace RTFENGINECOMLib
{
    public enum GrRtfEngineAccessModeConstants
    {
        grRtfEngineAccessModeCreateOrTruncateRead = 0,
    }

    public enum GrRtfEngineLanguageIDTypeConstants
    {
        grRtfEngineLanguageIDTypeLatin = 0,
    }

    public enum GrRtfEngineAlignTypeConstants
    {
        grRtfEngineAlignTypeLeft = 0,
        grRtfEngineAlignTypeCenter = 1,
    }

    public enum GrRtfEngineImageFormatConstants
    {
        grRtfEngineImageTypePictBitmap = 0,
    }

    /// <summary>Size of a picture in the document; left empty, a picture keeps its own size.</summary>
    public partial struct GrRTFEngineImageDimensions
    {
    }
}
