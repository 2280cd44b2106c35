namespace AstDocReport {
    using System.Xml.Serialization;
    using System;   

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class DocumentReport {        
        
        private string nameField;
        
        private DocumentChapter[] chapterField;

        public bool m_bSupportMathMl;

        public bool m_bMakeGreekSubstitutions;
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Chapter")]
        public DocumentChapter[] Chapter {
            get {
                return this.chapterField;
            }
            set {
                this.chapterField = value;
            }
        }
        /// <summary>
        /// Add a chapter by giving its name. Return true if the chapter was being added
        /// </summary>
        /// <param name="ChapterName"></param>
        /// <returns></returns>
        public bool AddChapter(string ChapterName)
        {
            bool bStatement = true;

            DocumentChapter oCurrentChapter = new DocumentChapter();
            oCurrentChapter.Name = ChapterName;
            
            if (chapterField == null)
            {
                chapterField = new DocumentChapter[0];
            }
            
            Array.Resize(ref chapterField, Chapter.Length + 1);

            Chapter[Chapter.Length - 1] = oCurrentChapter;

            return bStatement;
        }
        /// <summary>
        /// Add a section to the current chapter. Return true if the section was being added
        /// </summary>
        /// <param name="SectionName"></param>
        /// <returns></returns>
        public bool AddSection(string SectionName)
        {
            bool bStatement = false;

            if (CurrentChapter != null)
            {
                bStatement = CurrentChapter.AddSection(SectionName);
            }

            return bStatement;
	    }
        /// <summary>
        /// Add a subsection for the current section. Return true if the subsection was being added
        /// </summary>
        /// <param name="SectionName"></param>
        /// <returns></returns>
        public bool AddSubSection(string SectionName)
        {
            bool bStatement = false ;

            if(CurrentSection != null)
            {
                bStatement = CurrentSection.AddSubSection(SectionName);              
            }          

            return bStatement;
        }
        public bool AddParagraph(string txt)
        {
            bool bStatement = false;

            if (CurrentSubSection != null)
            {
                bStatement = CurrentSubSection.AddParagraph(txt, ParagraphStatus.kNone);
            }
            else if (CurrentSection != null)
            {
                bStatement = CurrentSection.AddParagraph(txt, ParagraphStatus.kNone);
            }

            return bStatement;
        }     
        public bool AddParagraph(string txt, ParagraphStatus status)
        {
            bool bStatement = false;
            if (CurrentSubSection != null)
            {
                bStatement = CurrentSubSection.AddParagraph(txt, status);
            }
            else if (CurrentSection != null)
            {
                bStatement = CurrentSection.AddParagraph(txt, status);
            }
            return bStatement;
        }        

        //serializes object and returns an XmlReader
        private System.Xml.XmlReader GetReport()
        {
            System.Xml.Serialization.XmlSerializer x1 = new System.Xml.Serialization.XmlSerializer(typeof(DocumentReport));

            //serialize to a memory Stream
            System.IO.MemoryStream Stream1 = new System.IO.MemoryStream();
            x1.Serialize(Stream1, this);

            if (m_bSupportMathMl)
            {
                System.IO.MemoryStream Stream2;

                //modify from Stream1 to Stream2
                MakeSubstitutions(Stream1, out Stream2);

                Stream2.Position = 0;
                return System.Xml.XmlReader.Create(Stream2);
            }
            else
            {
                Stream1.Position = 0;
                return System.Xml.XmlReader.Create(Stream1);
            }
        }

        private void MakeSubstitutions(System.IO.MemoryStream strIn, out System.IO.MemoryStream strOut)
        {
            byte[] buff = strIn.GetBuffer();
            string sBufferInString = System.Text.Encoding.UTF8.GetString(buff);
            sBufferInString = sBufferInString.Replace("&lt;", "<");
            sBufferInString = sBufferInString.Replace("&gt;", ">");            

            sBufferInString = sBufferInString.Replace(@"\<", "&lt;");
            sBufferInString = sBufferInString.Replace(@"\>", "&gt;");

            sBufferInString = sBufferInString.Replace(@" < ", " &lt; ");

            if (m_bMakeGreekSubstitutions)
            {
                sBufferInString = sBufferInString.Replace(@"alpha", "&#945;");
                sBufferInString = sBufferInString.Replace(@"beta", "&#946;");
                sBufferInString = sBufferInString.Replace(@"gamma", "&#947;");
                sBufferInString = sBufferInString.Replace(@"delta", "&#948;");
                sBufferInString = sBufferInString.Replace(@"epsilon", "&#949;");
                sBufferInString = sBufferInString.Replace(@"Phi", "&#966;");
                sBufferInString = sBufferInString.Replace(@"PHI", "&#934;");
                sBufferInString = sBufferInString.Replace(@"omega", "&#969;");
                sBufferInString = sBufferInString.Replace(@"rho", "&#961;");
                sBufferInString = sBufferInString.Replace(@"tau", "&#964;");
                sBufferInString = sBufferInString.Replace(@"PI", "&#960;");
                sBufferInString = sBufferInString.Replace(@"SUM", "&#931;");
                sBufferInString = sBufferInString.Replace(@"sigma", "&#963;");
                sBufferInString = sBufferInString.Replace(@"miu", "&#956;");
                sBufferInString = sBufferInString.Replace(@"Zxi", "&#967;");
            }

            byte[] buffBufferOutString = System.Text.Encoding.UTF8.GetBytes(sBufferInString);
            int nBufferOutLength = buffBufferOutString.Length;

            for (int i = 0; i < nBufferOutLength; i++)
            {
                if (buffBufferOutString[i] == 0)
                {
                    nBufferOutLength = i;
                    break;
                }
            }

            strOut = new System.IO.MemoryStream(buffBufferOutString, 0, nBufferOutLength, true, true);
        }

        private string GetTransformationsPath()
        {
            string path = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Welvidex\\AdvanceSteel\\2010\\Environment", "DataPath", null) + "\\Shared\\Support\\Transformations\\";

            return path;
        }

        private System.Xml.XmlReader GetDetailedTransformation()
        {
            string path = GetTransformationsPath() + AstDocReport.Settings.AstDocReport.Default.JointCalculationDetailedReportTransformation;
            return System.Xml.XmlReader.Create(path);
        }

        private System.Xml.XmlReader GetShortTransformation()
        {
            string path = GetTransformationsPath() + AstDocReport.Settings.AstDocReport.Default.JointCalculationShortReportTransformation;

            return System.Xml.XmlReader.Create(path);
        }
        
        //generates detailed report
        public bool GenerateDetailedReport(string ReportPath)
        {
            bool bStatement = false;
            try
            {
                bStatement = GenerateReport(GetDetailedTransformation(), ReportPath);
            }
            catch (System.Exception)
            {
            }
            return bStatement;
        }

        //generates detailed RTF report
        public bool GenerateDetailedRTFReport(string ReportPath)
        {
            bool bStatement = false;
            try
            {
                //temporarily turn off subsitutions that might corrupt our RTF document
                bool m_bMakeGreekSubstitutions_Old = m_bMakeGreekSubstitutions;
                m_bMakeGreekSubstitutions = false;

                System.Xml.XmlReader xmlR1 = GetReport();

                //re-enable subsitutions
                m_bMakeGreekSubstitutions = m_bMakeGreekSubstitutions_Old;

                RTFDocumentReport Rtf1 = new RTFDocumentReport(xmlR1, ReportPath);
                Rtf1.SupportMathMlAndGreekLetters = m_bMakeGreekSubstitutions && m_bSupportMathMl;
                bStatement = Rtf1.ParseXML();
            }
            catch (System.Exception)
            {
            }
            return bStatement;
        }       

        //generates short report
        public bool GenerateShortReport(string ReportPath)
        {
            bool bStatement = false;          
            try
            {
                //temporarily turn off subsitutions that might corrupt RTF document
                bool m_bMakeGreekSubstitutions_Old = m_bMakeGreekSubstitutions;
                m_bMakeGreekSubstitutions = false;

                bStatement = GenerateReport(GetShortTransformation(), ReportPath);

                //re-enable subsitutions
                m_bMakeGreekSubstitutions = m_bMakeGreekSubstitutions_Old;
            }
            catch (System.Exception)
            {

            }           
            return bStatement;
        }

        //generates report based on transformation and save to ReportPath
        private bool GenerateReport(System.Xml.XmlReader tranformationXml, string ReportPath)
        {
            bool bStatus = true;

            System.Xml.XmlReader xmlR1 = GetReport();

            // Create the XslTransform and load the stylesheet.
            System.Xml.Xsl.XslCompiledTransform t1 = new System.Xml.Xsl.XslCompiledTransform();
            t1.Load(tranformationXml);

            try
            {
                string sPath = ReportPath.Substring(0, ReportPath.Length - System.IO.Path.GetFileName(ReportPath).Length);                
                System.IO.Directory.CreateDirectory(sPath);
            }
            catch (System.Exception)
            {
            }

            // Create a StreamWriter 
            System.IO.StreamWriter sw = new System.IO.StreamWriter(ReportPath, false, System.Text.Encoding.UTF8);

            // Transform the data and send the output to the StreamWriter.
            try
            {
                t1.Transform(xmlR1, new System.Xml.Xsl.XsltArgumentList(), sw);
            }
            catch (System.Exception)
            {
                bStatus = false;
            }

            tranformationXml.Close();
            sw.Close();
            return bStatus;
        }

        public string m_sFailedVerifications = "Failed verifications:";

		#region Properties

		/// <summary>
        /// Returns current DocumentChapter or null if none.
        /// </summary>
        public DocumentChapter CurrentChapter
        {
            get
            {
                DocumentChapter oCurrentChapter = null;

                if (Chapter != null)
                {
                    int Count = Chapter.Length - 1;
                    if (Count >= 0)
                    {
                        oCurrentChapter = Chapter[Count];
                    }
                }

                return oCurrentChapter;
            }
        }
        /// <summary>
        /// Returns current DocumentSection or null if none.
        /// </summary>
        public DocumentSection CurrentSection
        {
            get
            {
                DocumentSection oCurrentSection = null;

                if (CurrentChapter != null)
                {
                    if (CurrentChapter.Section != null)
                    {
                        int Count = CurrentChapter.Section.Length - 1;
                        if (Count >= 0)
                        {
                            oCurrentSection = CurrentChapter.Section[Count];
                        }
                    }
                }

                return oCurrentSection;
            }
        }
        /// <summary>
        /// Returns current DocumentSubSection or null if none.
        /// </summary>
        public DocumentSubSection CurrentSubSection
        {
            get
            {
                DocumentSubSection oCurrentSubSection = null;

                if (CurrentSection != null)
                {
                    if (CurrentSection.SubSection != null)
                    {
                        int Count = CurrentSection.SubSection.Length - 1;
                        if (Count >= 0)
                        {
                            oCurrentSubSection = CurrentSection.SubSection[Count];
                        }
                    }
                }

                return oCurrentSubSection;
            }
        }   
	
		#endregion        
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DocumentChapter {
        
        private string nameField;
        
        private DocumentSection[] sectionField;
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Section")]
        public DocumentSection[] Section {
            get {
                return this.sectionField;
            }
            set {
                this.sectionField = value;
            }
        }

        /// <summary>
        /// Add a section to this chapter. Return true if the section has been added.
        /// </summary>
        /// <param name="SectionName"></param>
        /// <returns></returns>
        public bool AddSection(string SectionName)
        {
            bool bStatement = true;

            DocumentSection oCurrentSection = new DocumentSection();
            oCurrentSection.Name = SectionName;
            
            if (sectionField == null)
            {
                sectionField = new DocumentSection[0];
            }

            Array.Resize(ref sectionField, Section.Length + 1);

            Section[Section.Length - 1] = oCurrentSection;


            return bStatement;
        }       
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DocumentSection {
        
        private string nameField;
        
        private DocumentParagraph[] paragraphField;
        
        private DocumentSubSection[] subSectionField;
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Paragraph")]
        public DocumentParagraph[] Paragraph {
            get {
                return this.paragraphField;
            }
            set {
                this.paragraphField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("SubSection")]
        public DocumentSubSection[] SubSection {
            get {
                return this.subSectionField;
            }
            set {
                this.subSectionField = value;
            }
        }
        /// <summary>
        /// add a paragraph based on its status. Text is Eng American. For verifications make
        /// sure you delete " " and "\n" characters from the beginning and ending of your string!
        /// </summary>
        /// <param name="txt"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool AddParagraph(string txt, ParagraphStatus status)
        {
            bool bStatement = true;

            DocumentParagraph oCurrentParagraph = new DocumentParagraph();
            oCurrentParagraph.Text = txt;
            if (status == ParagraphStatus.kPicture)
            {
                oCurrentParagraph.Text = "<MathMl><img src = \"" + txt + "\"></img></MathMl>";
            }
            oCurrentParagraph.ParagraphStatusSpecified = true;
            oCurrentParagraph.ParagraphStatus = (int)status;

            if (paragraphField == null)
            {
                paragraphField = new DocumentParagraph[0];
            }

            Array.Resize(ref paragraphField, Paragraph.Length + 1);

            Paragraph[Paragraph.Length - 1] = oCurrentParagraph;

            return bStatement;
        }
        public bool AddParagraph(string txt)
        {
            return AddParagraph(txt, ParagraphStatus.kNone);
        }
        /// <summary>
        /// also add a subsection for this section. Returns true at success.
        /// </summary>
        /// <param name="SubSectionName"></param>
        /// <returns></returns>
        public bool AddSubSection(string SubSectionName)
        {
            bool bStatement = true;

            DocumentSubSection oCurrentSubSection = new DocumentSubSection();
            oCurrentSubSection.Name = SubSectionName;

            if (subSectionField == null)
            {
                subSectionField = new DocumentSubSection[0];
            }

            Array.Resize(ref subSectionField, SubSection.Length + 1);

            SubSection[SubSection.Length - 1] = oCurrentSubSection;

            return bStatement;
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DocumentParagraph {
        
        private string textField;
        
        private int paragraphStatusField;
        
        private bool paragraphStatusFieldSpecified;
		
        /// <remarks/>
        public string Text {
            get {
                return this.textField;
            }
            set {
                this.textField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int ParagraphStatus {
            get {
                return this.paragraphStatusField;
            }
            set {
                this.paragraphStatusField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ParagraphStatusSpecified {
            get {
                return this.paragraphStatusFieldSpecified;
            }
            set {
                this.paragraphStatusFieldSpecified = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DocumentSubSection {
        
        private string nameField;
        
        private DocumentParagraph[] paragraphField;
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Paragraph")]
        public DocumentParagraph[] Paragraph {
            get {
                return this.paragraphField;
            }
            set {
                this.paragraphField = value;
            }
        }
        /// <summary>
        /// add a paragraph based on its status. Text is Eng American. For verifications make
        /// sure you delete " " and "\n" characters from the beginning and ending of your string!
        /// </summary>
        /// <param name="txt"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool AddParagraph(string txt, ParagraphStatus status)
        {
            bool bStatement = true;

            DocumentParagraph oCurrentParagraph = new DocumentParagraph();
            oCurrentParagraph.Text = txt;
            if (status == ParagraphStatus.kPicture)
            {
                oCurrentParagraph.Text = "<MathMl><img src = \"" + txt + "\"></img></MathMl>";
            }
            oCurrentParagraph.ParagraphStatusSpecified = true;
            oCurrentParagraph.ParagraphStatus = (int)status;

            if (paragraphField == null)
            {
                paragraphField = new DocumentParagraph[0];
            }

            Array.Resize(ref paragraphField, Paragraph.Length + 1);

            Paragraph[Paragraph.Length - 1] = oCurrentParagraph;

            return bStatement;
        }
    }

    /// <remarks/>
    public enum ParagraphStatus {   

        /// <remarks/>
        kNone = 0,

        /// <remarks/>
        kCheckOK = 1,
        
        /// <remarks/>
        kCheckFailed = 2,
        
        /// <remarks/>
        kWarning = 3,

        /// <remarks/>
        kNoneBold = 4,

        /// <remarks/>
        kPicture = 5,

        // The names the design modules of 008 and 010 use, each on the status it means.
        kNormal = kNone, KNormal = kNone, eNormal = kNone, ePSNormal = kNone, PS_Normal = kNone, ePrnStatus_Normal = kNone, eTextParagraph = kNone, EXECUTIVE_BRIEF_RESULT = kNone, astParaStatusInfo = kNone,
        kOk = kCheckOK, KOk = kCheckOK, OK = kCheckOK, Succeeded = kCheckOK, Verified = kCheckOK, JOINT_OK = kCheckOK, ejsOK = kCheckOK, jrStatusOk = kCheckOK,
        kError = kCheckFailed, KBad = kCheckFailed, NotOK = kCheckFailed,
        KWarning = kWarning, astParaStatusWarning = kWarning,
        kBold = kNoneBold, KBoldFont = kNoneBold,
        KPicture = kPicture,
    }
}
