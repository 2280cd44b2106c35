/*
 * Adds to the triple gusset joint design a fixed-layout record of joint parameters and two report
 * builders. setInputBeamData builds the unit-aware formatter behind GenericString from the joint's
 * units. It then writes one section for the column and one for each of the three diagonals, taking
 * the beams from fixed positions in the joint's input objects. AddJointPicture pulls a bitmap out
 * of a native resource library, writes it beside the module output file as JPEG or BMP, and adds
 * the bare file name to the report. setInputBeamData has to run before any GenericString.Format
 * call, because it is what stores the formatter GenericString returns.
 */
namespace EC3JointDesign
{
  using AstSTEELAUTOMATIONLib;
  using DotNetRoots;
  using System;
  using System.Drawing;
  using System.Drawing.Imaging;
  using System.Runtime.InteropServices;
  using System.Windows.Forms;

  public partial class TripleGussetDesign : INodeStressAppModule, INodeStressAppModuleExtension
  {

    #region CommonAPI
    /// <summary>
    /// Sequential layout with 8-byte packing keeps the fields in declaration order with at most
    /// 8-byte alignment. Adding, removing or reordering fields therefore changes the memory layout
    /// seen wherever this struct is marshaled.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    private struct JointFillerData
    {
      // Plate geometry
      public double dPlateThickness;
      public double dDist2Diag1;
      public double dDist2Diag2;
      public double dDist2Diag3;
      public double dGap;
      public int nShape;
      public int nGussetPlCentered;

      // Bolts in Diagonals gusset connection
      public double dGDDiameter;
      public String sGDBoltsStandard;
      public String sGDBoltsMaterial;
      public String sGDBoltsSet;
      public int nGDNoLinesDiag1;
      public int nGDNoColumnsDiag1;
      public int nGDNoLinesDiag2;
      public int nGDNoColumnsDiag2;
      public int nGDNoLinesDiag3;
      public int nGDNoColumnsDiag3;
      public double dDistBoltDiag1;
      public double dIntermedDistLines1;
      public double dDistBoltGusset1;
      public double dEdgeDist1;
      public double dIntermedDistCols1;
      public double dDistBoltDiag2;
      public double dIntermedDistLines2;
      public double dDistBoltGusset2;
      public double dEdgeDist2;
      public double dIntermedDistCols2;
      public double dDistBoltDiag3;
      public double dIntermedDistLines3;
      public double dDistBoltGusset3;
      public double dEdgeDist3;
      public double dIntermedDistCols3;
      public double dProjection1;
      public double dProjection2;
      public double dProjection3;
      public double dProjection4;
      public int nParallelGussetPlate;
      public double dHeight;
      public double dProjection8;
      public double dProjection9;
      public double dProjection5;
      public double dProjection6;
      public double dProjection7;
      public double dLength;
      // Gusset Weld dimensions
      public int nDiagGussetWeldLocation1;
      public int nDiagGussetWeldLocation2;
      public int nDiagGussetWeldLocation3;
      public double dDiagGussetWeldTh1;
      public double dDiagGussetWeldTh2;
      public double dDiagGussetWeldTh3;
      public double dWeldLength1;
      public double dWeldLength2;
      public double dWeldLength3;

      public double dBeamGussetWeldTh;

      // Stiffener geometry
      public int nStiffener;
      public double dStiffThickness;

      // Bolts in beam gusset connection
      public int nBGConnectionType;
      // Beam Gusset Bolts
      public double dBGDiameter;
      public String sBGBoltsStandard;
      public String sBGBoltsMaterial;
      public String sBGBoltsSet;
      public int nBoltsInGroup1Along;
      public double dDist4Gr1;
      public int nBoltsInGroup2Along;
      public double dDist4Gr2;
      public int nBoltsPositionAlong;
      public double dDistBtwGroups;
      public double dDistGussetBoltAlong;
      public double dOffset;
      public int nCreateBoltsInside;
      public double dTrusquinage;
      public int nNoBoltsAcross;
      public double dDistBtwBoltsAcross;
      public double dDistGussetBoltAcross;
      // End plate geometry
      public int nCreateEndPlatePg9;
      public double dThicknessPg9;
      public int nWidthLayoutPg9;
      public double dWidthPg9;
      public double dWidthOffset1Pg9;
      public double dWidthOffset2Pg9;
      public int nHeightLayoutPg9;
      public double dHeightPg9;
      public double dHeightOffset1Pg9;
      public double dHeightOffset2Pg9;

      // Bolts on main beam data
      public int nBoltLayout;
      public int nBoltsOnGaugeLine;
      public double dGauge;
      public double dEdgeDistance1;
      public double dEdgeDistance2;
      public double dOffset1;
      public int nNumberOfBolts;
      public double dIntermediateDistance;
      public double dEdgeDistance3;
      public double dEdgeDistance4;
      public double dOffset2;
      public double dBoltsDiameter;
      public String sBoltsStandard;
      public String sBoltsMaterial;
      public String sBoltsSet;

      public int nSlottedParts;
      public int nSlotDirection;
      public double dSlotOffset;
      public double dSlotLength;
    } 

