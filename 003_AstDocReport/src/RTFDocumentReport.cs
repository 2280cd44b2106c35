/*
 * Turns the XML reader made by DocumentReport.GetReport into an RTF file written through the RTF
 * engine. The constructor splits the target path into a folder and a file name. ParseXML then
 * reads the XML once, forward only: each Name element's text depth picks a heading style, and each
 * Paragraph element's status attribute picks a font, colour and spacing.
 * SupportMathMlAndGreekLetters must be set before ParseXML, because it decides both how paragraph
 * markup is read and whether Greek words are turned into RTF escapes. Picture paragraphs embed
 * image files from the report folder, and those files are deleted once the document is closed.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Data.Odbc;
using RTFENGINECOMLib;
using DSCROOTSCOMLib;
using DotNetRoots;

namespace AstDocReport
{
    //////////////////////////////////////////////////////////////////////////
    public class RTFDocumentReport
    {
        /// <summary>
        /// Read forward only by ParseXML and never rewound, so each instance can produce one
        /// document.
        /// </summary>
        private XmlReader m_textXML;
        private string m_sFilePath;
        private string m_sRTFName;
        private bool m_bSupportMathMlAndGreekLetters;

        //////////////////////////////////////////////////////////////////////////
        public RTFDocumentReport(XmlReader xml, string path)
        {
            m_textXML = xml;
            m_sFilePath = path;
            // The default is true; GenerateDetailedRTFReport overwrites it after construction with
            // m_bMakeGreekSubstitutions && m_bSupportMathMl.
            m_bSupportMathMlAndGreekLetters = true;

            // For example, "C:\\Reports\\joint.rtf" splits into "C:", "Reports" and "joint.rtf",
            // and the last piece becomes m_sRTFName.
            string[] sNames = m_sFilePath.Split('\\');

            // Split returns at least one element, so this branch always runs and the name is
            // always set.
            if (sNames.Length - 1 > -1)
            {
                m_sRTFName = sNames[sNames.Length - 1];
            }

            // Replace removes every occurrence of the name, so "C:\\Reports\\joint.rtf" leaves
            // "C:\\Reports\\" with its trailing separator. That separator lets m_sFilePath +
            // m_sRTFName and m_sFilePath + sPicName form full paths.
            m_sFilePath = m_sFilePath.Replace(m_sRTFName, "");
        }

        //////////////////////////////////////////////////////////////////////////
        public bool ParseXML()
        {
            // Without a reader, false is returned before the file is touched.
            if (m_textXML == null)
            {
                return false;
            }

            //Vars used by reading from xml
            uint blue = ColorToUInt(Color.Blue);
            // All colours are packed by ColorToUInt into the value the engine's colour calls take.
            uint black = ColorToUInt(Color.Black);
            uint red = ColorToUInt(Color.Red);
            uint green = ColorToUInt(Color.Green);
            uint orange = ColorToUInt(Color.Orange);
            //

            #region //delete the existing file first
            try
            {
                // File.Delete does not fail on a missing file, but any other failure, such as a
                // locked file, stops the whole report with false.
                System.IO.File.Delete(m_sFilePath + m_sRTFName);
            }
            catch (Exception)
            {
                return false;
            }
            #endregion
            #region //Opens document

            GrRtfDocumentEngine RTFDocEngine = new GrRtfDocumentEngineClass();

            // This value is used when the lookup below fails.
            ushort language = 1033;

            try
            {
                // When no row is found, GetUPSPrompt returns its "UPS PRP ..." fallback text,
                // which ushort.Parse rejects. A value over 65535 is also rejected, and both cases
                // fall back to the default.
                language = ushort.Parse(GetUPSPrompt(22912));
            }
            catch (Exception)
            {
                language = 1033;
            }

            Array ErrorCodes = Array.CreateInstance(typeof(uint), 1);
            ErrorCodes.SetValue(orange, 0);

            RTFDocEngine.OpenDocumentA(m_sFilePath + m_sRTFName, GrRtfEngineAccessModeConstants.grRtfEngineAccessModeCreateOrTruncateRead, language, (ushort)2052, (ushort)1081, GrRtfEngineLanguageIDTypeConstants.grRtfEngineLanguageIDTypeLatin, true, 0, null, 1, ErrorCodes);

            //set the default font
            RTFDocEngine.SetFontFormatD("Arial", 0, 20, black);
            #endregion

            // Image files that were embedded, each listed once, so they can be deleted after the
            // document is closed.
            ArrayList alImagesPath = new ArrayList();
            while (m_textXML.Read())
            {
                #region //Chapter,Section,Subsection preparations
                // The serializer writes report, chapter, section and subsection names as Name
                // elements. Read moves onto the element's text node, and that node's depth picks
                // the style: the report's own name is at depth 2, a chapter's at 3, a section's at
                // 4 and a subsection's at 5.
                if (m_textXML.Name == "Name")
                {

                    m_textXML.Read();

                    switch (m_textXML.Depth)
                    {
                        //Chapter
                        case 2:
                            {
                                //Prepare font
                                RTFDocEngine.SetBold(true);
                                RTFDocEngine.SetItalic(false);
                                RTFDocEngine.SetFontColor(black);
                                RTFDocEngine.SetFontSize(24);
                                RTFDocEngine.SetParagraphAlignment(GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeLeft);
                                RTFDocEngine.SetParagraphSpacing(300, 300, 300);

                                RTFDocEngine.WriteParagraph(m_textXML.Value, null, false);
                                // This steps onto </Name>, so the loop's own Read moves past it
                                // and the end tag is not handled as another Name.
                                m_textXML.Read();
                                break;
                            }

                        //Section
                        case 3:
                            {
                                //Prepare font
                                RTFDocEngine.SetBold(true);
                                RTFDocEngine.SetItalic(true);
                                RTFDocEngine.SetFontColor(black);
                                RTFDocEngine.SetFontSize(16);
                                RTFDocEngine.SetParagraphAlignment(GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeLeft);
                                RTFDocEngine.SetParagraphSpacing(200, 200, 200);

                                RTFDocEngine.WriteParagraph(m_textXML.Value, null, false);
                                m_textXML.Read();
                                break;
                            }

                        //Subsection
                        case 4:
                            {
                                //Prepare font
                                RTFDocEngine.SetBold(true);
                                RTFDocEngine.SetItalic(true);
                                RTFDocEngine.SetFontColor(blue);
                                RTFDocEngine.SetFontSize(11);
                                RTFDocEngine.SetParagraphAlignment(GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeCenter);
                                RTFDocEngine.SetParagraphSpacing(100, 100, 100);

                                RTFDocEngine.WriteParagraph(m_textXML.Value, null, false);
                                m_textXML.Read();
                                break;
                            }
                        case 5:
                            {
                                //Prepare font
                                RTFDocEngine.SetBold(false);
                                RTFDocEngine.SetItalic(false);
                                RTFDocEngine.SetFontColor(blue);
                                RTFDocEngine.SetFontSize(11);
                                RTFDocEngine.SetParagraphAlignment(GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeCenter);
                                RTFDocEngine.SetParagraphSpacing(0, 0, 0);

                                RTFDocEngine.WriteParagraph(m_textXML.Value, null, false);
                                m_textXML.Read();
                                break;
                            }
                    }
                    continue;
                }
                #endregion
                #region //Paragraph preparations
                // A Paragraph start tag carries the ParagraphStatus attribute, because
                // AddParagraph sets ParagraphStatusSpecified. Its numbers match the
                // ParagraphStatus enum, with 0 for kNone up to 5 for kPicture.
                if (m_textXML.Name == "Paragraph")
                {
                    //If has attributes
                    if (m_textXML.HasAttributes)
                    {
                        // A value that is not a number throws here; the exception is not caught in
                        // this method, and GenerateDetailedRTFReport catches it and returns false.
                        int nParNr = Int32.Parse(m_textXML.GetAttribute(0));

                        //First set standard font
                        RTFDocEngine.SetBold(false);
                        RTFDocEngine.SetItalic(false);
                        RTFDocEngine.SetFontColor(black);
                        RTFDocEngine.SetFontSize(11);
                        // The base style is reset before every status, so settings from the
                        // previous paragraph never carry over; each case only overrides what it
                        // changes.
                        RTFDocEngine.SetParagraphAlignment(GrRtfEngineAlignTypeConstants.grRtfEngineAlignTypeCenter);
                        RTFDocEngine.SetParagraphSpacing(0, 0, 0);

                        switch (nParNr)
                        {
                            //kNone
                            case 0: { break; }

                            //Correct
                            case 1:
                                {
                                    RTFDocEngine.SetBold(true);
                                    RTFDocEngine.SetItalic(true);
                                    RTFDocEngine.SetFontColor(green);
                                    RTFDocEngine.SetParagraphSpacing(0, 100, 0);
                                    break;
                                }

                            //Error
                            case 2:
                                {
                                    RTFDocEngine.SetBold(true);
                                    RTFDocEngine.SetItalic(true);
                                    RTFDocEngine.SetFontColor(red);
                                    RTFDocEngine.SetParagraphSpacing(0, 100, 0);
                                    break;
                                }

                            //Warning
                            case 3:
                                {
                                    RTFDocEngine.SetBold(true);
                                    RTFDocEngine.SetItalic(true);
                                    RTFDocEngine.SetFontColor(orange);
                                    RTFDocEngine.SetParagraphSpacing(0, 100, 0);
                                    break;
                                }

                            //kNoneBold
                            case 4: 
                                { 
                                    RTFDocEngine.SetBold(true);
                                    RTFDocEngine.SetItalic(false);
                                    break; 
                                }

                            //kPicture
                            case 5:
                                {

                                    // For a picture, DocumentReport has already unescaped the text
                                    // into real MathMl and img elements. The first attribute of
                                    // the last node that has attributes (here src) becomes
                                    // sPicName. Without MathMl support the markup stays plain
                                    // text, sPicName stays empty and nothing is written.
                                    string sPicName = "";
                                    m_textXML.Read();
                                    while ((m_textXML.Name != "Paragraph"))
                                    {
                                        if (m_textXML.HasAttributes)
                                        {
                                            sPicName = m_textXML.GetAttribute(0);
                                        }
                                        m_textXML.Read();
                                    }
                                    if (sPicName != "")
                                    {
                                        GrRTFEngineImageDimensions imgDim5 = new GrRTFEngineImageDimensions();                                        

                                        RTFDocEngine.WriteImageS(m_sFilePath + sPicName, GrRtfEngineImageFormatConstants.grRtfEngineImageTypePictBitmap, ref imgDim5, 0.0);
                                        RTFDocEngine.WriteParagraph(" ", null, true);

                                        if (!alImagesPath.Contains(m_sFilePath + sPicName))
                                        {
                                            alImagesPath.Add(m_sFilePath + sPicName);
                                        }
                                    }
                                    // The inner loop stopped on </Paragraph>, and continue lets
                                    // the outer Read step past it.
                                    continue;
                                }
                        } // switch end
                    }
                    
                    // Moves from the start tag to its first child, which is either text or the
                    // first markup element.
                    m_textXML.Read();
                    
                    // With support on, each text node is written separately so sub and sup
                    // elements can lower or raise it. With support off, all node values are joined
                    // and written as one paragraph.
                    if (m_bSupportMathMlAndGreekLetters)
                    {
                        string sTemp;
                        ushort nSub = 0;
                        while (m_textXML.Name != "Paragraph" && !m_textXML.EOF)
                        {
                            if (m_textXML.NodeType == XmlNodeType.Element)
                            {
                                // The mark applies only to the next non-empty text node and is
                                // then cleared. For example, "f<sub>y</sub>" writes "f" as text
                                // and "y" as a subscript.
                                if (m_textXML.Name == "sub") { nSub = 1; }
                                else if (m_textXML.Name == "sup") { nSub = 2; }
                            }

                            // Element and end nodes have an empty Value and are skipped. Only
                            // trailing spaces are trimmed, so leading spaces stay.
                            string sTempString = m_textXML.Value.TrimEnd(' ');
                            if (sTempString != "")
                            {
                                sTemp = sTempString;
                                MakeSubstitutions(ref sTemp);
                                switch (nSub)
                                {
                                    case 0: RTFDocEngine.WriteText(sTemp, null, false); break;
                                    case 1: RTFDocEngine.WriteSymbolText(" ", "", sTemp, ""); break;
                                    case 2: RTFDocEngine.WriteSymbolText(" ", "", "", sTemp); break;
                                }
                                nSub = 0;
                            }
                            m_textXML.Read();
                        }
                        RTFDocEngine.WriteParagraph(" ", null, true);
                    }
                    else
                    {
                        string sTemp;
                        sTemp = "";
                        while (m_textXML.Name != "Paragraph" && !m_textXML.EOF)
                        {
                            sTemp += m_textXML.Value.TrimEnd(' ');
                            m_textXML.Read();
                        }
                        MakeSubstitutions(ref sTemp);
                        RTFDocEngine.WriteParagraph(sTemp, null, true);
                    }
                    #endregion
                }
            }

            #region //Close document
            // The images are deleted only after the document is closed. A failing delete throws
            // out of this method.
            RTFDocEngine.CloseDocument(false);
            for (int i = 0; i < alImagesPath.Count; i++)
            {
                File.Delete(alImagesPath[i].ToString());
            }
            #endregion
            return true;
        }

        //////////////////////////////////////////////////////////////////////////
        private uint ColorToUInt(System.Drawing.Color color)
        {
            // The colour is packed with alpha in the top byte, blue in bits 16 to 23, green in
            // bits 8 to 15 and red in the low byte. For example, Color.Red (A 255, R 255, G 0, B
            // 0) gives 0xFF0000FF, which is 4278190335.
            return uint.Parse(((uint)(color.A << 24) | (uint)(color.R) | (uint)(((ushort)(color.G)) << 8) | (uint)(((ushort)(color.B)) << 16)).ToString());
        }

        //////////////////////////////////////////////////////////////////////////
        private void MakeSubstitutions(ref string str)
        {
            str = str.Replace("≤", "\\u8804\\ ");
            str = str.Replace("²", "\\u178\\ ");
            str = str.Replace("³", "\\u179\\ ");
            str = str.Replace("°", "\\u176\\ ");

            // The matches are case-sensitive substrings, so "Phi" and "PHI" give different
            // letters, and any longer word that contains one of these spellings is rewritten too.
            if (m_bSupportMathMlAndGreekLetters)
            {
                str = str.Replace("alpha", "\\u945\\ ");
                str = str.Replace("beta", "\\u946\\ ");
                str = str.Replace("gamma", "\\u947\\ ");
                str = str.Replace("delta", "\\u948\\ ");
                str = str.Replace("epsilon", "\\u949\\ ");
                str = str.Replace("Phi", "\\u966\\ ");
                str = str.Replace("PHI", "\\u934\\ ");
                str = str.Replace("omega", "\\u969\\ ");
                str = str.Replace("rho", "\\u961\\ ");
                str = str.Replace("tau", "\\u964\\ ");
                str = str.Replace("PI", "\\u960\\ ");
                str = str.Replace("SUM", "\\u931\\ ");
                str = str.Replace("sigma", "\\u963\\ ");
                str = str.Replace("miu", "\\u956\\ ");
                str = str.Replace("Zxi", "\\u967\\ ");
            }
        }

        //////////////////////////////////////////////////////////////////////////
        private static String GetUPSPrompt(long nKey)
        {
            string cmdText;
            // This text is returned unchanged when no row matches or the query fails.
            string sPrompt = "UPS PRP " + nKey;
            string TABLE_NAME = "ErrorMessages";
            using (OdbcConnection conn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eDSNerrorMessages)))
            {
                // The key is numeric, so it is placed unquoted in the SQL. If several rows match,
                // the last one read wins.
                cmdText = "SELECT " + TABLE_NAME + ".ErrorText FROM " + TABLE_NAME + " WHERE " + TABLE_NAME + ".ErrorNumber = " + nKey + " AND " + TABLE_NAME + ".ErrorClass = 'UPS' AND " + TABLE_NAME + ".ErrorType = 'PRP'";
                try
                {
                    OdbcCommand ToleranceCmd = new OdbcCommand(cmdText, conn);
                    conn.Open();
                    OdbcDataReader ErrMsgReader = ToleranceCmd.ExecuteReader();
                    while (ErrMsgReader.Read())
                    {
                        sPrompt = ErrMsgReader.GetString(0);
                    }

                    ErrMsgReader.Close();
                }
                catch (Exception) { }
            }

            return sPrompt;
        }
        /// <summary>
        /// Set this before ParseXML, because both the paragraph loop and MakeSubstitutions read it.
        /// </summary>
        public bool SupportMathMlAndGreekLetters
        {
            get { return m_bSupportMathMlAndGreekLetters; }
            set { m_bSupportMathMlAndGreekLetters = value; }
        }
    }
}
