// Stand-in for the host's RTF engine type library (RTFENGINECOMLib): the document engine. It keeps
// the text, character and paragraph formats it is given and writes them as an RTF file when the
// document is closed (the font and colour tables go first, so the body waits until then).
// Colours come packed as A<<24 | B<<16 | G<<8 | R. Font sizes are in points, spacing in twips.
// Text may hold RTF control words already (the callers write "\u8804\ " for symbols), so a
// backslash is kept; braces and characters past ASCII are escaped, line ends pass (RTF ignores them).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;

namespace RTFENGINECOMLib
{
    public partial class GrRtfDocumentEngineClass : GrRtfDocumentEngine
    {
        private string m_sFileName;
        private string m_sHeader;
        private bool m_bUnicode;
        private readonly List<string> m_Fonts = new List<string>();
        private readonly List<uint> m_Colors = new List<uint>();
        private readonly StringBuilder m_Body = new StringBuilder();
        private bool m_bParagraphOpen;

        private int m_nFont;
        private int m_nSize = 11;
        private int m_nColor;
        private bool m_bBold;
        private bool m_bItalic;
        private GrRtfEngineAlignTypeConstants m_eAlign;
        private int m_nBefore, m_nAfter, m_nLine;

        public void OpenDocumentA(string sFileName, GrRtfEngineAccessModeConstants eAccessMode, ushort nLanguage, ushort nFarEastLanguage, ushort nComplexScriptLanguage, GrRtfEngineLanguageIDTypeConstants eLanguageType, bool bUnicode, int nCodePage, object vReserved, int nColors, Array aColors)
        {
            m_sFileName = sFileName;
            m_bUnicode = bUnicode;
            m_sHeader = "\\rtf1\\ansi" + (nCodePage != 0 ? "\\ansicpg" + nCodePage : "") + "\\deff0\\deflang" + nLanguage + "\\deflangfe" + nFarEastLanguage + "\\adeflang" + nComplexScriptLanguage;
            for (int i = 0; i < nColors; i++)
                ColorIndex((uint)aColors.GetValue(i));
            // Create or truncate now, as the access mode says; the content is written on close.
            File.WriteAllText(sFileName, "");
        }

        public void SetFontFormatD(string sFontName, int nCharSet, int nSize, uint nColor)
        {
            m_nFont = FontIndex(sFontName, nCharSet);
            m_nSize = nSize;
            m_nColor = ColorIndex(nColor);
        }

        public void SetBold(bool bBold) { m_bBold = bBold; }

        public void SetItalic(bool bItalic) { m_bItalic = bItalic; }

        public void SetFontColor(uint nColor) { m_nColor = ColorIndex(nColor); }

        public void SetFontSize(int nSize) { m_nSize = nSize; }

        public void SetParagraphAlignment(GrRtfEngineAlignTypeConstants eAlign) { m_eAlign = eAlign; }

        public void SetParagraphSpacing(int nBefore, int nAfter, int nLine)
        {
            m_nBefore = nBefore;
            m_nAfter = nAfter;
            m_nLine = nLine;
        }

        /// <summary>Writes a whole paragraph; with bAppend the text ends the paragraph in progress
        /// (text, symbols or a picture written before), otherwise it starts a new one.</summary>
        public void WriteParagraph(string sText, object vReserved, bool bAppend)
        {
            if (!bAppend)
                EndParagraph();
            WriteText(sText, vReserved, true);
        }

        /// <summary>Adds text to the paragraph in progress, ending it when asked.</summary>
        public void WriteText(string sText, object vReserved, bool bEndParagraph)
        {
            BeginParagraph();
            m_Body.Append("{" + CharacterFormat(m_nFont) + " " + Escape(sText) + "}");
            if (bEndParagraph)
                EndParagraph();
        }

        /// <summary>Adds text followed by a subscript and a superscript (empty ones are left out).</summary>
        public void WriteSymbolText(string sText, string sFontName, string sSubscript, string sSuperscript)
        {
            BeginParagraph();
            string sFormat = CharacterFormat(string.IsNullOrEmpty(sFontName) ? m_nFont : FontIndex(sFontName, 0));
            m_Body.Append("{" + sFormat + " " + Escape(sText));
            if (!string.IsNullOrEmpty(sSubscript))
                m_Body.Append("{\\sub " + Escape(sSubscript) + "}");
            if (!string.IsNullOrEmpty(sSuperscript))
                m_Body.Append("{\\super " + Escape(sSuperscript) + "}");
            m_Body.Append("}");
        }

