// Stand-in for the host's RTF engine type library (RTFENGINECOMLib): the document engine interface.
using System;

namespace RTFENGINECOMLib
{
    public partial interface GrRtfDocumentEngine
    {
        void OpenDocumentA(string sFileName, GrRtfEngineAccessModeConstants eAccessMode, ushort nLanguage, ushort nFarEastLanguage, ushort nComplexScriptLanguage, GrRtfEngineLanguageIDTypeConstants eLanguageType, bool bUnicode, int nCodePage, object vReserved, int nColors, Array aColors);
        void SetFontFormatD(string sFontName, int nCharSet, int nSize, uint nColor);
        void SetBold(bool bBold);
        void SetItalic(bool bItalic);
        void SetFontColor(uint nColor);
        void SetFontSize(int nSize);
        void SetParagraphAlignment(GrRtfEngineAlignTypeConstants eAlign);
        void SetParagraphSpacing(int nBefore, int nAfter, int nLine);
        void WriteParagraph(string sText, object vReserved, bool bAppend);
        void WriteText(string sText, object vReserved, bool bEndParagraph);
        void WriteSymbolText(string sText, string sFontName, string sSubscript, string sSuperscript);
        void WriteImageS(string sFileName, GrRtfEngineImageFormatConstants eFormat, ref GrRTFEngineImageDimensions dimensions, double dScale);
        void CloseDocument(bool bShow);
    }
}
