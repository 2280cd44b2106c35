using System.Data.Common;

namespace TorviTo
{
	/// <summary>
	/// This class is called by Advance Steel in order to initialize and run the generation of DSTV data.
	/// </summary>
	public class AstBomStarter : AstBomStarterInterface
    {
        #region Fields
        /// <summary>
        /// Extract key of the model.
        /// </summary>
        private int m_nModelExtractKey;

        /// <summary>
        /// Key of the DSTV Template to use.
        /// </summary>
        private int m_nTemplateKey;

        /// <summary>
        /// Location of the DSTV Template : Database or project folder.
        /// </summary>
        private int m_nTemplateLocation;

        /// <summary>
        /// Path of the model (where the .EXE is located).
        /// </summary>
        private string m_strModelPath;

        /// <summary>
        /// Root name of the file (If the DSTV has 7 parts, each file will be RootName.X7 where X is the index).
        /// Please note that it is not clean, as we don't know for sure what extension is associated to the template.
        /// </summary>
        private string m_strModelName;

        /// <summary>
        /// Communication code to be used for all exchanges between Bom Kernel and Advance Steel.
        /// </summary>
        private int m_nCommunicationCode;

        private string m_strDetailFullPathName;

        private DSCROOTSCOMLib.UpdReqDerivedObject m_UpdDerivedObject;

        #endregion 

        #region Construction / Destruction

        /// <summary>
        /// .Net constructor
        /// </summary>
        public AstBomStarter()
        {
            // Created up front so UpdDerivedObject is never null, even before Execute runs.
            m_UpdDerivedObject = new DSCROOTSCOMLib.UpdReqDerivedObjectClass();

        }

        #endregion Construction / Destruction
        #region Properties

        /// <summary>
        /// Extract key of the model.
        /// </summary>
        public int ModelExtractKey
        {
            set { m_nModelExtractKey = value; }
            get { return m_nModelExtractKey; }
        }

        /// <summary>
        /// Key of the DSTV Template to use.
        /// </summary>
        public int TemplateKey
        {
            set { m_nTemplateKey = value; }
            get { return m_nTemplateKey; }
        }

        /// <summary>
        /// Location of the DSTV Template : Database or project folder.
        /// </summary>
        public int TemplateLocation
        {
            set { m_nTemplateLocation = value; }
            get { return m_nTemplateLocation; }
        }

        /// <summary>
        /// Path of the model (where the .EXE is located).
        /// </summary>
        public string ModelPath
        {
            set { m_strModelPath = value; }
            get { return m_strModelPath; }
        }

        /// <summary>
        /// Root name of the file (If the DSTV has 7 parts, each file will be RootName.X7 where X is the index).
        /// Please note that it is not clean, as we don't know for sure what extension is associated to the template.
        /// </summary>
        public string ModelName
        {
            set { m_strModelName = value; }
            get { return m_strModelName; }
        }

        /// <summary>
        /// Communication code to be used for all exchanges between Bom Kernel and Advance Steel.
        /// </summary>
        public int CommunicationCode
        {
            set { m_nCommunicationCode = value; }
            get { return m_nCommunicationCode; }
        }

        /// <summary>
        /// DetailFullPathName
        /// </summary>
        public string DetailFullPathName
        {
            set { m_strDetailFullPathName = value; }
            get { return m_strDetailFullPathName; }
        }
        public DSCROOTSCOMLib.UpdReqDerivedObject UpdDerivedObject
        {
            get { return m_UpdDerivedObject; }
        }
        #endregion 

        #region Public Methods & Functions

        /// <summary>
        /// This method creates an AsAccess object and sends all data required for the Template processing.
        /// DSTV data will be generated after this call, in the files located in project/model/DSTV
        /// </summary>
		public void Execute()
        {
			bool bInteractive = false;
			// Runs non-interactively, so the generation is started with no user prompts.
			AsAccess myAccess = new AsAccess("LICENSE_STRING_PLACEHOLDER",bInteractive);
            // The communication code is passed by reference and may be updated by the call. The
            // property reflects the new value afterwards. The two trailing zeros are passed as
            // given.
            myAccess.CreateBomAs(m_nModelExtractKey, m_nTemplateKey, (eReportLocation)m_nTemplateLocation,
                                    m_strModelPath, m_strModelName, ref m_nCommunicationCode, m_strDetailFullPathName,0,0);
            // Replaces the object made in the constructor with the one produced by this run.
            // UpdDerivedObject only holds run results after Execute.
            m_UpdDerivedObject = myAccess.UpdDerivedObject();
        }
        #endregion
    }
}
