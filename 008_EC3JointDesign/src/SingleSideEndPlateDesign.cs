/*
 * Runs the EC3Joints.SingleSideEndPlate checks for a joint between a main beam and a secondary
 * beam, as a COM-visible node stress module. CheckJoint calls setDefaultValues to load forces,
 * materials and section sizes. It then reads the joint parameters, puts the cope sizes and the
 * bolt pattern into shared fields, and runs the bolt, plate, beam, weld and coped-beam checks for
 * every load case, ORing their statuses. The checks depend on that order, and checkBeam reads an
 * offset that checkBolts stores. Results go to a short text report and an RTF or HTML detailed
 * report; the other members build dialog pages and report fixed capabilities.
 */
using System;
using AstSTEELAUTOMATIONLib;
using EC3JointDesign;
using ValsaVel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace EC3JointDesign
{
    /// <summary>
    /// COM-visible implementation of the host's node stress module interface, registered under a
    /// fixed GUID. One instance keeps per-run results in fields between the preparation steps and
    /// the checks of CheckJoint.
    /// </summary>
    [Guid("BA49A0B5-9E45-4da3-A70D-DED177CD2F58")]
    [ComVisible(true)]
    public class SingleSideEndPlateDesign : INodeStressAppModule
    {
        #region NodeStressAppModule Members
        /// <summary>
        /// Joint assigned by the host. Every check, page and file-name method reads it through
        /// m_joint, so it must be set before any of them is called. Throughout the class, input
        /// object 0 is used as the main beam and input object 1 as the secondary beam.
        /// </summary>
        public StressModuleJoint Joint
        {
            get
            {
                return m_joint;
            }
            set
            {
                m_joint = value;
            }
        }

        /// <summary>
        /// Fixed display name reported to the host; it does not depend on the joint.
        /// </summary>
        public string ModuleName
        {
            get { return "EC3 Design"; }
        }

        public string Standard
        {
            get { return "Standard"; }
            set { }
        }

        /// <summary>
        /// Formatter built from the joint's units in setInputBeamData and read through
        /// GenericString. It stays null until CheckJoint has called that method, so the load-case
        /// chapter titles depend on that order.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;

        #endregion

        private StressModuleJoint m_joint;
        /// <summary>
        /// Metric by default. setDefaultValues resets it and lets Utils.getDesignSystem overwrite
        /// it from the joint before every check run.
        /// </summary>
        private DesignSystem m_DesignSystem;

        /// <summary>
        /// Dialog pages created by GetUserPages and GetUserSettingsPages, then disposed and set
        /// back to null by FreeUserPages.
        /// </summary>
        private TorsorsDlg m_pTorsorsPage;
        /// <summary>
        /// Created by GetUserTorsorsPage and released separately by FreeUserTorsorsPage.
        /// </summary>
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        private SettingsDlg m_SettingsPage;

        /// <summary>
        /// Read from the module-specific data in setDefaultValues: 0 gives Threaded, any other
        /// value Unthreaded. The value is passed to the bolt check.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Chosen from the ReportFormat setting: 0 selects RTF, any other value HTML. Both
        /// setDefaultValues and GetLastReportFilename update it.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;

        /// <summary>
        /// Only stored and returned through RecalculateSimpleMaxTorsor; no other member of this
        /// class reads it.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Parallel per-load-case arrays holding case names, shear V, axial N and moment M, indexed
        /// by the loop counter in CheckJoint. Utils.computeTheEfforts replaces all of them in
        /// setDefaultValues.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfN;
        private double[] m_dfM;
        /// <summary>
        /// Forces projected at the main beam by Utils.getCombinedForcesDataAtMain, one entry per
        /// load case. The bolt, plate, beam and coped-beam checks use these, while the weld check
        /// uses the raw m_dfN and m_dfV instead.
        /// </summary>
        private double[] m_dfV_proj;
        private double[] m_dfN_proj;

        /// <summary>
        /// Secondary beam section sizes measured at the cut end by getSecBeamHeightAtShortening and
        /// getSecBeamWidthAtShortening. Those two methods also set the flange and web thickness
        /// fields as side effects.
        /// </summary>
        private double m_dSecBeamHeight;
        private double m_dSecBeamWidth;
        private double m_dSecBeamFlangeThick;
        private double m_dSecBeamWebThick;
        /// <summary>
        /// Materials resolved in setDefaultValues. The beams use their own materials; the plate
        /// uses the material of the created Endplate object, or the default plate material when
        /// there is none.
        /// </summary>
        private Material m_PlateMaterial;
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;

        /// <summary>
        /// Effective cope sizes that computeCopeData derives from the filler parameters and the
        /// main beam geometry. They are clamped to zero or above and read by the weld-length,
        /// vertical-offset and coped-beam methods.
        /// </summary>
        private double m_dfTopCopeLength;
        private double m_dfTopCopeDepth;
        private double m_dfBottomCopeLength;
        private double m_dfBottomCopeDepth;

        /// <summary>
        /// Plate height and width, computed by getBoltPattern as the sums of the bolt pattern's row
        /// and column distances. They can differ from the PlateHeight and Width parameters.
        /// </summary>
        private double m_dfPlateHeight;
        private double m_dfPlateWidth;

        /// <summary>
        /// Secondary-beam top offset, less the top cope depth, saved by checkBolts for checkBeam.
        /// When the pattern has no bolts, checkBolts is skipped and the value from an earlier run,
        /// or the constructor's zero, remains.
        /// </summary>
        private double m_dTopSecOff;

        /// <summary>
        /// Gives each per-case array one slot, so none is null before setDefaultValues replaces
        /// them, and starts every geometric field at zero. Real values appear only once CheckJoint
        /// runs its preparation steps.
        /// </summary>
        public SingleSideEndPlateDesign()
        {
            m_DesignSystem = DesignSystem.Metric ;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_sCaseName = new string[1];
            m_dfV = new double[1];
            m_dfN = new double[1];
            m_dfM = new double[1];
            m_dfV_proj = new double[1];
            m_dfN_proj = new double[1];
            m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_dSecBeamHeight = 0;
            m_dSecBeamWidth = 0;
            m_dSecBeamFlangeThick = 0;
            m_dSecBeamWebThick = 0;
            m_dfTopCopeLength = 0;
            m_dfTopCopeDepth = 0;
            m_dfBottomCopeLength = 0;
            m_dfBottomCopeDepth = 0;
            m_dfPlateHeight = 0;
            m_dfPlateWidth = 0;
            m_dTopSecOff = 0;
        }

        ~SingleSideEndPlateDesign()
        {

        }
        public bool DesignEngineAvailable()
        {
            return true;
        }
        /// <summary>
        /// Export, import and presize are declared unavailable in GetProcessingModes, so these
        /// entry points return the unknown status without doing any work.
        /// </summary>
        public eJointStatus ExportJoint()
        {
          return eJointStatus.eJointStatusUnknown;
        }
        /// <summary>
        /// Disposes the two pages built by GetUserPages and GetUserSettingsPages and sets them to
        /// null. Because of the null checks, a second call does nothing.
        /// </summary>
        public void FreeUserPages()
        {
            if (m_pTorsorsPage != null)
            {
                m_pTorsorsPage.Dispose();
                m_pTorsorsPage = null;
            }

            if (m_SettingsPage != null)
            {
                m_SettingsPage.Dispose();
                m_SettingsPage = null;
            }

        }
        /// <summary>
        /// Counterpart of GetUserTorsorsPage: disposes only the simple torsors page and leaves the
        /// other pages alone.
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }  
        }
        /// <summary>
        /// Always writes the same fixed feature name and reports success.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_EC3";
            return true;
        }

        /// <summary>
        /// Ignores the notification; no state changes.
        /// </summary>
        public void InvalidFeature(int reserved)
        {
        }
        /// <summary>
        /// Import and export are unsupported, so both names are empty.
        /// </summary>
        public string GetExportName()
        {
            return "";
        }
        public string GetImportName()
        {
            return "";
        }
        /// <summary>
        /// Builds the report path from the joint's module output file name plus the extension
        /// CheckJoint uses. A quick report gets .txt; otherwise the ReportFormat setting chooses
        /// .rtf or .html, defaulting to C0_JointDesignReportFormat. It also updates
        /// m_DetailedReportFormat.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            if (bQuickReportFilename)
                return ((IStressModuleJoint)(m_joint)).GetModuleOutputFileName(this) + ".txt";
            int nSel = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat",
                Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nSel == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return ((IStressModuleJoint)(m_joint)).GetModuleOutputFileName(this) + ".rtf";
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
                return ((IStressModuleJoint)(m_joint)).GetModuleOutputFileName(this) + ".html";
            }
        }
        public void GetProcessingModes(
            out bool bCheckAvailable,
            out bool bPresizeAvailable,
            out bool bImportAvailable,
            out bool bExportAvailable,
            out bool bUseLoadCasesAvailable)
        {
            // We could accept check processing
            bCheckAvailable = true;

            // We will not accept Pre-Sizing processing
            bPresizeAvailable = false;

            //  We will not accept Import processing
            bImportAvailable = false;

            // We will not accept Export processing
            bExportAvailable = false;

            // Load cases are accepted, so CheckJoint loops over every case that setDefaultValues
            // extracts.
            bUseLoadCasesAvailable = true;
        }
        /// <summary>
        /// Creates the torsors dialog, binds it to this module and hands its window handle to a
        /// rule page created by the joint. The dialog stays in m_pTorsorsPage until FreeUserPages
        /// disposes it.
        /// </summary>
        public void GetUserPages(
            RulePageArray pagesRet,
            PropertySheetData pPropSheetData)
        {
            // Allocate one of our pages; populate it and add it to the rule pages
            m_pTorsorsPage = new TorsorsDlg(false) ;

            // Set the command's module pointer
            m_pTorsorsPage.setJoint(this);

            RulePage pageTorsors = ((IStressModuleJoint)(m_joint)).CreateRulePage();
            pageTorsors.title = 88136;
            // Reading Handle creates the dialog's native window if it does not exist yet, so the
            // page receives a real window.
            pageTorsors.hWnd = m_pTorsorsPage.Handle.ToInt32();
            pagesRet.Add(pageTorsors);
        }
        public void GetUserSettingsPages(
            RulePageArray pagesSettingsRet,
            PropertySheetData pPropSheetData)
        {
            // The same resource number serves as the sheet prompt and as the settings page title.
            pPropSheetData.SheetPrompt = 88140;

            // We need access to the joint, so do it this way:
            m_SettingsPage = new SettingsDlg();
            m_SettingsPage.setJoint(this);

            RulePage pageDetails = ((IStressModuleJoint)(m_joint)).CreateRulePage();
            pageDetails.title = 88140;
            pageDetails.hWnd = m_SettingsPage.Handle.ToInt32();

            pagesSettingsRet.Add(pageDetails);
        }
        /// <summary>
        /// Fills the page object passed in by the host instead of adding to an array. The dialog is
        /// kept until FreeUserTorsorsPage.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // Allocate one of our pages; populate it and add it to the rule pages
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false) ;
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }
        public eJointStatus ImportJoint()
        {
            return eJointStatus.eJointStatusUnknown;
        }
        public eJointStatus PresizeJoint()
        {
            return eJointStatus.eJointStatusUnknown;
        }
        /// <summary>
        /// Runs the whole check and writes the reports; it returns unknown unless the joint has
        /// exactly two input objects. The preparation order matters. setDefaultValues fills forces,
        /// materials and section sizes. setInputBeamData needs those materials and creates the
        /// string formatter. computeCopeData and getBoltPattern then set the cope and plate fields
        /// that every check reads.
        /// </summary>
        public eJointStatus CheckJoint()
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.eJointStatusUnknown;

            if (this.Joint.InputObjects.Count != 2)
                return retVal;

            // Lets come to the real thing: the check procedures.            
            retVal = AstSTEELAUTOMATIONLib.eJointStatus.eJointStatusOk;

            // The report formats its values in the joint's own units.
            JointDesignReport Report = new JointDesignReport(new UnitsManager(this.Joint.Units));
            Report.Name = Prompts.Instance["SingleSideEndPlate_ReportTitle"];

            bool bShowLoadCaseName;
            // true means the plate material is taken from a created Endplate object when one
            // exists.
            setDefaultValues(true, out bShowLoadCaseName);
            setInputBeamData(Report);            

            // reading main filler parameters
            JointFillerData fillerData = new JointFillerData();
            readFillerData(ref fillerData);

            // The cope fields set here feed getVerticalDistBtwPlateAndBeam, getWeldLengths and
            // checkCopedBeamStrength. The plate height from getBoltPattern feeds those and
            // checkPlate.
            computeCopeData(fillerData);
            RectangularBoltPattern BoltPattern;
            getBoltPattern(fillerData, out BoltPattern);

            // Each load case runs the checks in a fixed order, and each status is ORed into retVal
            // so that flags build up across checks and cases. checkBolts must come before
            // checkBeam because it stores m_dTopSecOff.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // No chapter heading is written when the only case is the SimpleMax case, as
                // decided in setDefaultValues.
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                // BOLTS CHECK
                if (BoltPattern.nh > 0 && BoltPattern.nv > 0)
                    retVal |= checkBolts(Report, BoltPattern, fillerData, i);

                // PLATE CHECK
                retVal |= checkPlate(Report, BoltPattern, fillerData, i);

                // BEAM CHECK                
                retVal |= checkBeam(Report, BoltPattern, fillerData, i);

                // WELD CHECK
                retVal |= checkWeldOnSecondaryBeam(Report, BoltPattern, fillerData, i);

                // COPED BEAM STRENGTH CHECK
                retVal |= checkCopedBeamStrength(Report, fillerData, i);

            }// for i

            // Runs once, after every load case has added its results to the report.
            Utils.SetParametersConnectionCapacity(Joint, this, Report);

            Report.SetSupportMathMl(true);
            Report.SetSupportGreekLetters(true);
            // The short text report is always written. The detailed report follows
            // m_DetailedReportFormat, so the file names match GetLastReportFilename.
            Report.GenerateShortReport(((IStressModuleJoint)(Joint)).GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(((IStressModuleJoint)(Joint)).GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(((IStressModuleJoint)(Joint)).GetModuleOutputFileName(this) + ".html");

            return retVal;
        }

        /// <summary>
        /// Stores the value unchanged and exposes it to the host; nothing else in this class reads
        /// it.
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            get
            {
                return m_nRecalculateSimpleMaxTorsor;
            }
            set
            {
                m_nRecalculateSimpleMaxTorsor = value;
            }
        }

        #region Private Members

        /// <summary>
        /// Value type that readFillerData fills through a ref parameter. It is then passed by value
        /// to each check, so changes inside a check do not flow back. The int fields are option
        /// codes whose meanings come from the branches in getBoltPattern and computeCopeData.
        /// </summary>
        struct JointFillerData
        {
            public double dHoleTolerance;
            public double dBoltDiameter;  //in document units
            public string sBoltsStandard;
            public string sBoltsMaterial;
            /// <summary>
            /// 1 makes readFillerData replace dBoltsCenterDist with the main beam's gauge line
            /// distance.
            /// </summary>
            public int nBoltsOnGaugeLines;
            public double dBoltsCenterDist; //in document units
            /// <summary>
            /// Total bolt columns: always twice the NoBoltsPerSide parameter, so always even.
            /// </summary>
            public int nNoCols;
            public double dHrIntermDist;  //in document units
            public double dHrEdgeDist1;  //in document units
            public double dHrEdgeDist2;  //in document units
            /// <summary>
            /// 0 makes getBoltPattern derive both edge distances from the plate width minus the
            /// secondary width.
            /// </summary>
            public int nHorizLayout;
            public double dOffsetFromCenter;  //in document units
            public double dPlateWidth;  //in document units
            public double dPlateThickness;  //in document units
            public double dPlateClearance;  //in document units
            /// <summary>
            /// 1 makes the first row distance dLayoutDist instead of a group start distance.
            /// </summary>
            public int nVertLayout;
            public double dLayoutDist;  //in document units
            /// <summary>
            /// 0 or 2 keeps the row distances in reading order; any other value reverses them.
            /// </summary>
            public int nPlateHeightBy;
            public double dPlateHeight;  //in document units
            /// <summary>
            /// Up to three bolt groups in a vertical sequence; their counts add up to the pattern's
            /// row count.
            /// </summary>
            public int nNoBoltsGr1;
            public int nNoBoltsGr2;
            public int nNoBoltsGr3;
            public double dStartDistGr1;  //in document units
            public double dStartDistGr2;  //in document units
            public double dStartDistGr3;  //in document units
            public double dIntermDistGr1;  //in document units
            public double dIntermDistGr2;  //in document units
            public double dIntermDistGr3;  //in document units
            public double dEndDist;  //in document units
            /// <summary>
            /// 1 slots the first hole entry, 2 the second, 3 both; any other value leaves both
            /// round.
            /// </summary>
            public int nSlottedPart;
            /// <summary>
            /// 0 lengthens slots horizontally; any other value lengthens them vertically.
            /// </summary>
            public int nSlotDirection;
            public double dSlotOffset;  //in document units
            public double dSlotLength;  //in document units
            public double dWeldThicknessWeb;  //in document units
            public double dWeldThicknessFlangeTop;  //in document units
            public double dWeldThicknessFlangeBottom;  //in document units
            /// <summary>
            /// 0 means no cope and 1 a cope sized from its length and depth; any other value makes
            /// computeCopeData zero the cope.
            /// </summary>
            public int nTopCope;
            public int nBottomCope;
            public double dTopCopeLength;  //in document units
            public double dTopCopeDepth;  //in document units
            public double dBottomCopeLength;  //in document units
            public double dBottomCopeDepth;  //in document units
            /// <summary>
            /// Setting codes that adjust the cope length and depth; their effect is defined by the
            /// switch cases in computeCopeData.
            /// </summary>
            public int nTopCopeSetting4Length;
            public int nTopCopeSetting4Depth;
            public int nBottomCopeSetting4Length;
            public int nBottomCopeSetting4Depth;
        };

        /// <summary>
        /// Checks the welds between the secondary beam and the plate, with lengths from
        /// getWeldLengths. It uses the absolute raw N and V for this load case, not the projected
        /// forces. A zero result from Check maps to Ok; any other result maps to RedesignedOk.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkWeldOnSecondaryBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern,
            JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus retVal = eJointStatus.eJointStatusOk;

            double dWeldLengthOnTopFlange, dWeldLengthOnBottomFlange, dWeldLengthOnWeb;
            getWeldLengths(out dWeldLengthOnTopFlange, out dWeldLengthOnBottomFlange, out dWeldLengthOnWeb);

            Material[] mat = new Material[2];
            mat[0] = m_SecBeamMaterial;
            mat[1] = m_PlateMaterial;

            int nNumberOfWeldSeams = 1;

            // When both flange weld thicknesses are below 1e-6, the flange lengths are folded into
            // the web length. Example: flanges of 316 each and a web of 300 become a single web
            // length of 932.
            if (fillerData.dWeldThicknessFlangeTop < 1e-6 && fillerData.dWeldThicknessFlangeBottom < 1e-6)
            {
                dWeldLengthOnWeb += dWeldLengthOnTopFlange + dWeldLengthOnBottomFlange;
            }

            WeldStrengthCheck weldCheck = new WeldStrengthCheck(EC3Joints.SingleSideEndPlate, new UnitsManager(this.Joint.Units), Report, m_DesignSystem,
                fillerData.dWeldThicknessWeb, dWeldLengthOnWeb,
                mat);
            weldCheck.MomentFlangeCase = false;
            weldCheck.NumberOfIdenticalConnObjs = 1;
            weldCheck.NumberOfWeldSeams = nNumberOfWeldSeams;

            // Each additional thickness is set only when its flange length is positive, so a
            // flange with no weld length leaves it unassigned.
            if (fillerData.dWeldThicknessFlangeTop > 1e-6 || fillerData.dWeldThicknessFlangeBottom > 1e-6)
            {
                weldCheck.WeldLengthAdditional = dWeldLengthOnTopFlange;
                weldCheck.WeldLengthAdditional2 = dWeldLengthOnBottomFlange;

                if (dWeldLengthOnTopFlange > 1e-6)
                    weldCheck.WeldThicknessAdditional = fillerData.dWeldThicknessFlangeTop;
                if (dWeldLengthOnBottomFlange > 1e-6)
                    weldCheck.WeldThicknessAdditional2 = fillerData.dWeldThicknessFlangeBottom;
            }
            weldCheck.BeamData.dHeight = m_dSecBeamHeight;
            weldCheck.BeamData.dFlange = m_dSecBeamFlangeThick;
            // Web and width come straight from the profile catalogue, while height and flange use
            // the values measured at the cut end.
            weldCheck.BeamData.dWeb = (this.Joint.InputObjects[1] as IStraightBeam).getProfType().
                getGeometricalData(eProfCommonData.eProfCommonDataThickness);
            weldCheck.BeamData.dWidth = (this.Joint.InputObjects[1] as IStraightBeam).getProfType().
                getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
            retVal = (weldCheck.Check(0, Math.Abs(m_dfN[nTorsorsIndex]), Math.Abs(m_dfV[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;

            return retVal;
        }
        /// <summary>
        /// Checks the bolts against the plate and the main beam. The hole thicknesses are the plate
        /// thickness and either the main beam web, when the rotation test reports true, or its
        /// flange. The materials are the ultimate strengths of the plate and the main beam.
        /// Vertical offsets come from getVerticalDistBtwPlateAndBeam and horizontal ones from
        /// getHorizontalOffset. Index 0 of every offset array is set to zero.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkBolts(JointDesignReport Report,RectangularBoltPattern BoltPattern,
            JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus retVal = eJointStatus.eJointStatusOk;

            double[] dBoltHoleSizes = new double[2];
            double[] dMat = new double[2];

            double dTopOffsetFromMainBeamToPlate = 0;
            double dBottomOffsetFromMainBeamToPlate = 0;
            double dTopOffsetFromSecBeamToPlate = 0;
            double dBottomOffsetFromSecBeamToPlate = 0;
            bool bColumnSituation = false;

            getVerticalDistBtwPlateAndBeam(BoltPattern, out dTopOffsetFromMainBeamToPlate, out dBottomOffsetFromMainBeamToPlate,
                out dTopOffsetFromSecBeamToPlate, out dBottomOffsetFromSecBeamToPlate, out bColumnSituation);

            // Saved for checkBeam, which runs later in the same load case.
            m_dTopSecOff = dTopOffsetFromSecBeamToPlate;

            double dLeftOffset; double dRightOffset;
            // bOnMainBeam is true, so the offsets also include the main beam's extent along the
            // plate side direction.
            getHorizontalOffset(fillerData, BoltPattern, out dLeftOffset, out dRightOffset, true);

            dBoltHoleSizes[0] = fillerData.dPlateThickness;

            bool IsRotated;
            Utils.isMainBeamRotated(this.Joint.InputObjects[0] as IBeam, this.Joint.InputObjects[1] as IBeam, out IsRotated, true);
            if (IsRotated)
                dBoltHoleSizes[1] = (this.Joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(
                    eProfCommonData.eProfCommonDataThickness);
            else
                dBoltHoleSizes[1] = (this.Joint.InputObjects[0] as IBeam).getProfType().getGeometricalData(
                    eProfCommonData.eProfCommonDataFlange);

            dMat[0] = m_PlateMaterial.Fu;
            dMat[1] = m_MainBeamMaterial.Fu;

            BoltStrengthCheck boltCheck = new BoltStrengthCheck(EC3Joints.SingleSideEndPlate, new UnitsManager(this.Joint.Units), Report, m_DesignSystem,
                    BoltPattern, dBoltHoleSizes, dMat);
            boltCheck.ColumnSituation = bColumnSituation;
            boltCheck.BoltVerticalTopOffset[0] = 0;
            boltCheck.BoltVerticalTopOffset[1] = dTopOffsetFromMainBeamToPlate;
            boltCheck.BoltVerticalBottomOffset[0] = 0;
            boltCheck.BoltVerticalBottomOffset[1] = dBottomOffsetFromMainBeamToPlate;
            // The bottom offsets get a third entry for the secondary beam; the top offsets get
            // none.
            boltCheck.BoltVerticalBottomOffset[2] = dBottomOffsetFromSecBeamToPlate;
            boltCheck.BoltHorizontalLeftOffset[0] = 0;
            boltCheck.BoltHorizontalLeftOffset[1] = dLeftOffset;
            boltCheck.BoltHorizontalRightOffset[0] = 0;
            boltCheck.BoltHorizontalRightOffset[1] = dRightOffset;
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = fillerData.sBoltsStandard;
            boltCheck.BoltMaterial = fillerData.sBoltsMaterial;
            boltCheck.NumberOfIdenticalConnObjs = 1;
            boltCheck.SlottedHoles = fillerData.nSlottedPart;
            boltCheck.SlottedDirection = fillerData.nSlotDirection;
            boltCheck.BoltCheckingOnMain = true;
            boltCheck.SecBeamFlange = m_dSecBeamFlangeThick;
            boltCheck.BeamWebThickness = (this.Joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(
                eProfCommonData.eProfCommonDataThickness);

            retVal = (boltCheck.Check(0, m_dfN_proj[nTorsorsIndex],
                m_dfV_proj[nTorsorsIndex]) == 0) ?
                eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;

            // The combined shear and tension verification runs only for a positive projected N.
            // Its status is ORed onto the result of the basic check.
            if (m_dfN_proj[nTorsorsIndex] > 0)
                retVal |= (boltCheck.BoltShearAndTensionVerification(m_dfN_proj[nTorsorsIndex],
                    m_dfV_proj[nTorsorsIndex], 0) == 0) ?
                    eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;
            return retVal;
        }
        /// <summary>
        /// Shear check of the plate. It uses the height summed from the bolt row distances by
        /// getBoltPattern, not the PlateHeight parameter, together with the absolute projected
        /// shear for this case.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern,
            JointFillerData fillerData, int nTorsorsIndex)
        {
            eJointStatus retVal;

            ShearVerification shearCheck = new ShearVerification(EC3Joints.SingleSideEndPlate, new UnitsManager(this.Joint.Units),
                Report, m_DesignSystem,
                BoltPattern, m_dfPlateHeight,
                fillerData.dPlateThickness, m_PlateMaterial);

            shearCheck.NumberOfIdenticalConnObjs = 1;
            shearCheck.ShearCheckingOnMain = true;
            retVal = (shearCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;

            return retVal;
        }
        /// <summary>
        /// Shear check of the secondary beam. It uses the section height measured at the cut, the
        /// web thickness from the catalogue, the top offset stored by the last checkBolts run and a
        /// left offset of minus the plate clearance.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkBeam(JointDesignReport Report,
            RectangularBoltPattern BoltPattern, JointFillerData fillerData,
            int nTorsorsIndex)
        {
            eJointStatus retVal;

            double dBeamThick = (this.Joint.InputObjects[1] as IBeam).getProfType().getGeometricalData(
                eProfCommonData.eProfCommonDataThickness);
            BeamStrengthCheck beamCheck = new BeamStrengthCheck(EC3Joints.SingleSideEndPlate, new UnitsManager(this.Joint.Units),
                Report, m_DesignSystem,
                BoltPattern, m_dSecBeamHeight,
                dBeamThick, m_SecBeamMaterial);

            beamCheck.TopOffset = m_dTopSecOff;
            beamCheck.LeftOffset = -fillerData.dPlateClearance;
            retVal = (beamCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;

            return retVal;
        }
        /// <summary>
        /// Checks the secondary beam's section reduced by the copes, using the absolute projected
        /// shear. Any cope with a code above 1 is zeroed first.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkCopedBeamStrength(JointDesignReport Report,
            JointFillerData fillerData, int nTorsorsIndex)
        {
            if (fillerData.nTopCope > 1)
            {
                m_dfTopCopeDepth = 0;
                m_dfTopCopeLength = 0;
            }
            if (fillerData.nBottomCope > 1)
            {
                m_dfBottomCopeDepth = 0;
                m_dfBottomCopeLength = 0;
            }

            // The check runs only if at least one cope has a code of 0 or 1 and a depth and length
            // both positive and not equal to zero by Utils.Equals. Otherwise it returns Ok.
            // Example: a top cope of depth 30 and length 90 alone is enough.
            if (!(fillerData.nTopCope <= 1 && m_dfTopCopeDepth >= 0 && !Utils.Equals(m_dfTopCopeDepth, 0) &&
                m_dfTopCopeLength >= 0 && !Utils.Equals(m_dfTopCopeLength, 0)))
            {
                if (!(fillerData.nBottomCope <= 1 && m_dfBottomCopeDepth >= 0 && !Utils.Equals(m_dfBottomCopeDepth, 0) &&
                    m_dfBottomCopeLength >= 0 && !Utils.Equals(m_dfBottomCopeLength, 0)))
                {
                    return eJointStatus.eJointStatusOk;
                }
            }

            eJointStatus retVal;

            ProfileData profData = new ProfileData();
            Utils.setProfileData(this.Joint.InputObjects[1] as IBeam, ref profData);

            CopedBeamStrengthCheck CopedBeamCheck = new CopedBeamStrengthCheck(EC3Joints.SingleSideEndPlate, new UnitsManager(this.Joint.Units),
                Report, m_DesignSystem,
                profData, m_SecBeamMaterial,
                m_dfTopCopeLength, m_dfTopCopeDepth, m_dfBottomCopeLength, m_dfBottomCopeDepth,
                fillerData.dPlateClearance + fillerData.dPlateThickness);

            // The plastic modulus is taken for the section with both cope depths removed.
            CopedBeamCheck.PlasticSectionModulus = Utils.getSectionPlasticModulus(
                this.Joint.InputObjects[1] as IBeam, m_dfTopCopeDepth, m_dfBottomCopeDepth);

            retVal = (CopedBeamCheck.Check(Math.Abs(m_dfV_proj[nTorsorsIndex])) == 0) ?
                eJointStatus.eJointStatusOk : eJointStatus.eJointStatusRedesignedOk;

            return retVal;
        }
        /// <summary>
        /// Computes the plate's vertical offsets to the main and secondary beams. Each bottom
        /// offset is the relevant height minus the top offset minus m_dfPlateHeight, so
        /// getBoltPattern must run first. Example: main height 300, main top offset 20 and plate
        /// height 160 give a bottom offset of 120.
        /// </summary>
        private void getVerticalDistBtwPlateAndBeam(RectangularBoltPattern BoltPattern,
            out double dTopOffsetMain, out double dBottomOffsetMain, out double dTopOffsetSec, out double dBottomOffsetSec,
            out bool bColumnSituation)
        {
            dTopOffsetMain = 0;  //in AST document units
            dBottomOffsetMain = 0;   //in AST document units
            dTopOffsetSec = 0;  //in AST document units
            dBottomOffsetSec = 0;  //in AST document units
            // Starts as a column situation and becomes false only when the main-beam rotation test
            // reports true.
            bColumnSituation = true;

            IBeam mainBeam = this.Joint.InputObjects[0] as IBeam;
            IBeam secBeam = this.Joint.InputObjects[1] as IBeam;

            Utils.getDistPlFromUpperFl_SSEndPLate(this.Joint, this.Joint.InputObjects[0] as IStraightBeam,
                this.Joint.InputObjects[1] as IStraightBeam, ref dTopOffsetSec); //in AST docunits

            double dMainPlToBeamFrTop = Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop(this.Joint.InputObjects[0] as IBeam, this.Joint.InputObjects[1] as IBeam, 10);
            // The main top offset is the secondary top offset plus the offset between the tops of
            // the two beams.
            dTopOffsetMain = dMainPlToBeamFrTop + dTopOffsetSec;

            bool bIsTop;
            Utils.isMainBeamRotated(mainBeam, secBeam, out bIsTop, true);
            bool bRot;
            Utils.isMainBeamRotated(secBeam, mainBeam, out bRot, true);
            // The profile height is used when the secondary-versus-main rotation test reports
            // true; otherwise the outer height is used.
            double dMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataHeight);
            if (!bRot)
                dMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
            if (bIsTop)
                bColumnSituation = false;
            dBottomOffsetMain = dMainBeamHeight - dTopOffsetMain - m_dfPlateHeight;
            dBottomOffsetSec = m_dSecBeamHeight - m_dfPlateHeight - dTopOffsetSec;

            // Removing the cope depths needs computeCopeData to have run. Example: a top offset of
            // 40 with a top cope 30 deep leaves 10.
            dTopOffsetSec = dTopOffsetSec - m_dfTopCopeDepth;
            dBottomOffsetSec = dBottomOffsetSec - m_dfBottomCopeDepth;
        }
        /// <summary>
        /// Computes how far the outermost bolt columns sit from the secondary beam's sides. Each
        /// offset is half the secondary width, minus its edge distance, minus half the inner
        /// bolting width, then shifted by dOffsetFromCenter in opposite directions. Example:
        /// columns 30, 90, 30 and width 200 give 25 on each side; an offset of 10 makes them 15 and
        /// 35.
        /// </summary>
        private void getHorizontalOffset(JointFillerData fillerData, RectangularBoltPattern BoltPattern,
            out double dLeftOffset, out double dRightOffset, bool bOnMainBeam)
        {
            dLeftOffset = 0;  //in AST document units
            dRightOffset = 0;  //in AST document units
            double dTotalDist = 0; // in AST doc units
            double dMainBeamLength = 0; // in AST doc units

            for (int i = 0; i < BoltPattern.IntermedDistCols.Length; i++)
                dTotalDist += BoltPattern.IntermedDistCols[i];

            // The inner width is the total without the first and last (edge) entries.
            // getBoltPattern writes at least three column entries.
            double dInnerBoltingWidth = dTotalDist - BoltPattern.IntermedDistCols[0] -
                BoltPattern.IntermedDistCols[BoltPattern.IntermedDistCols.Length - 1];
            dLeftOffset = m_dSecBeamWidth / 2 - (BoltPattern.IntermedDistCols[0] + dInnerBoltingWidth / 2);
            dRightOffset = m_dSecBeamWidth / 2 - (BoltPattern.IntermedDistCols[BoltPattern.IntermedDistCols.Length - 1] +
                dInnerBoltingWidth / 2);
            dLeftOffset -= fillerData.dOffsetFromCenter;
            dRightOffset += fillerData.dOffsetFromCenter;

            // The main beam is measured along the plate side direction. The secondary beam's
            // position within that length is added to the left offset, and the remaining length to
            // the right.
            if (bOnMainBeam)
            {
                IBeam mainBeam = this.Joint.InputObjects[0] as IBeam;
                IBeam secBeam = this.Joint.InputObjects[1] as IBeam;

                IVector3d PlTopDir;
                IVector3d Normal;
                IVector3d PlSideDir;                
                getPlateDirections(mainBeam, secBeam, out PlTopDir, out Normal, out PlSideDir);
                // get the distance from beam start to main beam start                
                ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                IPoint3dArray pointsArray = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                // First choice: intersect the main beam's solid with a line through its mid origin
                // along the side direction. If the modeler throws, the catch builds two points
                // from the beam's axes instead.
                try
                {
                    IAstModeler mainBeamModeler = mainBeam.getAstModeler(eBodyContext.eBC_VolumeAndCuts);
                    line.CreateFromVectorAndPoint(mainBeam.PhysicalCSMid.Origin, PlSideDir);
                    pointsArray = mainBeamModeler.intersectWithLine(line);
                }
                catch (Exception)
                {
                    // the main beam is poorly modeled, so we should use another way to build model body
                    // lets get the distiance between beam's start and the center of the web
                    
                    IVector3d vMainBeamXAxis = mainBeam.PhysicalCSMid.XAxis;
                    IVector3d vMainBeamZAxis = mainBeam.PhysicalCSMid.ZAxis;
                    IVector3d vMainBeamYAxis = mainBeam.PhysicalCSMid.YAxis;

                    IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                    plane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, Normal);
                    vMainBeamXAxis.Project(plane);
                    vMainBeamYAxis.Project(plane);
                    vMainBeamZAxis.Project(plane);

                    double dAngleXAlws0Or90Degrees = vMainBeamXAxis.GetAngle(PlSideDir);
                    double dAngleYAlws0Or90Degrees = vMainBeamYAxis.GetAngle(PlSideDir);
                    double dAngleZAlws0Or90Degrees = vMainBeamZAxis.GetAngle(PlSideDir);

                    // Angles within 1e-4 of pi are reduced by pi, so an axis pointing opposite to
                    // the side direction counts as aligned.
                    if (Math.Abs(dAngleXAlws0Or90Degrees - Math.PI) < 1e-4)
                        dAngleXAlws0Or90Degrees -= Math.PI;
                    if (Math.Abs(dAngleYAlws0Or90Degrees - Math.PI) < 1e-4)
                        dAngleYAlws0Or90Degrees -= Math.PI;
                    if (Math.Abs(dAngleZAlws0Or90Degrees - Math.PI) < 1e-4)
                        dAngleZAlws0Or90Degrees -= Math.PI;

                    // The axis with the smallest angle to the side direction chooses the fallback
                    // points. X uses the beam's start and end points; Z spans the profile height;
                    // any other case uses Y and the outer height.
                    double dAngleForChecking = Math.Min(dAngleXAlws0Or90Degrees, Math.Min(dAngleYAlws0Or90Degrees, dAngleZAlws0Or90Degrees));
                    IVector3d DirToUseForPlate = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                    double dMainBeamHeight = 0;
                    bool bToUse = true;

                    // An axis whose projection onto the plate plane is 1e-6 or shorter is not
                    // picked by the X or Z branch.
                    if (Math.Abs(dAngleForChecking - dAngleXAlws0Or90Degrees) < 1e-6 && vMainBeamXAxis.Length > 1e-6)
                    {
                        pointsArray.Add(mainBeam.StartPoint);
                        pointsArray.Add(mainBeam.EndPoint);
                        bToUse = false;
                    }
                    else if (Math.Abs(dAngleForChecking - dAngleZAlws0Or90Degrees) < 1e-6 && vMainBeamZAxis.Length > 1e-6)
                    {
                        DirToUseForPlate = mainBeam.PhysicalCSMid.ZAxis;
                        dMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataHeight);
                    }
                    else
                    {
                        DirToUseForPlate = mainBeam.PhysicalCSMid.YAxis;
                        dMainBeamHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
                    }

                    if (bToUse)
                    {
                        IPoint3d point1 = mainBeam.PhysicalCSMid.Origin;
                        IPoint3d point2 = mainBeam.PhysicalCSMid.Origin;

                        // The two points lie half the height on either side of the mid origin.
                        // Example: a height of 300 places them 150 each way, giving a main length
                        // of 300.
                        DirToUseForPlate.Normalize();
                        DirToUseForPlate.Multiply(dMainBeamHeight / 2);
                        point1.Add(DirToUseForPlate);
                        DirToUseForPlate.Normalize();
                        DirToUseForPlate.Multiply(-dMainBeamHeight / 2);
                        point2.Add(DirToUseForPlate);

                        pointsArray.Add(point1);
                        pointsArray.Add(point2);
                    }
                }
                
                double dDistBtwPlateAndBeamSec = 0; // in AST doc units
                // The main length and the plate-to-secondary distance are measured only when
                // points were found; otherwise both stay zero and only the width-based offsets
                // apply.
                if (pointsArray.Count > 0)
                {
                    // After sorting along the side direction, the first point is the plate start,
                    // and its distance to the last point is the main beam length.
                    Utils.SortPoints(ref pointsArray, PlSideDir);
                    IPoint3d startPlPt = pointsArray[0];
                    dMainBeamLength = startPlPt.DistanceTo(pointsArray[pointsArray.Count - 1]);
                    try
                    {
                        line.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, PlSideDir);
                        IAstModeler secBeamModeler = (secBeam.getAstModeler(eBodyContext.eBC_VolumeAndCuts));
                        pointsArray = secBeamModeler.intersectWithLine(line);
                    }
                    catch (Exception)
                    {
                        // the sec beam is poorly modeled, so we should use another way to build model body
                        pointsArray.Clear();
                        // The secondary fallback always uses the Y axis and the outer height, with
                        // no angle test like the main beam's.
                        IVector3d vSecBeamDir = secBeam.PhysicalCSMid.YAxis;                        
                        double dSecBeamHeight = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
                        
                        IPoint3d point1 = secBeam.PhysicalCSMid.Origin;
                        IPoint3d point2 = secBeam.PhysicalCSMid.Origin;

                        vSecBeamDir.Normalize();
                        vSecBeamDir.Multiply(dSecBeamHeight / 2);
                        point1.Add(vSecBeamDir);
                        vSecBeamDir.Normalize();
                        vSecBeamDir.Multiply(-dSecBeamHeight / 2);
                        point2.Add(vSecBeamDir);

                        pointsArray.Add(point1);
                        pointsArray.Add(point2);
                    }
                    if (pointsArray.Count > 0)
                    {
                        Utils.SortPoints(ref pointsArray, PlSideDir);
                        IPoint3d secPt = pointsArray[0];
                        IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                        plane.CreateFromPointAndNormal(startPlPt, Normal);
                        // The secondary point is projected onto the plate plane along the
                        // secondary X axis. It is then projected onto the plane through the plate
                        // start normal to the top direction, which leaves only its offset along
                        // the side direction.
                        secPt.Project(plane, secBeam.PhysicalCSMid.XAxis);
                        plane.CreateFromPointAndNormal(startPlPt, PlTopDir);
                        secPt.Project(plane, PlTopDir);
                        dDistBtwPlateAndBeamSec = startPlPt.DistanceTo(secPt);

                        IPoint3d highestPt;
                        Utils.getHighestPt(startPlPt, secPt, PlSideDir, out highestPt);

                        // When the secondary point is the higher of the two along the side
                        // direction, the distance is negated.
                        if (Utils.Equals(highestPt.x, secPt.x) && Utils.Equals(highestPt.y, secPt.y) && Utils.Equals(highestPt.z, secPt.z))
                            dDistBtwPlateAndBeamSec *= -1;
                    }
                }

                dLeftOffset += dDistBtwPlateAndBeamSec;
                // Example: main length 200, secondary width 150 and distance 20 add 20 to the left
                // offset and 30 to the right.
                double dRightofParam = dMainBeamLength - m_dSecBeamWidth - dDistBtwPlateAndBeamSec;
                dRightOffset += dRightofParam;
            }
        }
        /// <summary>
        /// Turns the cope parameters into effective lengths and depths in the m_df cope fields.
        /// Length settings 1 and 2 adjust the length by the main beam's flange overhang or half
        /// web, less the plate offset. Depth settings apply only when both rotation tests report
        /// true. Codes other than 0 and 1 zero the cope, and negative results are clamped to zero.
        /// </summary>
        private void computeCopeData(JointFillerData fillerData)
        {
            IBeam mainBeam = Joint.InputObjects[0] as IBeam;
            IBeam secBeam = Joint.InputObjects[1] as IBeam;

            double dMainBeamH = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataHeight);
            double dMainBeamW = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
            double dMainBeamTW = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataThickness);
            double dMainBeamTF = mainBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataFlange);

            double dSecBeamH = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataHeight);
            double dSecBeamTF = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataFlange); ;
            double dSecBeamW = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataWidth);

            double dVertOffset = fillerData.dPlateClearance + fillerData.dPlateThickness;

            m_dfTopCopeLength = fillerData.dTopCopeLength;
            m_dfTopCopeDepth = fillerData.dTopCopeDepth;
            m_dfBottomCopeLength = fillerData.dBottomCopeLength;
            m_dfBottomCopeDepth = fillerData.dBottomCopeDepth;

            bool bIsTopOfMainBeam;
            Utils.isMainBeamRotated(mainBeam, secBeam, out bIsTopOfMainBeam, true);
            bool bRot;
            Utils.isMainBeamRotated(secBeam, mainBeam, out bRot, true);

            switch (fillerData.nTopCopeSetting4Length)
            {
                case 1:
                    {
                        // local -> overhang
                        m_dfTopCopeLength += (dMainBeamW - dMainBeamTW) / 2 - dVertOffset;
                        break;
                    }
                case 2:
                    {
                        // interior -> gap
                        m_dfTopCopeLength -= (dMainBeamTW / 2 + dVertOffset);
                        break;
                    }
            }
            switch (fillerData.nBottomCopeSetting4Length)
            {
                case 1:
                    {
                        // local -> overhang
                        m_dfBottomCopeLength += (dMainBeamW - dMainBeamTW) / 2 - dVertOffset;
                        break;
                    }
                case 2:
                    {
                        // interior -> gap
                        m_dfBottomCopeLength -= dMainBeamTW / 2 + dVertOffset;
                        break;
                    }
            }

            IVector3d PlTopDir;
            IVector3d Normal;
            IVector3d PlSideDir;
            getPlateDirections(mainBeam, secBeam, out PlTopDir, out Normal, out PlSideDir); // plate

            double dVertDist = Utils.getVerticalMiddleOffset(mainBeam, secBeam, PlTopDir);

            // The nested condition means these depth settings take effect only when both rotation
            // tests report true. Other setting values, including 2, leave the depth parameter
            // unchanged.
            if (bIsTopOfMainBeam)
            {
                if (!bIsTopOfMainBeam || bRot)
                    switch (fillerData.nTopCopeSetting4Depth)
                    {
                        case 0:
                            {
                                // flange maximum -> undercut 
                                m_dfTopCopeDepth += -(dMainBeamH - dSecBeamH) / 2 - dVertDist;
                                break;
                            }
                        case 1:
                            {
                                // gauge line
                                m_dfTopCopeDepth += -(dMainBeamH - dSecBeamH) / 2 + dMainBeamTF - dVertDist;
                                break;
                            }
                        case 3:
                            {
                                // maximum copes -> overmilling
                                m_dfTopCopeDepth = dSecBeamTF + dSecBeamW;
                                break;
                            }
                    }
            }
            if (bIsTopOfMainBeam)
            {
                if (!bIsTopOfMainBeam || bRot)
                    switch (fillerData.nBottomCopeSetting4Depth)
                    {
                        case 0:
                            {
                                // flange maximum -> undercut 
                                m_dfBottomCopeDepth += -(dMainBeamH - dSecBeamH) / 2 + dVertDist;
                                break;
                            }
                        case 1:
                            {
                                // gauge line
                                m_dfBottomCopeDepth += -(dMainBeamH - dSecBeamH) / 2 + dMainBeamTF + dVertDist;
                                break;
                            }
                        case 3:
                            {
                                // maximum copes -> overmilling
                                m_dfBottomCopeDepth = dSecBeamTF + dSecBeamW;
                                break;
                            }
                    }
            }
            // A code 0 cope is zeroed here unless both rotation tests report true; in that case
            // its computed size is kept.
            if (!bIsTopOfMainBeam || (bIsTopOfMainBeam && !bRot))
            {
                if (fillerData.nTopCope == 0)
                {
                    m_dfTopCopeLength = 0;
                    m_dfTopCopeDepth = 0;
                }
                if (fillerData.nBottomCope == 0)
                {
                    m_dfBottomCopeLength = 0;
                    m_dfBottomCopeDepth = 0;
                }
            }

            // overmilling and double planing, so we don't need to calculate the copes
            if (fillerData.nTopCope != 0 && fillerData.nTopCope != 1)
            {
                m_dfTopCopeLength = 0;
                m_dfTopCopeDepth = 0;
            }
            if (fillerData.nBottomCope != 0 && fillerData.nBottomCope != 1)
            {
                m_dfBottomCopeLength = 0;
                m_dfBottomCopeDepth = 0;
            }

            // Clamping keeps the later subtractions in getWeldLengths and
            // getVerticalDistBtwPlateAndBeam from using negative cope sizes.
            if (m_dfTopCopeLength < 0)
                m_dfTopCopeLength = 0;
            if (m_dfTopCopeDepth < 0)
                m_dfTopCopeDepth = 0;
            if (m_dfBottomCopeLength < 0)
                m_dfBottomCopeLength = 0;
            if (m_dfBottomCopeDepth < 0)
                m_dfBottomCopeDepth = 0;
        }
        /// <summary>
        /// Computes the weld lengths between the secondary beam end and the plate on the top
        /// flange, bottom flange and web. For I, U, T and C profiles the web length depends on how
        /// the plate height and the offset from Utils.getDistPlFromUpperFl_SSEndPLate overlap the
        /// section, less the copes. An uncoped flange gets its full outline. The method reads
        /// m_dfPlateHeight and the cope fields.
        /// </summary>
        private void getWeldLengths(out double dWeldLengthOnFlangeTop, out double dWeldLengthOnFlangeBottom, out double dWeldLengthOnWeb)
        {
            dWeldLengthOnFlangeTop = 0;  //in AST document units
            dWeldLengthOnFlangeBottom = 0;  //in AST document units
            dWeldLengthOnWeb = 0;  // in AST document units

            double dDist = 0;
            Utils.getDistPlFromUpperFl_SSEndPLate(Joint, this.Joint.InputObjects[0] as IStraightBeam,
                this.Joint.InputObjects[1] as IStraightBeam, ref dDist); //in AST docunits

            IBeam beam = this.Joint.InputObjects[1] as IBeam;
            double dBeamFlangeThick = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataFlange);
            double dBeamWebThick = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataThickness);
            double dBeamHeight = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataHeight);
            double dBeamWidth = beam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);

            string sType = Utils.getBeamType(beam);
            bool bIsOnUpperFlange = true;

            // For T profiles, the body is intersected with a line along local Z. The first point
            // after sorting along global Z is compared with the first after sorting along local Z;
            // if they coincide within 1e-6, the flange is flagged as not upper.
            if (sType == "T")
            {
                DSCGEOMCOMLib.Vector3d t_thePerpMainDir = new DSCGEOMCOMLib.Vector3dClass();
                t_thePerpMainDir.Create(0, 0, 1);
                IVector3d t_vMainPerpDir = beam.PhysicalCSMid.ZAxis;
                try
                {
                    IAstModeler t_BeamModeler = beam.getAstModeler(eBodyContext.eBC_VolumeAndCuts);
                    IPoint3d t_MainCenter = beam.PhysicalCSMid.Origin;
                    DSCGEOMCOMLib.Line3d t_theMainPerpCL = new DSCGEOMCOMLib.Line3dClass();
                    t_theMainPerpCL.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)t_MainCenter, (DSCGEOMCOMLib.Vector3d)t_vMainPerpDir);
                    IPoint3dArray t_pMainPointsArray = t_BeamModeler.intersectWithLine((ILine3d)t_theMainPerpCL);
                    Utils.SortPoints(ref t_pMainPointsArray, (IVector3d)t_thePerpMainDir);

                    if (t_pMainPointsArray.Count != 0)
                    {
                        IPoint3d t_pLowestPoint = t_pMainPointsArray[0];
                        Utils.SortPoints(ref t_pMainPointsArray, t_vMainPerpDir);
                        IPoint3d t_pHighestPoint = t_pMainPointsArray[0];

                        if (t_pLowestPoint.DistanceTo(t_pHighestPoint) < 1e-6)
                        {
                            bIsOnUpperFlange = false;
                        }
                    }
                }
                catch (Exception)  // poorly modeler
                {
                    // Fallback: a local Z pointing more than 90 degrees away from global up flags
                    // the flange as not upper.
                    if (t_vMainPerpDir.GetAngle((IVector3d)t_thePerpMainDir) > Math.PI / 2)
                        bIsOnUpperFlange = false;
                }
            }

            if (sType == "I" || sType == "U" || sType == "T" || sType == "C")
            {
                // Taken when the offset is below 1e-6 or below the flange thickness.
                if (dDist < 0 || dDist < 1e-6 || (dDist > 0 && dDist < dBeamFlangeThick))
                {
                    // The plate reaches past the whole depth, so the web is welded between the
                    // flanges, or below the single flange for a T.
                    if (m_dfPlateHeight > dBeamHeight - dBeamFlangeThick + Math.Abs(dDist))
                    {
                        if (sType != "T")
                            dWeldLengthOnWeb += (dBeamHeight - 2 * dBeamFlangeThick);
                        else
                            dWeldLengthOnWeb += (dBeamHeight - dBeamFlangeThick);

                        // A top cope removes its depth less one flange from the web weld; without
                        // it the top flange gets its outline. Example: width 150, web 8 and flange
                        // 12 give 2 × 150 - 8 + 2 × 12 = 316.
                        if (m_dfTopCopeDepth > 0 && m_dfTopCopeLength > 0)
                        {
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange != false))
                                dWeldLengthOnWeb -= (m_dfTopCopeDepth - dBeamFlangeThick);
                            else
                                dWeldLengthOnWeb -= m_dfTopCopeDepth;
                        }
                        else
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange != false))
                                dWeldLengthOnFlangeTop += 2 * dBeamWidth - dBeamWebThick + 2 * dBeamFlangeThick;

                        if (m_dfBottomCopeDepth > 0 && m_dfBottomCopeLength > 0)
                        {
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange == false))
                                dWeldLengthOnWeb -= (m_dfBottomCopeDepth - dBeamFlangeThick);
                            else
                                dWeldLengthOnWeb -= m_dfBottomCopeDepth;
                        }
                        else
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange == false))
                                dWeldLengthOnFlangeBottom += 2 * dBeamWidth - dBeamWebThick + 2 * dBeamFlangeThick;
                    }
                    else // stir pe inaltimea placii
                    {
                        // For a shorter plate, the web weld covers the plate height shifted by the
                        // offset, less the flange when one sits on top.
                        if (sType != "T" || (sType == "T" && bIsOnUpperFlange != false))
                            dWeldLengthOnWeb += (m_dfPlateHeight + dDist - dBeamFlangeThick);
                        else
                            dWeldLengthOnWeb += (m_dfPlateHeight + dDist);
                        // good know that the copes and the plate weld length has no overlappings
                        if (m_dfTopCopeDepth > 0 && m_dfTopCopeLength > 0)
                        {
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange != false))
                                dWeldLengthOnWeb -= (m_dfTopCopeDepth - dBeamFlangeThick);
                            else
                                dWeldLengthOnWeb -= m_dfTopCopeDepth;
                        }
                        else
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange != false))
                                dWeldLengthOnFlangeTop += 2 * dBeamWidth - dBeamWebThick + 2 * dBeamFlangeThick;

                        if (m_dfBottomCopeDepth > 0 && m_dfBottomCopeLength > 0)
                        {
                            // With a bottom cope the web weld is capped at the depth left between
                            // the two copes. Example: height 400 with copes of 40 and 30 caps it
                            // at 330.
                            double dMaxToWeld = dBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
                            if (dWeldLengthOnWeb > dMaxToWeld)
                                dWeldLengthOnWeb = dMaxToWeld;
                        }
                    }
                }
                else // nu pune sudura pe cele doua sub-talpi from main beam
                {
                    // The offset reaches the flange or beyond, so the weldable depth is the height
                    // minus the offset. One flange is also subtracted, except for a T whose flange
                    // is on the upper side.
                    double dMaxWelded = 0;
                    if (sType != "T" || (sType == "T" && bIsOnUpperFlange == false))
                        dMaxWelded += dBeamHeight - dDist - dBeamFlangeThick;
                    else
                        dMaxWelded += dBeamHeight - dDist;
                    // When the plate fits, its full height is welded, reduced by the part of a top
                    // cope deeper than the offset. Example: a cope depth of 50 with an offset of
                    // 20 removes 30.
                    if (m_dfPlateHeight <= dMaxWelded)
                    {
                        dWeldLengthOnWeb = m_dfPlateHeight;

                        if (m_dfTopCopeDepth > 0 && m_dfTopCopeLength > 0)
                        {
                            if (m_dfTopCopeDepth > dDist)
                                dWeldLengthOnWeb -= (m_dfTopCopeDepth - dDist);
                        }
                        if (m_dfBottomCopeDepth > 0 && m_dfBottomCopeLength > 0)
                        {
                            double dMaxToWeld = dBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
                            if (dWeldLengthOnWeb > dMaxToWeld)
                                dWeldLengthOnWeb = dMaxToWeld;
                        }
                    }
                    else
                    {
                        // When the plate is taller than the weldable depth, the weld stops at
                        // dMaxWelded. Without a bottom cope, the bottom flange outline is added.
                        dWeldLengthOnWeb += dMaxWelded;

                        if (m_dfTopCopeDepth > 0 && m_dfTopCopeLength > 0)
                        {
                            if (m_dfTopCopeDepth > dDist)
                                dWeldLengthOnWeb -= (m_dfTopCopeDepth - dDist);
                        }
                        if (m_dfBottomCopeDepth > 0 && m_dfBottomCopeLength > 0)
                        {
                            double dMaxToWeld = dBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
                            if (dWeldLengthOnWeb > dMaxToWeld)
                                dWeldLengthOnWeb = dMaxToWeld;
                        }
                        else
                            if (sType != "T" || (sType == "T" && bIsOnUpperFlange == false))
                                dWeldLengthOnFlangeBottom += 2 * dBeamWidth - dBeamWebThick + 2 * dBeamFlangeThick;
                    }
                }
                // Only the web length is doubled, for the welds on both sides of the web; the
                // flange lengths are not.
                dWeldLengthOnWeb *= 2; // for 2 welds
            }
            else
            {
                // Any other profile type is welded around the outer polygon, moved into the beam's
                // start coordinate system. Its full perimeter becomes the web length, and both
                // flange lengths stay zero.
                AstSTEELAUTOMATIONLib.IProfType profType = beam.getProfType();
                AstSTEELAUTOMATIONLib.IAugPolygon3d augpoly = profType.getOuterAugPolygon(false, 0.0001, false, false); //for welding
                AstSTEELAUTOMATIONLib.IMatrix3d matToLCS = beam.getMatSysAsXY2Sys(); 
                ICS3d theOuterLocalSys = beam.get_PhysicalCSAt(eBeamEnd.eBE_Start);
                IMatrix3d theMatrix = theOuterLocalSys.Matrix3d;
                augpoly.TransformBy(matToLCS);
                augpoly.TransformBy(theMatrix);
                dWeldLengthOnWeb = augpoly.Perimeter;
            }
        }

        /// <summary>
        /// Builds the rectangular bolt pattern and sets m_dfPlateHeight and m_dfPlateWidth to the
        /// sums of its row and column distances. Example: one group of 2 bolts with start 40,
        /// spacing 80 and end 40 gives rows 40, 80, 40 and a height of 160. Edges of 30 and a
        /// centre of 90 with 2 columns give a width of 150.
        /// </summary>
        private void getBoltPattern(JointFillerData fillerData, out RectangularBoltPattern BoltPattern)
        {
            double dHrEdgeDist1 = fillerData.dHrEdgeDist1;
            double dHrEdgeDist2 = fillerData.dHrEdgeDist2;            
            // Layout 0 centres the secondary beam on the plate. Example: plate width 200 and
            // secondary width 150 give edge distances of 25.
            if (fillerData.nHorizLayout == 0)
            {
                dHrEdgeDist1 = (fillerData.dPlateWidth - m_dSecBeamWidth) / 2;
                dHrEdgeDist2 = (fillerData.dPlateWidth - m_dSecBeamWidth) / 2;
            }

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nNoBoltsGr1 + fillerData.nNoBoltsGr2 + fillerData.nNoBoltsGr3,
                fillerData.nNoCols, fillerData.dBoltDiameter, 2);

            int nRow = 0;
            int nCol = 0;
            // Scratch buffer with room for 50 row distances; nRow counts how many are used.
            double[] Dist = new double[50];

            // fill the 0.5 dim
            if (fillerData.nVertLayout != 1)
            {
                // The first distance is the start distance of the first group that has bolts, or
                // dLayoutDist when nVertLayout is 1.
                if (fillerData.nNoBoltsGr1 != 0)
                {
                    Dist[nRow++] = fillerData.dStartDistGr1;
                }
                else if (fillerData.nNoBoltsGr2 != 0)
                {
                    Dist[nRow++] = fillerData.dStartDistGr2;
                }
                else
                {
                    Dist[nRow++] = fillerData.dStartDistGr3;
                }
            }
            else
            {
                Dist[nRow++] = fillerData.dLayoutDist;
            }
            for (int j = 1; j < fillerData.nNoBoltsGr1; j++)
                Dist[nRow++] = fillerData.dIntermDistGr1;
            // A gap between groups is added only when an earlier group has bolts, so empty groups
            // add nothing.
            if (fillerData.nNoBoltsGr2 != 0 && fillerData.nNoBoltsGr1 != 0)
                Dist[nRow++] = fillerData.dStartDistGr2;
            for (int j = 1; j < fillerData.nNoBoltsGr2; j++)
                Dist[nRow++] = fillerData.dIntermDistGr2;
            if (fillerData.nNoBoltsGr3 != 0)
                if (fillerData.nNoBoltsGr1 != 0 || fillerData.nNoBoltsGr2 != 0)
                    Dist[nRow++] = fillerData.dStartDistGr3;
            for (int j = 1; j < fillerData.nNoBoltsGr3; j++)
                Dist[nRow++] = fillerData.dIntermDistGr3;
            Dist[nRow++] = fillerData.dEndDist;

            // A pattern with a single row slot receives the sum of all distances. Otherwise the
            // distances are copied in order, or in reverse when nPlateHeightBy is neither 0 nor 2.
            if (BoltPattern.IntermedDistRows.Length == 1)
            {
                for (int i = 0; i < nRow; i++)
                    BoltPattern.IntermedDistRows[0] += Dist[i];
            }
            else if (fillerData.nPlateHeightBy == 0 || fillerData.nPlateHeightBy == 2) // measure from center or beam flange
            {
                for (int i = 0; i < nRow; i++)
                {
                    BoltPattern.IntermedDistRows[i] = Dist[i];
                }
            }
            else
            {
                for (int i = nRow - 1; i >= 0; i--)
                {
                    BoltPattern.IntermedDistRows[nRow - 1 - i] = Dist[i];
                }
            }

            BoltPattern.IntermedDistCols[nCol++] = dHrEdgeDist1;

            // With nNoCols = 2 these loops add nothing, so only edge, centre and edge are written;
            // with 4, each side also gets one dHrIntermDist.
            for (int j = 1; j < fillerData.nNoCols / 2; j++)
                BoltPattern.IntermedDistCols[nCol++] = fillerData.dHrIntermDist;

            BoltPattern.IntermedDistCols[nCol++] = fillerData.dBoltsCenterDist;

            for (int j = 1; j < fillerData.nNoCols / 2; j++)
                BoltPattern.IntermedDistCols[nCol++] = fillerData.dHrIntermDist;

            BoltPattern.IntermedDistCols[nCol++] = dHrEdgeDist2;

            // Hole entries 0 and 1 follow slotted part codes 1 and 2, and code 3 slots both. A
            // slot takes dSlotLength and dSlotOffset along its direction and the diameter plus
            // tolerance across it. A round hole uses the diameter plus tolerance both ways, with
            // no offset.
            for (int i = 0; i < 2; i++)
            {
                if (((i == 0) && ((fillerData.nSlottedPart == 1) || (fillerData.nSlottedPart == 3))) ||
                    ((i == 1) && ((fillerData.nSlottedPart == 2) || (fillerData.nSlottedPart == 3))))
                {
                    if (fillerData.nSlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dBoltDiameter + fillerData.dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }

            // Reset before summing so a repeated CheckJoint does not add to the sizes of an
            // earlier run.
            m_dfPlateHeight = 0;
            m_dfPlateWidth = 0;
            for (int i = 0; i < BoltPattern.IntermedDistRows.Length; i++)
                m_dfPlateHeight += BoltPattern.IntermedDistRows[i];

            for (int i = 0; i < BoltPattern.IntermedDistCols.Length; i++)
                m_dfPlateWidth += BoltPattern.IntermedDistCols[i];
        }
        /// <summary>
        /// Builds the plate's top, normal and side directions. In both branches the normal is the
        /// negated Z axis of the secondary beam's cut coordinate system, and side is normal cross
        /// top. The frame is rotated by -90 degrees about its normal when the secondary-versus-main
        /// rotation test reports true.
        /// </summary>
        private void getPlateDirections(IBeam mainBeam, IBeam secBeam,
            out IVector3d vPlTopDir, out IVector3d vPlNorm, out IVector3d vPlSideDir)
        {
            vPlTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d higher = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            higher.Create(0, 0, 1);

            ICS3d csPlatePos = (ICS3d)new DSCGEOMCOMLib.CS3dClass();
            IVector3d vPlTopDirLin;
            IVector3d vPlNormLin = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d vPlSideDirLin = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            IPoint3d startMainBeam = mainBeam.StartPoint;
            IPoint3d endMainBeam = mainBeam.EndPoint;

            ICS3d csEnd = null; ICS3d csStart = null;
            eBeamEnd cutCsEnd = default(eBeamEnd); eBeamEnd cutCsStart = default(eBeamEnd);

            // When the main beam's end points differ in height, top runs from the lower end point
            // to the higher one.
            if (!Utils.Equals(startMainBeam.z, endMainBeam.z))
            {
                IPoint3d highestPt;
                Utils.getHighestPt(startMainBeam, endMainBeam, higher, out highestPt);
                // higher is flipped to find the lowest end point and then flipped back.
                higher.Multiply(-1);
                IPoint3d smallestPt;
                Utils.getHighestPt(startMainBeam, endMainBeam, higher, out smallestPt);
                higher.Multiply(-1);

                vPlTopDirLin = highestPt.Subtract(smallestPt); // dir of plate as direction on the column

                secBeam.getCutOuterCS(true, mainBeam, ref csStart, ref csEnd, ref cutCsStart, ref cutCsEnd, true);
                vPlNormLin = csStart.ZAxis;
                vPlNormLin.Multiply(-1);
            }
            else
            {
                // For a level main beam, top becomes global up cross the normal, then negated. If
                // the two are parallel, the main beam direction is kept and negated instead.
                vPlTopDirLin = endMainBeam.Subtract(startMainBeam);

                bool bIsRotated;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bIsRotated, true);

                if (bIsRotated)
                    vPlNormLin = mainBeam.PhysicalCSStart.YAxis;
                else
                    vPlNormLin = mainBeam.PhysicalCSStart.ZAxis;

                secBeam.getCutOuterCS(true, mainBeam, ref csStart, ref csEnd, ref cutCsStart, ref cutCsEnd, true);
                vPlNormLin = csStart.ZAxis;
                vPlNormLin.Multiply(-1);

                bool bParallel = higher.IsParallelWith(vPlNormLin);
                if (!bParallel)
                    vPlTopDirLin = higher.CrossProduct(vPlNormLin);
                vPlTopDirLin.Multiply(-1);
            }

            vPlSideDirLin = vPlNormLin.CrossProduct(vPlTopDirLin);
            // The frame's origin is the cut coordinate system's origin; only the three axes are
            // returned.
            csPlatePos.Origin = csStart.Origin;
            csPlatePos.XAxis = vPlTopDirLin;
            csPlatePos.YAxis = vPlSideDirLin;
            csPlatePos.ZAxis = vPlNormLin;
            bool bRotX = false;
            Utils.isMainBeamRotated(secBeam, mainBeam, out bRotX, true);
            if (bRotX)
                csPlatePos.RotateCSAroundZ(-Math.PI / 2);

            vPlTopDir.setFrom(csPlatePos.XAxis);
            vPlNorm.setFrom(csPlatePos.ZAxis);
            vPlSideDir.setFrom(csPlatePos.YAxis);
        }
        /// <summary>
        /// Reads every joint parameter into fillerData, falling back to defaults when a parameter
        /// is absent. The defaults for edge distance, spacing and slot length are based on the
        /// default bolt diameter, not the joint's BoltsDiameter.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            double dBoltDiameter = (double)Utils.getDefaultDBL("C401_Diameter");
            // The default distances are the minimum-distance factors times the default diameter,
            // passed to Utils.roundValueUp with 5.
            double dHrEdgeDist = Utils.roundValueUp(
                    (double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dBoltDiameter, 5);
            double dHrIntermDist = Utils.roundValueUp(
                    (double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dBoltDiameter, 5);

            fillerData.dHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");

            fillerData.dBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", dBoltDiameter);
            fillerData.sBoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard",
                Utils.getDefaultSTR("C401_Norm"));
            fillerData.sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial",
                Utils.getDefaultSTR("C401_Material"));
            fillerData.nBoltsOnGaugeLines = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLines", (int)1);
            fillerData.dBoltsCenterDist = (double)Utils.getJointParameter(m_joint, "CenterDistance", (double)75);
            // With gauge lines on (the default is 1), the CenterDistance parameter is replaced by
            // the main beam's gauge line distance.
            if (fillerData.nBoltsOnGaugeLines == 1)
                Utils.GetGaugeLinesDist(this.Joint.InputObjects[0] as IBeam, out fillerData.dBoltsCenterDist, false);
            // The parameter counts bolts per side; the stored column count is twice that.
            fillerData.nNoCols = 2 * (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", (int)1);
            fillerData.dHrIntermDist = (double)Utils.getJointParameter(m_joint, "IntermedDist", dHrIntermDist);
            fillerData.dHrEdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", dHrEdgeDist);
            fillerData.dHrEdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", dHrEdgeDist);
            fillerData.dOffsetFromCenter = (double)Utils.getJointParameter(m_joint, "OffsetFromCenter", (double)0);
            fillerData.nHorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", (int)2);
            fillerData.dPlateWidth = (double)Utils.getJointParameter(m_joint, "Width", (double)100);
            fillerData.dPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness",
                (double)Utils.getDefaultDBL("C300_Thickness"));
            fillerData.dPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", (double)0);
            fillerData.nVertLayout = (int)Utils.getJointParameter(m_joint, "VertLayout", (int)0);
            fillerData.dLayoutDist = (double)Utils.getJointParameter(m_joint, "LayoutDist", (double)-30);
            fillerData.nPlateHeightBy = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", (int)0);
            fillerData.dPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", (double)100);
            fillerData.nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", (int)2);
            fillerData.nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", (int)0);
            fillerData.nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", (int)0);
            fillerData.dStartDistGr1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dHrEdgeDist);
            fillerData.dStartDistGr2 = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", (double)30);
            fillerData.dStartDistGr3 = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", (double)30);
            // The group 1 spacing defaults to twice the minimum spacing; groups 2 and 3 default to
            // the minimum spacing itself.
            fillerData.dIntermDistGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", (double)2 * dHrIntermDist);
            fillerData.dIntermDistGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", (double)dHrIntermDist);
            fillerData.dIntermDistGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", (double)dHrIntermDist);
            fillerData.dEndDist = (double)Utils.getJointParameter(m_joint, "EndDistance", dHrEdgeDist);
            fillerData.nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", (int)0);
            fillerData.nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", (int)0);
            fillerData.dSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", (double)0);
            fillerData.dSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", (double)2 * dBoltDiameter);
            double dThickness = (double)Utils.getDefaultDBL("C800_Thickness");
            // All three weld thicknesses share the C800_Thickness default.
            fillerData.dWeldThicknessWeb = (double)Utils.getJointParameter(m_joint, "Sec1Web", (double)dThickness);
            fillerData.dWeldThicknessFlangeTop = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", (double)dThickness);
            fillerData.dWeldThicknessFlangeBottom = (double)Utils.getJointParameter(m_joint, "Sec1FlBottom", (double)dThickness);
            fillerData.nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope1", (int)0);
            fillerData.nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope1", (int)0);
            fillerData.dTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength1", (double)5);
            fillerData.dTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth1", (double)10);
            fillerData.dBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength1", (double)5);
            fillerData.dBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth1", (double)10);
            fillerData.nTopCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "TopCopeSettingHoriz1", (int)1);
            fillerData.nTopCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "TopCopeSettingVert1", (int)1);
            fillerData.nBottomCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingHoriz1", (int)1);
            fillerData.nBottomCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingVert1", (int)1);
        }

        /// <summary>
        /// Loads the state for one run: design system, bolt thread condition, report format,
        /// per-case forces and their projections at the main beam, materials, and the secondary
        /// beam's measured height and width. The arrays take the case count returned by
        /// Utils.computeTheEfforts, which keeps every check's index in range.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            bShowLoadCaseName = true;

            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            int lBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (int)0);
            if (lBoltThreadCondition == 0)
                m_BoltThreadCondition = eBoltThreadCondition.Threaded;
            else
                m_BoltThreadCondition = eBoltThreadCondition.Unthreaded;

            int nSel = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat",
                Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nSel == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this),
                m_joint.UseDetailedTorsors, out m_dfM, out m_dfN, out m_dfV, out m_sCaseName, 1);
            // The projected arrays are sized after computeTheEfforts so their length matches the
            // case count.
            m_dfN_proj = new double[m_sCaseName.Length];
            m_dfV_proj = new double[m_sCaseName.Length];
            // A single case whose name starts with SimpleMax gets no chapter heading in
            // CheckJoint.
            if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                bShowLoadCaseName = false;
            double a1, b1, c1, d1;
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                Utils.getCombinedForcesDataAtMain(Joint.InputObjects[0] as IBeam, Joint.InputObjects[1] as IBeam, null, m_dfN[i], m_dfV[i], 0, 0,
                    out m_dfN_proj[i], out m_dfV_proj[i], out a1, out b1, out c1, out d1);
            }

            string sMat = Utils.getDefaultSTR("C300_Material");

            m_MainBeamMaterial = new Material((Joint.InputObjects[0] as IEqualPartObject).Material.ToString());
            m_SecBeamMaterial = new Material((Joint.InputObjects[1] as IEqualPartObject).Material.ToString());

            if (bUsedForChecking)
            {
                string sMatPlate = sMat;

                // Each created object with the Endplate role overwrites the plate material, so the
                // last one found wins; with none, C300_Material is used.
                for (int i = 0; i < Joint.CreatedObjects.Count; i++)
                {
                    if (Joint.CreatedObjects[i].RoleObject.Name.ToString() == "Endplate")
                    {
                        sMatPlate = (Joint.CreatedObjects[i] as IEqualPartObject).Material.ToString();
                    }
                }
                m_PlateMaterial = new Material(sMatPlate);
            }
            else
            {
                m_PlateMaterial = new Material(sMat);
            }

            // These calls also set m_dSecBeamFlangeThick and m_dSecBeamWebThick as side effects.
            m_dSecBeamHeight = getSecBeamHeightAtShortening();
            m_dSecBeamWidth = getSecBeamWidthAtShortening();
        }

        /// <summary>
        /// Measures the secondary beam's height where it is cut against the main beam, starting
        /// from the catalogue values. The solid is intersected along local Z, and the outermost
        /// points, projected onto the cut plane along local X, give the height. With more points,
        /// the inner gaps at each end give flange thicknesses, and the smaller one is kept.
        /// </summary>
        private double getSecBeamHeightAtShortening()
        {
            IStraightBeam mainBeam = Joint.InputObjects[0] as IStraightBeam;
            IStraightBeam secBeam = Joint.InputObjects[1] as IStraightBeam;

            double secBeamHeight = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
            m_dSecBeamFlangeThick = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataFlange);

            ICS3d csStart = null; ICS3d csEnd = null;
            eBeamEnd cutCsEnd = default(eBeamEnd); eBeamEnd cutCsStart = default(eBeamEnd);
            secBeam.getCutOuterCS(false, mainBeam as IBeam, ref csStart, ref csEnd, ref cutCsStart, ref cutCsEnd, true);

            try
            {
                IAstModeler modeler = secBeam.getAstModeler(eBodyContext.eBC_VolumeAndCuts);
                IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                plane.CreateFromPointAndNormal(csStart.Origin, csStart.ZAxis);
                ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                line.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, secBeam.PhysicalCSMid.ZAxis);
                IPoint3dArray arr = modeler.intersectWithLine(line);

                if (arr.Count > 1)
                {
                    Utils.SortPoints(ref arr, secBeam.PhysicalCSMid.ZAxis);
                    IPoint3d pt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    pt1.setFrom(arr[0]);
                    pt2.setFrom(arr[arr.Count - 1]);
                    pt1.Project(plane, secBeam.PhysicalCSMid.XAxis);
                    pt2.Project(plane, secBeam.PhysicalCSMid.XAxis);
                    secBeamHeight = pt1.DistanceTo(pt2);

                    if (arr.Count > 2)
                    {
                        IPoint3d pt3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pt4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        double flange1 = double.MaxValue;
                        double flange2 = double.MaxValue;


                        pt3.setFrom(arr[1]);
                        pt3.Project(plane, secBeam.PhysicalCSMid.XAxis);
                        flange1 = pt1.DistanceTo(pt3);

                        if (arr.Count > 3)
                        {
                            pt4.setFrom(arr[2]);
                            pt4.Project(plane, secBeam.PhysicalCSMid.XAxis);
                            flange2 = pt4.DistanceTo(pt2);
                        }

                        m_dSecBeamFlangeThick = Math.Min(flange1, flange2);
                    }
                }
            }
            catch(Exception)
            {
                IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                plane.CreateFromPointAndNormal(csStart.Origin, csStart.ZAxis);
                IVector3d vect = secBeam.PhysicalCSMid.XAxis;
                vect.Project(plane);
                // Fallback: the height and flange are divided by the sine of the angle between
                // local X and its projection onto the cut plane, when that sine exceeds 1e-6.
                // Example: a sine of 0.5 doubles both.
                double dAngle = Math.Sin(vect.GetAngle(secBeam.PhysicalCSMid.XAxis));
                if (dAngle > 1e-6)
                {
                    secBeamHeight /= dAngle;
                    m_dSecBeamFlangeThick /= dAngle;
                }
            }

            return secBeamHeight;
        }

        /// <summary>
        /// Works like getSecBeamHeightAtShortening but along local Y, giving the width and web
        /// thickness. It uses the eBC_Volume body context, and its fallback divides by the sine of
        /// the angle between the projected Y axis and local X.
        /// </summary>
        private double getSecBeamWidthAtShortening()
        {
            IStraightBeam mainBeam = Joint.InputObjects[0] as IStraightBeam;
            IStraightBeam secBeam = Joint.InputObjects[1] as IStraightBeam;

            double secBeamWidth = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataOuterHeight);
            m_dSecBeamWebThick = secBeam.getProfType().getGeometricalData(eProfCommonData.eProfCommonDataThickness);

            ICS3d csStart = null; ICS3d csEnd = null;
            eBeamEnd cutCsEnd = default(eBeamEnd); eBeamEnd cutCsStart = default(eBeamEnd);
            secBeam.getCutOuterCS(false, mainBeam as IBeam, ref csStart, ref csEnd, ref cutCsStart, ref cutCsEnd, true);

            try
            {
                IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                plane.CreateFromPointAndNormal(csStart.Origin, csStart.ZAxis);
                IAstModeler modeler = secBeam.getAstModeler(eBodyContext.eBC_Volume);
                ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                line.CreateFromVectorAndPoint(secBeam.PhysicalCSMid.Origin, secBeam.PhysicalCSMid.YAxis);
                IPoint3dArray arr = modeler.intersectWithLine(line);

                if (arr.Count > 1)
                {
                    Utils.SortPoints(ref arr, secBeam.PhysicalCSMid.YAxis);
                    IPoint3d pt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    pt1.setFrom(arr[0]);
                    pt2.setFrom(arr[arr.Count - 1]);
                    pt1.Project(plane, secBeam.PhysicalCSMid.XAxis);
                    pt2.Project(plane, secBeam.PhysicalCSMid.XAxis);
                    secBeamWidth = pt1.DistanceTo(pt2);

                    if (arr.Count > 2)
                    {
                        IPoint3d pt3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d pt4 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        double flange1 = double.MaxValue;
                        double flange2 = double.MaxValue;


                        pt3.setFrom(arr[1]);
                        pt3.Project(plane, secBeam.PhysicalCSMid.XAxis);
                        flange1 = pt1.DistanceTo(pt3);

                        if (arr.Count > 3)
                        {
                            pt4.setFrom(arr[2]);
                            pt4.Project(plane, secBeam.PhysicalCSMid.XAxis);
                            flange2 = pt4.DistanceTo(pt2);
                        }

                        m_dSecBeamWebThick = Math.Min(flange1, flange2);
                    }
                }
            }
            catch (Exception)
            {
                IPlane plane = (IPlane)new DSCGEOMCOMLib.planeClass();
                plane.CreateFromPointAndNormal(csStart.Origin, csStart.ZAxis);
                IVector3d vect = secBeam.PhysicalCSMid.YAxis;
                vect.Project(plane);
                double dAngle = Math.Sin(vect.GetAngle(secBeam.PhysicalCSMid.XAxis));
                if (dAngle > 1e-6)
                {
                    secBeamWidth /= dAngle;
                    m_dSecBeamWebThick /= dAngle;
                }
            }

            return secBeamWidth;
        }

        /// <summary>
        /// Returns null until setInputBeamData has run.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString ;
            }
        }

        /// <summary>
        /// Opens the report with the standard chapter and one section per beam giving profile name,
        /// identifier and material. It needs the materials from setDefaultValues and creates the
        /// formatter used later for load-case headings.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(this.Joint.Units));

            Report.AddChapter(Prompts.Instance["Standard"]);
            string sSecStringData = "";
            string beamAstId = "";
            beamAstId = Utils.GetAstID(Joint, this.Joint.InputObjects[0] as IBeam); //getuin the ast id                      
            sSecStringData = (this.Joint.InputObjects[0] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"],
                sSecStringData, beamAstId, m_MainBeamMaterial.MaterialRunName));

            beamAstId = Utils.GetAstID(Joint, this.Joint.InputObjects[1] as IBeam); //getuin the ast id
            sSecStringData = (this.Joint.InputObjects[1] as IBeam).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"],
                sSecStringData, beamAstId, m_SecBeamMaterial.MaterialRunName));
        }

        #endregion
    }
}
