using System;
using AstSTEELAUTOMATIONLib;
using ValsaVel;

namespace CyvaBex
{
    public enum eDetailedReportFormat
    {
        RTF,
        JPEG_Format = RTF,
        HTML
    };
    
    /// <summary>
    /// Implementation of the Triple Gusset Joint Design.
    /// </summary>
    public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        ///  Calculate Y axis and the CS when the input guss plate is attached to the top of plate.
        ///  Method called only when there is more than one gusset plate.
        /// </summary>
        /// <param name="BeamEnd"></param>
        /// <param name="nDiagIndex">index of the gusset in 0..dim-1</param>
        /// <param name="cs">(out) CS associated with the top of the beam profile</param>
        private void getCoordSystemForTopOfBeamRotated(eBeamEnd BeamEnd, int nDiagIndex, out ICS3d cs)
        {
            // Initialisations
            cs = (ICS3d)new DSCGEOMCOMLib.CS3dClass();
            IVector3d YAxis = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d ZAxis = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d XAxis = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d OX = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d OY = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d OZ = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            // Unit vectors along the global axes, used only to find which global axes the beam's Y
            // axis is perpendicular to.
            OX.Create(1, 0, 0);
            OY.Create(0, 1, 0);
            OZ.Create(0, 0, 1);

            // Retreive beam profile and CS at beam end
            IBeam beam = (IBeam)m_joint.InputObjects[nDiagIndex];
            // The CS at the requested end of the diagonal, whose Y axis becomes the gusset's
            // second axis after the sign adjustment below.
            ICS3d BeamCS = beam.get_PhysicalCSAt(BeamEnd);
            double coordOutOfSectionPlane = 0;
            double x_inSecPlane = 0, y_inSecPlane = 0, z_inSecPlane = 0;

            // Components are read before any flip, so the test below uses the original sign of the
            // Y axis.
            x_inSecPlane = BeamCS.YAxis.x;
            y_inSecPlane = BeamCS.YAxis.y;
            z_inSecPlane = BeamCS.YAxis.z;

            // find which coord of the XAxis vector is out of the plane
            bool bXInPlane = false, bYInPlane = false, bZInPlane = false;
            // Each flag is true when the Y axis has no component along that global axis. The chain
            // below tests the Z component when it is nonzero, else Y, else X, as
            // getCoordSystemForTopOfBeam does.
            bXInPlane = BeamCS.YAxis.IsPerpendicularTo(OX);
            bYInPlane = BeamCS.YAxis.IsPerpendicularTo(OY);
            bZInPlane = BeamCS.YAxis.IsPerpendicularTo(OZ);
            if (bZInPlane == false)
                coordOutOfSectionPlane = z_inSecPlane;
            else if (bYInPlane == false)
                coordOutOfSectionPlane = y_inSecPlane;
            else if (bXInPlane == false)
                coordOutOfSectionPlane = x_inSecPlane;

            // A small negative tolerance keeps components that are zero within rounding from
            // flipping the axis, so only a clearly negative component reverses it.
            if (coordOutOfSectionPlane < -0.00000001)
            {
                // flip sign of all yaxis coord
                BeamCS.YAxis.Multiply(-1);
            }

            // resulting axis and CS
            BeamCS.YAxis.Normalize();
            // The flipped and normalized beam Y axis is copied, so later changes to BeamCS do not
            // affect YAxis.
            YAxis.setFrom(BeamCS.YAxis); // second axis of the CS of the gusset

            // change sign of xaxis at end2 so that both gussets are coplanar
            if (eBeamEnd.kATEnd2 == BeamEnd)
            {
                // The beam X axis points the other way at end 2, so it is reversed to give the
                // same X direction at both ends.
                BeamCS.XAxis.Multiply(-1);
            }
            BeamCS.XAxis.Normalize();
            XAxis.setFrom(BeamCS.XAxis);
            // Z is built from X × Y to keep the frame right-handed after either axis has been
            // flipped.
            ZAxis = XAxis.CrossProduct(YAxis);
            ZAxis.Normalize();

            // apply these data to the CS of the gusset
            cs.setFrom(BeamCS);
            // The origin comes from BeamCS and the three axes are then replaced, so the output CS
            // sits at the beam end with the adjusted orientation.
            cs.XAxis = XAxis;
            cs.YAxis = YAxis;
            cs.ZAxis = ZAxis;

        }