        /// <summary>Embeds a picture file as a device-independent bitmap at its own size.</summary>
        public void WriteImageS(string sFileName, GrRtfEngineImageFormatConstants eFormat, ref GrRTFEngineImageDimensions dimensions, double dScale)
        {
            byte[] dib;
            int nWidth, nHeight;
            using (Bitmap bitmap = new Bitmap(new MemoryStream(File.ReadAllBytes(sFileName))))
            using (MemoryStream bmp = new MemoryStream())
            {
                nWidth = bitmap.Width;
                nHeight = bitmap.Height;
                bitmap.Save(bmp, ImageFormat.Bmp);
                // A DIB is the BMP file without its 14-byte file header.
                dib = new byte[bmp.Length - 14];
                Array.Copy(bmp.ToArray(), 14, dib, 0, dib.Length);
            }
            BeginParagraph();
            m_Body.Append("{\\pict\\dibitmap0\\picw" + nWidth + "\\pich" + nHeight + "\\picwgoal" + nWidth * 15 + "\\pichgoal" + nHeight * 15 + "\n");
            for (int i = 0; i < dib.Length; i++)
                m_Body.Append(i % 64 == 63 ? dib[i].ToString("x2") + "\n" : dib[i].ToString("x2"));
            m_Body.Append("}");
        }

        /// <summary>Writes the file. There is no viewer here, so nothing is shown.</summary>
        public void CloseDocument(bool bShow)
        {
            EndParagraph();
            StringBuilder rtf = new StringBuilder("{" + m_sHeader + "\n{\\fonttbl");
            for (int i = 0; i < m_Fonts.Count; i++)
                rtf.Append("{\\f" + i + m_Fonts[i] + ";}");
            rtf.Append("}\n{\\colortbl;");
            foreach (uint nColor in m_Colors)
                rtf.Append("\\red" + (nColor & 0xFF) + "\\green" + ((nColor >> 8) & 0xFF) + "\\blue" + ((nColor >> 16) & 0xFF) + ";");
            rtf.Append("}\n" + (m_bUnicode ? "\\uc1\n" : "") + m_Body + "}\n");
            File.WriteAllText(m_sFileName, rtf.ToString(), Encoding.ASCII);
        }

        private void BeginParagraph()
        {
            if (m_bParagraphOpen)
                return;
            m_Body.Append("\\pard" + (m_eAlign == GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeCenter ? "\\qc" : "\\ql") + "\\sb" + m_nBefore + "\\sa" + m_nAfter + (m_nLine > 0 ? "\\sl" + m_nLine + "\\slmult0" : "") + " ");
            m_bParagraphOpen = true;
        }

        private void EndParagraph()
        {
            if (!m_bParagraphOpen)
                return;
            m_Body.Append("\\par\n");
            m_bParagraphOpen = false;
        }

        private string CharacterFormat(int nFont)
        {
            return "\\f" + nFont + "\\fs" + m_nSize * 2 + (m_bBold ? "\\b" : "") + (m_bItalic ? "\\i" : "") + "\\cf" + m_nColor;
        }

        private int FontIndex(string sFontName, int nCharSet)
        {
            string sEntry = "\\fcharset" + nCharSet + " " + sFontName;
            if (!m_Fonts.Contains(sEntry))
                m_Fonts.Add(sEntry);
            return m_Fonts.IndexOf(sEntry);
        }

        /// <summary>Index in the colour table; entry 0 is the automatic colour, so tables start at 1.</summary>
        private int ColorIndex(uint nColor)
        {
            uint nRgb = nColor & 0xFFFFFF;
            if (!m_Colors.Contains(nRgb))
                m_Colors.Add(nRgb);
            return m_Colors.IndexOf(nRgb) + 1;
        }

        private string Escape(string sText)
        {
            StringBuilder escaped = new StringBuilder();
            foreach (char c in sText)
            {
                if (c == '{' || c == '}')
                    escaped.Append('\\').Append(c);
                else if (c > 127)
                    escaped.Append(m_bUnicode ? "\\u" + (short)c + "?" : "?");
                else
                    escaped.Append(c);
            }
            return escaped.ToString();
        }
    }
}