    #endregion CommonAPI

    #region Plate model reporting
    // Model reporting
    private void setInputBeamData(JointDesignReport Report)
    {
      // A new formatter is built on every call from the joint's current Units, so the
      // GenericString.Format calls below render values in the units the joint has now. This line
      // must stay ahead of the first GenericString use.
      m_UnitFormattableString = new UnitFormattableString(new UnitsManager(((IStressModuleJoint)m_joint).Units));
      Report.AddChapter(Prompts.Instance["Standard"]);
      String astID = "";
      string profName = "";
      // Position 0 of InputObjects is reported as the column. Each lookup casts to IBeam, so a
      // non-beam object at that position throws InvalidCastException.
      astID = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[0]);
      profName = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[0]).getProfType().getRunname();
      Report.AddSection(GenericString.Format(Prompts.Instance["Column"], profName, astID, m_ColumnMaterial.MaterialRunName));
      // Position 1 is taken as the first diagonal.
      astID = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[1]);
      profName = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[1]).getProfType().getRunname();
      Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal_n"], 1, profName, astID, m_DiagonalMaterial.MaterialRunName));
      // The second diagonal is the middle element by integer division. With 7 input objects,
      // Count/2 is 3, and the third diagonal below is at index 6.
      astID = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[((IStressModuleJoint)m_joint).InputObjects.Count /2]);
      profName = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[((IStressModuleJoint)m_joint).InputObjects.Count/2]).getProfType().getRunname();
      Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal_n"], 2, profName, astID, m_DiagonalMaterial.MaterialRunName));
      // The last element is the third diagonal. All three diagonal sections print the single
      // m_DiagonalMaterial name.
      astID = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[((IStressModuleJoint)m_joint).InputObjects.Count - 1]);
      profName = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[((IStressModuleJoint)m_joint).InputObjects.Count - 1]).getProfType().getRunname();
      Report.AddSection(GenericString.Format(Prompts.Instance["Diagonal_n"], 3, profName, astID, m_DiagonalMaterial.MaterialRunName));
    }
    /// <summary>
    /// Returns the formatter last stored in m_UnitFormattableString, which setInputBeamData
    /// replaces each time it runs.
    /// </summary>
    private UnitFormattableString GenericString
    {
      get
      {
        return m_UnitFormattableString;
      }
    }
    #endregion Plate model reporting

    #region Picture and model Part

    /// <summary>
    /// Writes the fixed joint picture to disk and links it from the report. The steps run in order:
    /// load the library, read its bitmap, save the file, add the report entry, and only then free
    /// the library.
    /// </summary>
    private void AddJointPicture(JointDesignReport Report)
    {
      IntPtr pHandle = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, 2);
      // Bitmap.FromResource reads the bitmap resource with this name from the module whose handle
      // LoadLibraryEx returned.
      Bitmap bmp = Bitmap.FromResource(pHandle, "TRIPLEGUSSET");
      // The picture path is the module output file name with an image extension appended.
      string ModuleOutputFileName = ((IStressModuleJoint)m_joint).GetModuleOutputFileName(this);
      // Only the OnlyJpeg format produces a JPEG; every other format value produces a BMP.
      if (m_DetailedReportFormat == eDetailedReportFormat.OnlyJpeg)
      {
        ModuleOutputFileName += ".jpg";
        bmp.Save(ModuleOutputFileName, ImageFormat.Jpeg);
      }
      else
      {
        ModuleOutputFileName += ".bmp";
        bmp.Save(ModuleOutputFileName, ImageFormat.Bmp);
      }
      String sImageFileName = "";
      // Splitting on backslash keeps only the text after the last one, so out\job\joint.jpg
      // becomes joint.jpg. A path with no backslash is kept whole.
      String[] sArray = ModuleOutputFileName.Split('\\');
      if (sArray.Length - 1 > -1)
      {
        sImageFileName = sArray[sArray.Length - 1];
      }
      if (sImageFileName != null)
      {
        // The report receives the bare file name, not the full path the image was saved to.
        Report.AddPicture(sImageFileName);
      }
      // The resource module is released only after the bitmap has been saved and added to the
      // report.
      FreeLibrary(pHandle);
    }

    #endregion Picture and model Part


  }

  
}