        /// <summary>
        /// Writes the joint bitmap next to the module output file and adds only the file name, not
        /// the full path, to the report.
        /// </summary>
        private void AddJointPicture(JointDesignReport Report)
        {
            // get input files from workspace and set the name in the report file
            string filePath;
            // Flag 0x2 maps the resource DLL as a data file, so its code is not run and only its
            // bitmap resources are read.
            IntPtr ptResource = (IntPtr)LoadLibraryEx("AstJointsAS51Bitmaps.dll", (IntPtr)0, 0x2); // AST_LOAD_LIBRARY_AS_DATAFILE
            System.Drawing.Bitmap bitmap = System.Drawing.Bitmap.FromResource(ptResource, "TRIPLEGUSSET");
            filePath = m_joint.GetModuleOutputFileName(this);
            // The file format depends on the report format: JPEG for RTF and BMP for HTML, with a
            // matching extension.
            if (eDetailedReportFormat.RTF == m_DetailedReportFormat)
            {
                // RTF format
                filePath = filePath + ".jpg";
                bitmap.Save(filePath, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                // HTML format
                filePath = filePath + ".bmp";
                bitmap.Save(filePath, System.Drawing.Imaging.ImageFormat.Bmp);
            }
            string task_fileGraphJPEG = "";
            // The file name is the text after the last backslash. With no backslash, the whole
            // path is used.
            string[] path = filePath.Split('\\');
            // Split always returns at least one element, so this condition is always true.
            if ((path.Length - 1) > -1)
            {
                task_fileGraphJPEG = path[path.Length - 1];
            }
            // An array element from Split is never null, so AddPicture is always reached.
            if (task_fileGraphJPEG != null)
            {
                Report.AddPicture(task_fileGraphJPEG);
            }
            // free file handle
            FreeLibrary(ptResource);
        }

        /// <summary>
        /// Internal structure for transfer data between module and filler
        /// </summary>
        struct JointFillerData
        {
            // Gusset Plate data
            public double dPlateThickness; // [double] thickness of the gusset plate
            public double dDist2Diag1; // [double] distance from Diag 1 to Gusset plate
            public double dDist2Diag2; // [double] distance from Diag 2 to Gusset plate
            public double dDist2Diag3; // [double] distance from Diag 3 to Gusset plate
            /// <summary>
            /// Int32 fields hold enum values, as named in the bracket beside each field.
            /// </summary>
            public Int32 nGussetPlCentered; // [eGussetPlacement]
            public Int32 nShape; // [eShapeType] shape for plates 1 and 3
            public double dGDDiameter; // [double] diameter of gusetting bolts between diagonal plate and gusset plate
            public string sGDBoltsStandard; // [CString] name of the bolts standard
            public string sGDBoltsMaterial; // [CString] name of the bolts material
            public string sGDBoltsSet; // [CString] name of the bolts set
            public Int32 nGDNoLinesDiag1; // [Int32]  number of bolts lines
            public Int32 nGDNoColumnsDiag1; // [Int32] number of bolts columns
            public Int32 nGDNoLinesDiag2; // [Int32]  number of bolts lines
            public Int32 nGDNoColumnsDiag2; // [Int32] number of bolts columns
            public Int32 nGDNoLinesDiag3; // [Int32]  number of bolts lines
            public Int32 nGDNoColumnsDiag3; // [Int32] number of bolts columns
            public double dDistBoltDiag1;  // [double] distance from the diagonal plate to the first line of bolts
            public double dIntermedDistLines1;  // [double] distance between lines of bolts
            public double dDistBoltGusset1;  // [double] distance from the gusset plate to the first column of bolts
            public double dEdgeDist1;  // [double] distance between columns of bolts
            public double dIntermedDistCols1;  // [double] distance between columns of bolts
            public double dDistBoltDiag2;  // [double] distance from the diagonal plate to the first line of bolts
            public double dIntermedDistLines2;  // [double] distance between lines of bolts
            public double dDistBoltGusset2;  // [double] distance from the gusset plate to the first column of bolts
            public double dEdgeDist2;  // [double] distance between columns of bolts
            public double dIntermedDistCols2;  // [double] distance between columns of bolts
            public double dDistBoltDiag3;  // [double] distance from the diagonal plate to the first line of bolts
            public double dIntermedDistLines3;  // [double] distance between lines of bolts
            public double dDistBoltGusset3;  // [double] distance from the gusset plate to the first column of bolts
            public double dEdgeDist3;  // [double] distance between columns of bolts
            public double dIntermedDistCols3;  // [double] distance between columns of bolts
   
            /// <summary>
            /// The bracketed names on these fields do not match their numeric order, so a field is
            /// identified by its name in brackets and not by its number.
            /// </summary>
            public double dProjection1;// [eNoGussetPlProjectionX] additional projection
            public double dProjection2; // [eNoGussetPlProjectionY] additional projection
            public double dProjection3; // [eMinGussetPlLength] additional projection
            public double dProjection4; // [eMaxVertGussetPlLength] additional projection
            // Gusset plate for parallel joints data
            public Int32 nParallelGussetPlate;    // activate gusset plate for parallel joints definition
            public double dHeight; // height of gusset plate for parallel joint
            public double dProjection8; // [eProjectionXParGP] additional projection
            public double dProjection9; // [eProjectionYParGP] additional projection
            public double dProjection5; // [eMinLength1ParGP] additional projection
            public double dProjection6; // [eMinLength2ParGP] additional projection
            public double dProjection7; // [eMaxLengthParGP] additional projection
            public double dLength; // length of gusset plate for parallel joint
            // Gusset Plate weld definition
            public double dBeamGussetWeldTh; // [double] gusset plate weld thickness - transversal weld
            public Int32 nBeamGussetWeldLocation; // [eMethod]	gusset plate weld location - transversal weld
            public double dDiagGussetWeldTh2; // [double] gusset plate weld thickness - diagonal plate 2 weld
            public Int32 nDiagGussetWeldLocation2; // [eMethod] gusset plate weld location - diagonal plate 2 weld
            public double dWeldLength2; // [double] gusset plate weld length - diagonal plate 2 weld
            public double dDiagGussetWeldTh1; // [double] gusset plate weld thickness - diagonal plate 1 weld
            public Int32 nDiagGussetWeldLocation1; // [eMethod]	gusset plate weld location - diagonal plate 1 weld
            public double dWeldLength1; // [double] gusset plate weld length - diagonal plate 1 weld
            public double dDiagGussetWeldTh3; // [double] gusset plate weld thickness - diagonal plate 3 weld
            public Int32 nDiagGussetWeldLocation3; // [eMethod] gusset plate weld location - diagonal plate 3 weld
            public double dWeldLength3; // [double] gusset plate weld length - diagonal plate 3 weld
            // Beam to gusset plate connection data
            public Int32 nBGConnectionType; // [eBGConnectionType] type of beam - gusset plate connection
            public double dBGDiameter; // [double] diameter of beam / gusset plate connection bolts
            public string sBGBoltsStandard; // [CString] name of the beam / gusset plate connection bolts standard
            public string sBGBoltsMaterial; // [CString] name of the beam / gusset plate connection bolts material
            public string sBGBoltsSet; // [CString] name of the beam / gusset plate connection bolts set
            public Int32 nBoltsInGroup1Along; // nombre de boulons dans Gd sur Axe - Groupe 1
            public double dDist4Gr1; // Distance de l'axe jusqu'au premier boulon - groupe 1
            /// <summary>
            /// Used only when nBGConnectionType is 0, as is dDistBtwGroups.
            /// </summary>
            public Int32 nBoltsInGroup2Along; // nombre de boulons dans Gd sur Axe - Groupe 2 (if nBGConnectionType = 0)
            public double dDist4Gr2; // Distance de l'axe jusqu'au premier boulon - groupe 2
            public Int32 nBoltsPositionAlong; // Position des boulons sur axe
            public double dDistBtwGroups; // distance Between Groups - x (if nBGConnectionType = 0)
            public double dDistGussetBoltAlong; // dist_max_along bolt
            public double dOffset; // [eOffsetX]
            public Int32 nCreateBoltsInside; // are bolts created in the section of the profile ?
            public double dTrusquinage; // [eSquarenessDesignDistX] Section to add to the distance to axis
            public Int32 nNoBoltsAcross; // nombre de boulons en travers
            public double dDistBtwBoltsAcross; // distance Centre-centre entre les boulons - y
            public double dDistGussetBoltAcross; // dist_max_along bolt across
            public Int32 nCreateEndPlatePg9; // are plates 9 or 10 created ?
            public double dThicknessPg9; // [double] Thickness of plate 9 or 10 (i.e. end plate for beam to gusset bolts)
            public Int32 nWidthLayoutPg9;
		    public double dWidthPg9; // [eLienBeamDimX]
            public double dWidthOffset1Pg9; // [eFrontBeamPlateOffset]
            public double dWidthOffset2Pg9; // [eBackBeamPlateOffset]
            public Int32 nHeightLayoutPg9;
            public double dHeightPg9; // [eLienBeamDimY]
            public double dHeightOffset1Pg9; // [eTopBeamPlateOffset]
            public double dHeightOffset2Pg9; // [eBottomBeamPlateOffset]
            // Bolts data
            public Int32 nBoltLayout; // [eBoltLayout] Type of bolt layout
            /// <summary>
            /// 0 means no and 1 means yes, as stated for this flag.
            /// </summary>
            public Int32 nBoltsOnGaugeLine; // Are bolts on gauge lines ? (0 = no, 1 = yes)
            public double dGauge; // [eGaugeLine]
            public double dEdgeDistance1; // [eEdgeDistForm01Y1]
            public double dEdgeDistance2; // [eEdgeDistForm01Y2]
            public double dOffset1; // [eOffsetY1]
            public Int32 nNumberOfBolts; // [eNoBolts]
            public double dIntermediateDistance; // [eIntermediateDist]
            public double dEdgeDistance3; // [eEdgeDistForm01X1]
            public double dEdgeDistance4; // [eEdgeDistForm01X2]
            public double dOffset2; // [eOffsetY2]
            public double dBoltsDiameter; // [double] Diameter of the bolts
            public string sBoltsStandard; // [CString] name of the bolts standard
            public string sBoltsMaterial; // [CString] name of the bolts material
            public string sBoltsSet; // [CString] name of the bolts set
            // Slotted holes
            public Int32 nSlottedParts; // [eSlotPart]
            public Int32 nSlotDirection; // [eDirection]
            public double dSlotOffset; // [eOffset_2]
            public double dSlotLength; // [eLength_2]
            // Stiffeners
            public Int32 nStiffener; // [eStiffener] Plate 10 ?
            public double dStiffThickness; // [eStiffThickness]
        };
    }
}
