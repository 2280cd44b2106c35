/*
 * Shows a grid of simple maximum torsors for a steel connection joint, with one row per secondary
 * member and columns for moment, axial force and shear. A check box switches the grid between
 * automatically computed values and values the user types in. A caller binds a connection kind
 * through one of the setJoint overloads. Each overload stores the design rule in its own field,
 * loads or defaults the AutomaticValues flag, computes reference values from the beams, builds the
 * grid through callSetJoint and then overlays automatic values row by row. Every value shown is
 * also saved on the joint as a loading case named SimpleMaxTorsor, SimpleMaxTorsor2 or
 * SimpleMaxTorsor3, and that save goes to every rule field that is not null. The maximum fields,
 * the automatic value fields and the column settings are shared by all methods, so
 * computeAutomaticValues must run right before each setAutomaticValues call that reads its
 * results.
 */
using System;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;
using DSCROOTSCOMLib;

namespace CyvaBex {
/// <summary>
/// Holds at most one design rule per connection kind in the fields below. The methods test each
/// field for null to decide which joint to read or write, so binding two kinds on one instance
/// makes later writes reach both joints.
/// </summary>
public class SimpleTorsorsDlg : UserControl {
   /// <summary>
   /// Each of these fields is assigned only by its matching setJoint overload and is never cleared.
   /// A non-null field marks that connection kind as active for getInputBeams, for the write
   /// fan-out, for the check box handler and for the branch choice in computeAutomaticValues.
   /// </summary>
   private ShearPlateDesign m_pCurSMRule_ShearPlate;
   private ShearPlateNewDesign m_pCurSMRule_ShearPlateNew;
   private ClipAngleDesign m_pCurSMRule_ClipAngle;
   private SingleSideEndPlateDesign m_pCurSMRule_SSEndPlate;
   private ClipAngleSkewedDesign m_pCurSMRule_ClipAngleSkewed;
   private ThroughPlateDesign m_pCurSMRule_ThroughPlate;
   private DoubleSideClipAngleDesign m_pCurSMRule_DoubleSideClipAngle;
   private SpliceJointDesign m_pCurSMRule_SpliceJoint;
   private DoubleSideEndPlateDesign m_pCurSMRule_DoubleSideEndPlate;
   private FrontPlateSpliceDesign m_pCurSMRule_FrontPlateSplice;
   private GableWallEPDesign m_pCurSMRule_GWEndPlate;
   private MomentEndPlateDesign m_pCurSMRule_MomentEndPlate;
   private BracingToPlateDesign m_pCurSMRule_BracingToPlate;
   private SingleGussetDesign m_pCurSMRule_SingleGusset;
   private DoubleGussetDesign m_pCurSMRule_DoubleGusset;
   private TripleGussetDesign m_pCurSMRule_TripleGusset;

   /// <summary>
   /// Position of the loading case that supplied the current maximum moment, axial force and shear,
   /// or -1 when the maximum came only from beam effort sets or nothing was found. Each
   /// recalculation resets them to -1.
   /// </summary>
   private Int32 m_nIdxMaxM;
   private Int32 m_nIdxMaxN;
   private Int32 m_nIdxMaxT;
   /// <summary>
   /// Signed values of largest magnitude for moment, axial force and shear in the row being filled.
   /// setSimpleMaxTorsorsValues fills them and then writes them to the grid and the joint, and they
   /// carry over from one row to the next.
   /// </summary>
   private Double m_dMaxM;
   private Double m_dMaxN;
   private Double m_dMaxT;
   /// <summary>
   /// Grid columns left editable in manual mode when not all cells are enabled, where -1 means no
   /// column. Shear-type rules set 2 and 1 (V and P). Gusset and bracing rules set -1 and 1, which
   /// leaves only the P column.
   /// </summary>
   private Int32 m_nEnabledColIndex;
   private Int32 m_nEnabledColIndex2;
   /// <summary>
   /// 1 when automatic values drive the grid and 0 when the user edits it. It is read from and
   /// stored under the joint key AutomaticValues, and it is forced to 0 whenever the joint uses
   /// detailed torsors.
   /// </summary>
   private Int32 m_nAutomaticValues;
   /// <summary>
   /// Automatic moment, axial force and shear from the last computeAutomaticValues call. They hold
   /// one row at a time, so each row's values must be computed right before setAutomaticValues runs
   /// for that row.
   /// </summary>
   private Double m_dfAutomaticValM;
   private Double m_dfAutomaticValN;
   private Double m_dfAutomaticValT;
   /// <summary>
   /// Set true only by the end-plate and splice overloads, and only when the joint supports both
   /// moments and shear. Nothing here sets it back to false, and while true it makes all three
   /// columns editable in manual mode.
   /// </summary>
   private Boolean m_bEnableAllCells;
   /// <summary>
   /// When false, computeAutomaticValues gives a zero moment. It also takes part in the all-cells
   /// decision.
   /// </summary>
   private Boolean m_bJointSupportsMoments;
   /// <summary>
   /// Combined with the moment flag to decide m_bEnableAllCells. The one-argument constructor sets
   /// it to true.
   /// </summary>
   private Boolean m_bJointSupportsShearForce;

   /// <summary>
   /// Designer component container, released in Dispose.
   /// </summary>
   private System.ComponentModel.IContainer components = null;
   /// <summary>
   /// Grid with a fixed header in row 0 and data in rows 1 to n. Column 0 is M, column 1 is P and
   /// column 2 is V. Cells are locked or opened with EnableCell(row, column, 0 or 1).
   /// </summary>
   private AxASTCONTROLSLib.AxAstOCXGrid axSimpleTorsors;
   /// <summary>
   /// Check box that mirrors m_nAutomaticValues. It is disabled when the joint uses detailed
   /// torsors, and its clicks reach axCheckAutomaticValues_ClickEvent.
   /// </summary>
   private AxASTCONTROLSLib.AxAstCheckBoxControl axCheckAutomaticValues;

   /// <summary>
   /// Creates the controls hidden and with zero automatic values. Shear support is assumed, so only
   /// the moment flag comes from the caller.
   /// </summary>
   public SimpleTorsorsDlg(bool bJointSupportsMoments) {
      InitializeComponent();

      // Starts hidden, and nothing in this class sets it visible again.
      Visible = false;

      m_dfAutomaticValM = 0.0;
      m_dfAutomaticValN = 0.0;
      m_dfAutomaticValT = 0.0;
      m_bEnableAllCells = false;
      m_bJointSupportsMoments = bJointSupportsMoments;
      m_bJointSupportsShearForce = true;
   }

   /// <summary>
   /// Same setup as the one-argument form, but lets the caller state that the joint carries no
   /// shear. That keeps all-cells editing off in the end-plate and splice overloads.
   /// </summary>
   public SimpleTorsorsDlg(bool bJointSupportsMoments, bool bJointSupportsShearForce) {
      InitializeComponent();

      Visible = false;

      m_dfAutomaticValM = 0.0;
      m_dfAutomaticValN = 0.0;
      m_dfAutomaticValT = 0.0;
      m_bEnableAllCells = false;
      m_bJointSupportsMoments = bJointSupportsMoments;
      m_bJointSupportsShearForce = bJointSupportsShearForce;
   }

   /// <summary>
   /// Finalizer with an empty body; the controls are released through Dispose.
   /// </summary>
   ~SimpleTorsorsDlg() {
   }

   /// <summary>
   /// Binds a shear plate rule and fills one grid row from the main beam at input 0 and the
   /// secondary beam at input 1. The steps are: load the flag, apply the detailed-torsor override,
   /// compute automatic values, sync the check box, choose editable columns, build the grid, then
   /// overlay automatic values. The other single-row overloads follow the same order.
   /// </summary>
   public void setJoint(ShearPlateDesign pVal) {
      m_pCurSMRule_ShearPlate = pVal;

      try {
         // The cast unboxes the stored flag. A missing key or a value that is not a boxed integer
         // throws and lands in the catch.
         m_nAutomaticValues = (Int32)m_pCurSMRule_ShearPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, "AutomaticValues");
      }
      catch (Exception e) {
         // An absent or unreadable flag defaults to automatic mode and is stored, so later reads
         // find it.
         m_nAutomaticValues = 1;
         m_pCurSMRule_ShearPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, m_nAutomaticValues, "AutomaticValues");
      }
      
      // Detailed torsors take precedence: automatic mode is switched off and saved, and the check
      // box is locked. No code in this class enables the check box again.
      if (m_pCurSMRule_ShearPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_ShearPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // Fills m_dfAutomaticValM, N and T, which setAutomaticValues reads at the end. Both input
      // objects must be straight beams, or the cast throws before the grid is built.
      computeAutomaticValues(m_pCurSMRule_ShearPlate, (IStraightBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[1]);

      // Any flag value other than 1 shows the box unchecked.
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      // In manual mode this connection lets the user edit the P column (1) and the V column (2).
      m_nEnabledColIndex2  = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_ShearPlate.RecalculateSimpleMaxTorsor;
      // The rule's recalculate flag is passed by reference. A value of 1 makes callSetJoint
      // rebuild the maxima from effort sets and loading cases and return 0, which the next
      // statement saves. The next time this rule is bound, the saved case is reloaded instead of
      // recomputed.
      callSetJoint(m_pCurSMRule_ShearPlate, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_ShearPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      // Must follow callSetJoint, because that call clears the grid and sets the cell enables. In
      // automatic mode row 1 is overwritten with the computed values and saved as SimpleMaxTorsor.
      setAutomaticValues(1, m_pCurSMRule_ShearPlate);
   }

   /// <summary>
   /// Same single-row sequence as the shear plate overload, applied to the newer shear plate rule
   /// with beams 0 and 1.
   /// </summary>
   public void setJoint(ShearPlateNewDesign pVal) {
      m_pCurSMRule_ShearPlateNew = pVal;

      try {
         // A value of 0 read here still counts as manual mode unless detailed torsors apply below.
         m_nAutomaticValues = (Int32)m_pCurSMRule_ShearPlateNew.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlateNew, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_ShearPlateNew.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlateNew, m_nAutomaticValues, "AutomaticValues");
      }

      // With detailed torsors callSetJoint also locks every data cell and forces a recalculation,
      // so this rule's row shows maxima derived from the analysis results.
      if (m_pCurSMRule_ShearPlateNew.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_ShearPlateNew.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlateNew, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      computeAutomaticValues(m_pCurSMRule_ShearPlateNew, (IStraightBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[1]);

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_ShearPlateNew.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_ShearPlateNew, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_ShearPlateNew.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      // Row 1 is the only row for this rule, so only SimpleMaxTorsor is touched.
      setAutomaticValues(1, m_pCurSMRule_ShearPlateNew);
   }


   /// <summary>
   /// Clip angle rule with the same single-row sequence and beams 0 and 1.
   /// </summary>
   public void setJoint(ClipAngleDesign pVal) {
      m_pCurSMRule_ClipAngle = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_ClipAngle.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, "AutomaticValues");
      }
      catch (Exception e) {
         // Automatic mode is the default, so a clip angle joint opened for the first time shows
         // computed values.
         m_nAutomaticValues = 1;
         m_pCurSMRule_ClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_ClipAngle.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_ClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      computeAutomaticValues(m_pCurSMRule_ClipAngle, (IStraightBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[1]);

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_ClipAngle.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_ClipAngle, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_ClipAngle.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      // Overlays row 1 after the grid is built, using the values computed from beams 0 and 1.
      setAutomaticValues(1, m_pCurSMRule_ClipAngle);
   }

   /// <summary>
   /// End-plate rule with the single-row sequence. It also turns on all-cells editing when the
   /// joint supports both moments and shear.
   /// </summary>
   public void setJoint(SingleSideEndPlateDesign pVal) {
      m_pCurSMRule_SSEndPlate = pVal;

      try {
         // Same unboxing read as the other overloads; a failure stores the default 1.
         m_nAutomaticValues = (int)m_pCurSMRule_SSEndPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_SSEndPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_SSEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SSEndPlate, m_nAutomaticValues, "AutomaticValues");
      }
      
      if (m_pCurSMRule_SSEndPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_SSEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SSEndPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      computeAutomaticValues(m_pCurSMRule_SSEndPlate, (IStraightBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[1]);

      // Decided before callSetJoint, which reads m_bEnableAllCells when it opens row cells.
      if ((true == m_bJointSupportsMoments) && (true == m_bJointSupportsShearForce)) {
         m_bEnableAllCells = true;
      }

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_SSEndPlate.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_SSEndPlate, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_SSEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_SSEndPlate);
   }


   /// <summary>
   /// Moment end-plate rule, handled like the single-side end plate, including the all-cells rule.
   /// </summary>
   public void setJoint(MomentEndPlateDesign pVal) {
      m_pCurSMRule_MomentEndPlate = pVal;

      try {
         m_nAutomaticValues = (int)m_pCurSMRule_MomentEndPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_MomentEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
      }
      
      if (m_pCurSMRule_MomentEndPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_MomentEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // With moment support, the automatic M comes from Pz or Pzz according to the MomentType
      // setting.
      computeAutomaticValues(m_pCurSMRule_MomentEndPlate, (IStraightBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[1]);

      // Both support flags must be true. Otherwise manual editing stays limited to the P and V
      // columns.
      if ((true == m_bJointSupportsMoments) && (true == m_bJointSupportsShearForce)) {
         m_bEnableAllCells = true;
      }

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_MomentEndPlate.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_MomentEndPlate, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_MomentEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_MomentEndPlate);
   }

   /// <summary>
   /// End-plate rule handled like the single-side end plate, with beams 0 and 1 and the all-cells
   /// rule.
   /// </summary>
   public void setJoint(GableWallEPDesign pVal) {
      m_pCurSMRule_GWEndPlate = pVal;

      try {
         m_nAutomaticValues = (int)m_pCurSMRule_GWEndPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_GWEndPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_GWEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_GWEndPlate, m_nAutomaticValues, "AutomaticValues");
      }
      
      if (m_pCurSMRule_GWEndPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_GWEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_GWEndPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      computeAutomaticValues(m_pCurSMRule_GWEndPlate, (IStraightBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[1]);

      // This and the other end-plate and splice overloads are the only places where
      // m_bEnableAllCells becomes true.
      if ((true == m_bJointSupportsMoments) && (true == m_bJointSupportsShearForce)) {
         m_bEnableAllCells = true;
      }

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_GWEndPlate.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_GWEndPlate, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_GWEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_GWEndPlate);
   }



   /// <summary>
   /// Skewed clip angle rule with the plain single-row sequence and no all-cells rule.
   /// </summary>
   public void setJoint(ClipAngleSkewedDesign pVal) {
      m_pCurSMRule_ClipAngleSkewed = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_ClipAngleSkewed.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_ClipAngleSkewed.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_ClipAngleSkewed.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_ClipAngleSkewed.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // Beams 0 and 1 must both be straight beams for the cast to succeed.
      computeAutomaticValues(m_pCurSMRule_ClipAngleSkewed, (IStraightBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[1]);

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_ClipAngleSkewed.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_ClipAngleSkewed, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_ClipAngleSkewed.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_ClipAngleSkewed);
   }

   /// <summary>
   /// Two-row variant. Row 1 uses the secondary beam at input 1 and row 2 the beam at input 2, both
   /// against main beam 0.
   /// </summary>
   public void setJoint(ThroughPlateDesign pVal) {
      m_pCurSMRule_ThroughPlate = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_ThroughPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_ThroughPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_ThroughPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ThroughPlate, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_ThroughPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_ThroughPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ThroughPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // The columns are set here before the first computation; the order relative to
      // computeAutomaticValues does not matter, because that method does not read them.
      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      // Computed from beams 0 and 1 so that row 1 can be overlaid after callSetJoint. Row 2 values
      // are computed afterwards, because the fields hold one row at a time.
      computeAutomaticValues(m_pCurSMRule_ThroughPlate, (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[1]);
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_ThroughPlate.RecalculateSimpleMaxTorsor;
      // Two rows requested, so the grid gets rows 1 and 2, and callSetJoint fills both
      // SimpleMaxTorsor and SimpleMaxTorsor2.
      callSetJoint(m_pCurSMRule_ThroughPlate, 2, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_ThroughPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_ThroughPlate);
      // Recomputes for the second secondary member. This replaces the row 1 values already
      // applied, and the next call overlays row 2.
      computeAutomaticValues(m_pCurSMRule_ThroughPlate, (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[2]);
      setAutomaticValues(2, m_pCurSMRule_ThroughPlate);
   }

   /// <summary>
   /// Double-side clip angle rule, handled like the through plate with two rows and secondary beams
   /// at inputs 1 and 2.
   /// </summary>
   public void setJoint(DoubleSideClipAngleDesign pVal) {
      m_pCurSMRule_DoubleSideClipAngle = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_DoubleSideClipAngle.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideClipAngle, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_DoubleSideClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideClipAngle, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_DoubleSideClipAngle.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_DoubleSideClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideClipAngle, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      computeAutomaticValues(m_pCurSMRule_DoubleSideClipAngle, (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[1]);
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_DoubleSideClipAngle.RecalculateSimpleMaxTorsor;
      // Passing 2 sizes the grid to three rows, counting the header.
      callSetJoint(m_pCurSMRule_DoubleSideClipAngle, 2, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_DoubleSideClipAngle.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_DoubleSideClipAngle);
      // Beam 2 feeds row 2. After this call the automatic value fields describe beam 2, not beam
      // 1.
      computeAutomaticValues(m_pCurSMRule_DoubleSideClipAngle, (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[2]);
      setAutomaticValues(2, m_pCurSMRule_DoubleSideClipAngle);
   }

   /// <summary>
   /// Splice rule with one row, beams 0 and 1, and the all-cells rule.
   /// </summary>
   public void setJoint(SpliceJointDesign pVal) {
      m_pCurSMRule_SpliceJoint = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_SpliceJoint.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_SpliceJoint, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_SpliceJoint.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SpliceJoint, m_nAutomaticValues, "AutomaticValues");
      }
      
      if (m_pCurSMRule_SpliceJoint.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_SpliceJoint.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SpliceJoint, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // Because a splice field is set, computeAutomaticValues takes the branch that compares both
      // beam orders.
      computeAutomaticValues(m_pCurSMRule_SpliceJoint, (IStraightBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[1]);

      if ((true == m_bJointSupportsMoments) && (true == m_bJointSupportsShearForce)) {
         m_bEnableAllCells = true;
      }

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_SpliceJoint.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_SpliceJoint, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_SpliceJoint.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_SpliceJoint);
   }

   /// <summary>
   /// Double-side end plate with two rows and secondary beams at inputs 1 and 2. Unlike the
   /// single-side end plate, it does not turn on all-cells editing.
   /// </summary>
   public void setJoint(DoubleSideEndPlateDesign pVal) {
      m_pCurSMRule_DoubleSideEndPlate = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_DoubleSideEndPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideEndPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_DoubleSideEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_DoubleSideEndPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_DoubleSideEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = 2;

      computeAutomaticValues(m_pCurSMRule_DoubleSideEndPlate, (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[1]);
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_DoubleSideEndPlate.RecalculateSimpleMaxTorsor;
      // Two data rows are created, and each is filled from its own secondary member.
      callSetJoint(m_pCurSMRule_DoubleSideEndPlate, 2, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_DoubleSideEndPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_DoubleSideEndPlate);
      // Values for row 2 come from main beam 0 and secondary beam 2.
      computeAutomaticValues(m_pCurSMRule_DoubleSideEndPlate, (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[2]);
      setAutomaticValues(2, m_pCurSMRule_DoubleSideEndPlate);
   }

   /// <summary>
   /// Front plate splice rule with one row and the all-cells rule. Here beams 0 and 1 go to
   /// computeAutomaticValues in that order, while the check box handler passes them as 1 then 0.
   /// </summary>
   public void setJoint(FrontPlateSpliceDesign pVal) {
      m_pCurSMRule_FrontPlateSplice = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_FrontPlateSplice.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_FrontPlateSplice, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_FrontPlateSplice.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_FrontPlateSplice, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_FrontPlateSplice.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_FrontPlateSplice.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_FrontPlateSplice, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // The splice branch computes with both beam orders, so for T and P the result depends little
      // on which beam is passed first.
      computeAutomaticValues(m_pCurSMRule_FrontPlateSplice, (IStraightBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1]);

      if ((true == m_bJointSupportsMoments) && (true == m_bJointSupportsShearForce)) {
         m_bEnableAllCells = true;
      }

      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2  = 1;
      m_nEnabledColIndex = 2;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_FrontPlateSplice.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_FrontPlateSplice, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_FrontPlateSplice.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_FrontPlateSplice);
   }

   /// <summary>
   /// Single-row bracing rule whose secondary member is input 2. Only the P column is editable in
   /// manual mode, because the second column index is -1.
   /// </summary>
   public void setJoint(BracingToPlateDesign pVal) {
      m_pCurSMRule_BracingToPlate = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_BracingToPlate.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_BracingToPlate, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_BracingToPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_BracingToPlate, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_BracingToPlate.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_BracingToPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_BracingToPlate, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // Uses input 2 as the secondary beam, matching what getInputBeams returns for this rule.
      computeAutomaticValues(m_pCurSMRule_BracingToPlate, (IStraightBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[2]);


      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      // -1 turns off the V column for manual editing, so only P stays open.
      m_nEnabledColIndex = -1;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_BracingToPlate.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_BracingToPlate, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_BracingToPlate.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_BracingToPlate);
   }

   /// <summary>
   /// Single gusset rule with one row, beams 0 and 1, and only the P column editable.
   /// </summary>
   public void setJoint(SingleGussetDesign pVal) {
      m_pCurSMRule_SingleGusset = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_SingleGusset.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_SingleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_SingleGusset.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_SingleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }

      // A gusset field is set, so computeAutomaticValues fills only N and sets M and T to zero.
      computeAutomaticValues(m_pCurSMRule_SingleGusset, (IStraightBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[1]);


      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      m_nEnabledColIndex2 = 1;
      // Same column rule as bracing: manual editing opens only the axial force column.
      m_nEnabledColIndex = -1;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_SingleGusset.RecalculateSimpleMaxTorsor;
      callSetJoint(m_pCurSMRule_SingleGusset, 1, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_SingleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_SingleGusset);
   }

   /// <summary>
   /// Double gusset rule with two rows and secondary beams at inputs 1 and 2. Only P is editable in
   /// manual mode.
   /// </summary>
   public void setJoint(DoubleGussetDesign pVal) {
      m_pCurSMRule_DoubleGusset = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_DoubleGusset.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_DoubleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_DoubleGusset.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_DoubleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }


      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = -1;

      computeAutomaticValues(m_pCurSMRule_DoubleGusset, (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[1]);
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_DoubleGusset.RecalculateSimpleMaxTorsor;
      // Two data rows, filled from SimpleMaxTorsor and SimpleMaxTorsor2.
      callSetJoint(m_pCurSMRule_DoubleGusset, 2, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_DoubleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_DoubleGusset);
      // Second secondary member for row 2; the automatic N becomes the smaller of its two
      // reference values.
      computeAutomaticValues(m_pCurSMRule_DoubleGusset, (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[2]);
      setAutomaticValues(2, m_pCurSMRule_DoubleGusset);
   }

   /// <summary>
   /// Triple gusset rule with three rows and secondary beams at inputs 1, 2 and 3 against main beam
   /// 0.
   /// </summary>
   public void setJoint(TripleGussetDesign pVal) {
      m_pCurSMRule_TripleGusset = pVal;

      try {
         m_nAutomaticValues = (Int32)m_pCurSMRule_TripleGusset.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, "AutomaticValues");
      }
      catch (Exception e) {
         m_nAutomaticValues = 1;
         m_pCurSMRule_TripleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
      }

      if (m_pCurSMRule_TripleGusset.Joint.UseDetailedTorsors == true) {
         m_nAutomaticValues = 0;
         m_pCurSMRule_TripleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
         axCheckAutomaticValues.Enabled = false;
      }


      m_nEnabledColIndex2 = 1;
      m_nEnabledColIndex = -1;

      computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[1]);
      axCheckAutomaticValues.Value = (m_nAutomaticValues == 1) ? true : false;

      //Call SetJoint
      Int32 nRecalculateSimpleMaxTorsor = m_pCurSMRule_TripleGusset.RecalculateSimpleMaxTorsor;
      // Three rows: callSetJoint fills SimpleMaxTorsor, SimpleMaxTorsor2 and SimpleMaxTorsor3.
      callSetJoint(m_pCurSMRule_TripleGusset, 3, ref nRecalculateSimpleMaxTorsor);
      m_pCurSMRule_TripleGusset.RecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor;
      setAutomaticValues(1, m_pCurSMRule_TripleGusset);
      // Each later row is recomputed just before it is overlaid, because the automatic value
      // fields are shared.
      computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[2]);
      setAutomaticValues(2, m_pCurSMRule_TripleGusset);
      // The third secondary member at input 3 feeds row 3.
      computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                              (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[3]);
      setAutomaticValues(3, m_pCurSMRule_TripleGusset);
   }

   /// <summary>
   /// After any cell edit, reads the whole focused row and saves it as the loading case for that
   /// row: row 1 to SimpleMaxTorsor, row 2 to SimpleMaxTorsor2 and any other row to
   /// SimpleMaxTorsor3. The save goes to every active rule through
   /// callSetJointSimpleMaxTorsorValues.
   /// </summary>
   private void axSimpleTorsors_OnGridCellEdited(object sender, AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEvent e) {
      double dfM = 0.0, dfN = 0.0, dfT = 0.0;

      // All three columns are read, not only the edited one, so the saved case holds the row's
      // current M, P and V together.
      int nRow = axSimpleTorsors.GetFocusCellRow();
      dfM = axSimpleTorsors.get_ItemDoubleValue(nRow, 0);
      dfN = axSimpleTorsors.get_ItemDoubleValue(nRow, 1);
      dfT = axSimpleTorsors.get_ItemDoubleValue(nRow, 2);

      // The row number alone picks the case name. The row count set by callSetJoint keeps data
      // rows between 1 and 3.
      if (1 == nRow) {
         callSetJointSimpleMaxTorsorValues(dfM, dfN, dfT, "SimpleMaxTorsor");
      }
      else if (2 == nRow) {
         callSetJointSimpleMaxTorsorValues(dfM, dfN, dfT, "SimpleMaxTorsor2");
      }
      else {
         callSetJointSimpleMaxTorsorValues(dfM, dfN, dfT, "SimpleMaxTorsor3");
      }
   }

   /// <summary>
   /// Writes one M, N, T triple into the joint loading case named sLoadingCaseName for the given
   /// rule. Each existing case with that exact name and exactly three efforts is overwritten in
   /// place. If none qualifies, a new three-effort case is appended, and the collection is created
   /// when the joint has none.
   /// </summary>
   void setJointSimpleMaxTorsorValues(INodeStressAppModule m_pCurSMRule, Double dMaxM, Double dMaxN, Double dMaxT, String sLoadingCaseName) {
      IStressModuleJoint pJoint = m_pCurSMRule.Joint;

      Boolean bNewSimpleMaxTorsors = false;
      // May return null when the joint has no loading cases yet; the create path below covers that
      // case.
      JointLoadingCases pLoadingCases = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
      if (null != pLoadingCases) {
         for (Int32 nLoadingCase = 0; nLoadingCase < pLoadingCases.Count; nLoadingCase++) {
            IJointLoadingCase pLoadingCase = pLoadingCases[nLoadingCase];
            IJointEfforts pEfforts = pLoadingCase.JointEfforts;
            // Cases with another effort count are skipped. A same-named case with two efforts
            // therefore leads to a second case with that name being appended.
            if (null != pEfforts && pLoadingCase.Name == sLoadingCaseName && 3 == pEfforts.Count) {
               IJointEffort pEffort0 = pEfforts[0];
               IJointEffort pEffort1 = pEfforts[1];
               IJointEffort pEffort2 = pEfforts[2];

               // Effort positions 0, 1 and 2 hold moment, axial force and shear, and
               // setSimpleMaxTorsorsValues reads them in the same order.
               pEffort0.value = dMaxM;
               pEffort1.value = dMaxN;
               pEffort2.value = dMaxT;

               bNewSimpleMaxTorsors = true;
            }
         }

         // The collection is written back even when nothing matched; the append path then writes
         // it again with the new case.
         pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pLoadingCases);
      }

      if (!bNewSimpleMaxTorsors) {
         // A new case is built only when no existing case was updated above.
         JointLoadingCase pLoadingCase = pJoint.CreateJointLoadingCase();
         JointEfforts pEfforts = pJoint.CreateJointEfforts();
         JointEffort pEffort0 = pJoint.CreateJointEffort();
         JointEffort pEffort1 = pJoint.CreateJointEffort();
         JointEffort pEffort2 = pJoint.CreateJointEffort();

         pEffort0.value = dMaxM;
         pEffort1.value = dMaxN;
         pEffort2.value = dMaxT;

         pEfforts.Add(pEffort0);
         pEfforts.Add(pEffort1);
         pEfforts.Add(pEffort2);

         pLoadingCase.JointEfforts = pEfforts;
         pLoadingCase.Name = sLoadingCaseName;

         // Covers joints that had no loading cases at all.
         if (null == pLoadingCases) {
            pLoadingCases = pJoint.CreateJointLoadingCases();
         }
         pLoadingCases.Add(pLoadingCase);

         pJoint.SetJointNSAModuleLoadingCases(m_pCurSMRule, pLoadingCases);
      }
   }   

   /// <summary>
   /// Sends the triple to every rule field that is set, in a fixed order. If several connection
   /// kinds were bound on this instance, each of their joints receives the same values.
   /// </summary>
   void callSetJointSimpleMaxTorsorValues(Double dMaxM, Double dMaxN, Double dMaxT, String sLoadingCaseName) {
      if (null != m_pCurSMRule_ShearPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_ShearPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_ShearPlateNew) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_ShearPlateNew, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_ClipAngle) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_ClipAngle, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_SSEndPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_SSEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_ClipAngleSkewed) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_ClipAngleSkewed, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_ThroughPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_ThroughPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_DoubleSideClipAngle) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_DoubleSideClipAngle, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_SpliceJoint) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_SpliceJoint, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_DoubleSideEndPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_DoubleSideEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_FrontPlateSplice) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_FrontPlateSplice, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_GWEndPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_GWEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_MomentEndPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_MomentEndPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_BracingToPlate) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_BracingToPlate, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_SingleGusset) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_SingleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_DoubleGusset) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_DoubleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
      if (null != m_pCurSMRule_TripleGusset) {
         setJointSimpleMaxTorsorValues(m_pCurSMRule_TripleGusset, dMaxM, dMaxN, dMaxT, sLoadingCaseName);
      }
   }

   /// <summary>
   /// Rebuilds the grid for nNoRows data rows. It writes headers with the joint's current unit
   /// symbols, makes the columns real-number columns with moment and force unit types, enables
   /// cells by mode, then fills each row through setSimpleMaxTorsorsValues. The by-reference flag
   /// is 1 to recompute maxima from analysis results and 0 to reload saved cases; detailed torsors
   /// force it to 1.
   /// </summary>
   void callSetJoint(INodeStressAppModule m_pCurSMRule, Int32 nNoRows, ref Int32 nRecalculateSimpleMaxTorsor) {
      IStressModuleJoint pJoint = m_pCurSMRule.Joint;
      IUnitsManager pUnitsSMRule = pJoint.Units;

      //Get units 
      AstSTEELAUTOMATIONLib.IUnit pMomentUnit = (AstSTEELAUTOMATIONLib.IUnit)new UnitClass();
      // Unit objects are created empty and filled by the units manager in the next two calls.
      AstSTEELAUTOMATIONLib.IUnit pForceUnit = (AstSTEELAUTOMATIONLib.IUnit)new UnitClass();

      pUnitsSMRule.getUnitOfMoment(pMomentUnit);
      pUnitsSMRule.getUnitOfForce(pForceUnit);

      // Placeholders, replaced by whatever getSymbol returns.
      String sM = "???";
      String sP = "???";

      sM = pMomentUnit.getSymbol();

      sP = pForceUnit.getSymbol();
      

      // For example, a moment symbol kN*m and a force symbol kN give the headers M (kN*m), P (kN)
      // and V (kN).
      String strHeaderNameColMoment = "M (" + sM + ")";
      String strHeaderNameColForce = "P (" + sP + ")";
      String strHeaderNameColShear = "V (" + sP + ")";

      // Clears earlier content, so a rebuild for another rule or row count starts empty.
      axSimpleTorsors.DeleteAllItems(); //Clear the grid.
      axSimpleTorsors.FixedRowCount = 1;

      axSimpleTorsors.ColumnCount = 3;
      axSimpleTorsors.ExpandColumnsToFit();

      // Row 0 is the fixed header, so two secondary members give a RowCount of 3, with data in
      // rows 1 and 2.
      axSimpleTorsors.RowCount = nNoRows + 1; //set row count (include at least one for number display).

      // Set Column Headers... these ones only go to first row or fixed row
      axSimpleTorsors.set_ItemTextValue(0, 0, strHeaderNameColMoment);
      // The headers are written to row 0 only; data rows start at 1.
      axSimpleTorsors.set_ItemTextValue(0, 1, strHeaderNameColForce);
      axSimpleTorsors.set_ItemTextValue(0, 2, strHeaderNameColShear);

      //Force Multiply Length
      axSimpleTorsors.set_ColumnType(0, ValsaVel.eColumnType.eCOL_TEXT);
      // Column 0 holds real values in force-times-length units, matching the moment header.
      axSimpleTorsors.set_DataTypeForColumn(0, ValsaVel.eColumnDataType.eTypeReal);
      axSimpleTorsors.set_ColumnUnits(0, ValsaVel.eColumnUnitType.eColUnitFMLength);

      //Force
      axSimpleTorsors.set_ColumnType(1, ValsaVel.eColumnType.eCOL_TEXT);
      // Column 1 holds the axial force P as a real value in force units.
      axSimpleTorsors.set_DataTypeForColumn(1, ValsaVel.eColumnDataType.eTypeReal);
      axSimpleTorsors.set_ColumnUnits(1, ValsaVel.eColumnUnitType.eColUnitForce);

      // Column 2 uses the same force unit type as column 1, since V and P are both forces.
      axSimpleTorsors.set_ColumnType(2, ValsaVel.eColumnType.eCOL_TEXT);
      axSimpleTorsors.set_DataTypeForColumn(2, ValsaVel.eColumnDataType.eTypeReal);
      axSimpleTorsors.set_ColumnUnits(2, ValsaVel.eColumnUnitType.eColUnitForce);

      // With detailed torsors every data cell is read-only and recalculation is requested, so the
      // rows show maxima derived from analysis results.
      if (pJoint.UseDetailedTorsors) {
         for (Int32 i = 1; i <= nNoRows; i++) {
            axSimpleTorsors.EnableCell(i, 0, 0);
            axSimpleTorsors.EnableCell(i, 1, 0);
            axSimpleTorsors.EnableCell(i, 2, 0);
         }
         nRecalculateSimpleMaxTorsor = 1;
      }
      else {
         // Otherwise cells open according to m_bEnableAllCells or the two column indices.
         // setAutomaticValues locks them again later for rows in automatic mode.
         for (Int32 i = 1; i <= nNoRows; i++) {
            if (m_bEnableAllCells) {
               axSimpleTorsors.EnableCell(i, 0, 1);
               axSimpleTorsors.EnableCell(i, 1, 1);
               axSimpleTorsors.EnableCell(i, 2, 1);
            }
            else {
               axSimpleTorsors.EnableCell(i, 0, 0);
               axSimpleTorsors.EnableCell(i, 1, 0);
               axSimpleTorsors.EnableCell(i, 2, 0);

               // A -1 index skips that column, so gusset and bracing rules open only column 1.
               if (-1 != m_nEnabledColIndex) {
                  axSimpleTorsors.EnableCell(i, m_nEnabledColIndex, 1);
               }
               if (-1 != m_nEnabledColIndex2) {
                  axSimpleTorsors.EnableCell(i, m_nEnabledColIndex2, 1);
               }
            }
         }
      }

      // A copy of the incoming flag, so later rows are judged against the original request rather
      // than the value row 1 leaves behind.
      Int32 nRecalculateSimpleMaxTorsor_2 = nRecalculateSimpleMaxTorsor;

      // Row 1 uses SimpleMaxTorsor. With the flag at 1 it is recomputed, and the flag comes back
      // as 0.
      setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 1, "SimpleMaxTorsor");
      // The second row for two-member connections, evaluated with its own copy of the flag.
      if (2 == nNoRows) {
         setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor_2, 2, "SimpleMaxTorsor2");
         if (1 == nRecalculateSimpleMaxTorsor_2) {
            nRecalculateSimpleMaxTorsor = 1;
         }
      }

      // Three-member path: rows 2 and 3 are each evaluated against the incoming flag value.
      if (3 == nNoRows) {
         //Recalc only if necessary
         nRecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor_2;
         setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor, 2, "SimpleMaxTorsor2");

         nRecalculateSimpleMaxTorsor = nRecalculateSimpleMaxTorsor_2;
         setSimpleMaxTorsorsValues(m_pCurSMRule, ref nRecalculateSimpleMaxTorsor_2, 3, "SimpleMaxTorsor3");
      }
   }

   /// <summary>
   /// Fills one grid row and its loading case. With the flag at 1, it finds the signed values of
   /// largest magnitude for the row's secondary beam among its node effort sets and the joint
   /// loading cases mapped to that row, then clears the flag. With the flag at 0, it reloads the
   /// saved case named sLoadingCaseName. The result goes to the grid and then to every active rule.
   /// </summary>
   void setSimpleMaxTorsorsValues(INodeStressAppModule m_pCurSMRule, 
                                    ref Int32 nRecalculateSimpleMaxTorsor, Int32 nRowIndex, String sLoadingCaseName) {
      //i-th row
      IStressModuleJoint pJoint = m_pCurSMRule.Joint;
      // 1 means recompute; any other value takes the reload path.
      if (1 == nRecalculateSimpleMaxTorsor) {
         Boolean b1stMax = false;
         // Indices start at -1 and maxima at zero, so a row with no data shows zeros.
         m_nIdxMaxM = m_nIdxMaxN = m_nIdxMaxT = -1;
         m_dMaxM = 0.0;
         m_dMaxN = 0.0;
         m_dMaxT = 0.0;

         IBeam pSecBeam = null;
         IBeam pMainBeam = null;
         // Without both beams the effort-set scan is skipped, and only loading cases contribute.
         if (getInputBeams(nRowIndex, out pMainBeam, out pSecBeam)) {
            
            String e="", f="";
            
            // A result below 1 leaves the effort-set scan out, and any exception in the block is
            // ignored, so loading cases can still supply the maxima.
            Int64 n64Result = 0;
            try {
               n64Result= pJoint.GetNodeInputObjectIds((IAstObject)pSecBeam, ref e, ref f);
               if (n64Result >= 1) {
                  Int64 n64Len = 0;
                  // The count returned here bounds the effort-set loop. A count of 0 leaves the
                  // maxima at zero and b1stMax false.
                  n64Len = pJoint.GetNodeEffortSetsLengthAtId(e);
                  for (Int32 i = 0; i < n64Len; i++) {
                     IEffortSet itrEffSet = pJoint.GetNodeEffortSetAtId(e, i);
                     double dM = 0.0, dN = 0.0, dT = 0.0;
                     // Axial force is read from Fx, shear from Fz and moment from My of each
                     // effort set.
                     dN = itrEffSet.Fx;
                     dT = itrEffSet.Fz;
                     dM = itrEffSet.My;
                     // The first set seeds all three maxima. Later sets replace a value only when
                     // it is strictly larger in magnitude, and the sign is kept. For example, My
                     // of 5, -8 and 3 gives -8, and a tie in magnitude keeps the earlier value.
                     if (0 == i) {
                        b1stMax = true;
                        m_dMaxM = dM;
                        m_dMaxN = dN;
                        m_dMaxT = dT;
                     }
                     else {
                        if (Math.Abs(dM) > Math.Abs(m_dMaxM)) {
                           m_dMaxM = dM;
                        }
                        if (Math.Abs(dN) > Math.Abs(m_dMaxN)) {
                           m_dMaxN = dN;
                        }
                        if (Math.Abs(dT) > Math.Abs(m_dMaxT)) {
                           m_dMaxT = dT;
                        }
                     }
                  }
               }
            }
            catch (Exception) {
            }
         }

         JointLoadingCases pJointLCs = null;
         pJointLCs = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
         // An empty or missing collection leaves the effort-set results as they are.
         if (null != pJointLCs && 0 < pJointLCs.Count) {
            for (Int32 n = 0; n < pJointLCs.Count; n++) {
               IJointLoadingCase pJointLC = pJointLCs[n];
               IJointEfforts pEfforts = pJointLC.JointEfforts;
               // Utils.getSecBeamIndex maps a case name to a row; only cases for the row being
               // filled take part.
               Int32 nSecBeamIndex = Utils.getSecBeamIndex(pJointLC.Name);
               if (nRowIndex == nSecBeamIndex && null != pEfforts) {
                  // Only cases with exactly three efforts are read, in M, N, T order.
                  if ((pJointLC.Name != "SimpleMaxTorsors") && (pJointLC.Name != "SimpleMaxTorsors2") &&
                     3 == pEfforts.Count) {
                     IJointEffort pJointEffortM = pEfforts[0];
                     IJointEffort pJointEffortN = pEfforts[1];
                     IJointEffort pJointEffortT = pEfforts[2];

                     //No need to set the units as currently set
                     double dM = (Double)pJointEffortM.value;
                     double dN = (Double)pJointEffortN.value;
                     double dT = (Double)pJointEffortT.value;

                     // If no effort set seeded the maxima, the first matching case does, and its
                     // position goes into all three index fields.
                     if (!b1stMax) {
                        b1stMax = true;
                        m_dMaxM = dM;
                        m_dMaxN = dN;
                        m_dMaxT = dT;
                        m_nIdxMaxM = m_nIdxMaxN = m_nIdxMaxT = n;
                     }
                     else {
                        // Uses the same strict magnitude test as the effort-set loop and also
                        // records which case supplied each maximum. Effort sets and cases compete
                        // on equal terms.
                        if (Math.Abs(dM) > Math.Abs(m_dMaxM)) {
                           m_dMaxM = dM;
                           m_nIdxMaxM = n;
                        }
                        if (Math.Abs(dN) > Math.Abs(m_dMaxN)) {
                           m_dMaxN = dN;
                           m_nIdxMaxN = n;
                        }
                        if (Math.Abs(dT) > Math.Abs(m_dMaxT)) {
                           m_dMaxT = dT;
                           m_nIdxMaxT = n;
                        }
                     }
                  }
               }
            }
         }
         // Cleared so the caller saves 0, and the next build reloads the saved case instead of
         // recomputing.
         nRecalculateSimpleMaxTorsor = 0;
      }
      else {
         // Reload path: the last case with the requested name and three efforts wins, because the
         // loop does not stop at the first match. No match, or an empty collection, gives zeros.
         JointLoadingCases pJointLCs = pJoint.GetJointNSAModuleLoadingCases(m_pCurSMRule);
         // When the joint returns null, the maxima keep whatever the previous row or call left in
         // the fields.
         if (null != pJointLCs) {
            if (0 < pJointLCs.Count) {
               Boolean bFound = false;
               for (Int32 n = 0; n < pJointLCs.Count; n++) {
                  IJointLoadingCase pJointLC = pJointLCs[n];
                  IJointEfforts pEfforts = pJointLC.JointEfforts;

                  if (null != pEfforts && pJointLC.Name == sLoadingCaseName && 3 == pEfforts.Count) {
                     IJointEffort pJointEffortM = pEfforts[0];
                     IJointEffort pJointEffortN = pEfforts[1];
                     IJointEffort pJointEffortT = pEfforts[2];

                     //No need to set the units as currently set
                     bFound = true;
                     m_dMaxM = (Double)pJointEffortM.value;
                     m_dMaxN = (Double)pJointEffortN.value;
                     m_dMaxT = (Double)pJointEffortT.value;
                  }
               }

               if (!bFound) {
                  m_dMaxM = 0.0;
                  m_dMaxN = 0.0;
                  m_dMaxT = 0.0;
               }
            }
            else {
               m_dMaxM = 0.0;
               m_dMaxN = 0.0;
               m_dMaxT = 0.0;
            }
         }
      }

      // Written to the grid even in automatic mode; setAutomaticValues, which setJoint calls
      // afterwards, may overwrite these cells.
      axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 0, m_dMaxM);
      axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 1, m_dMaxN);
      axSimpleTorsors.set_ItemDoubleValue(nRowIndex, 2, m_dMaxT);

      // Saving back keeps the joint's case in step with the grid, and creates the case the first
      // time it is used.
      callSetJointSimpleMaxTorsorValues(m_dMaxM, m_dMaxN, m_dMaxT, sLoadingCaseName);
   }

   /// <summary>
   /// Returns the main and secondary beams of the active rule for a row. It reports true when a
   /// rule with both beams non-null was found. Rules are checked in a fixed order and each active
   /// one overwrites the outputs, so when only one kind is bound, that kind decides.
   /// </summary>
   Boolean getInputBeams(Int32 nSecBeamIndex, out IBeam mainBeam, out IBeam secBeam) {
      mainBeam = null;
      secBeam = null;
      Boolean bFound = false;
      if (null != m_pCurSMRule_ShearPlate) {
         // The IBeam cast throws if the input object is not a beam. A null entry stays null and
         // fails the check below.
         mainBeam = (IBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_ShearPlate.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_ShearPlateNew) {
         mainBeam = (IBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_ShearPlateNew.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_ClipAngle) {
         mainBeam = (IBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_ClipAngle.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_SSEndPlate) {
         mainBeam = (IBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_SSEndPlate.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_ClipAngleSkewed) {
         mainBeam = (IBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_ClipAngleSkewed.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_ThroughPlate) {
         mainBeam = (IBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0];
         // Multi-member rules pick the secondary beam by row number, so row 2 reads input 2 and
         // row 3 reads input 3.
         secBeam = (IBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[nSecBeamIndex];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_DoubleSideClipAngle) {
         mainBeam = (IBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[nSecBeamIndex];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_SpliceJoint) {
         mainBeam = (IBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_SpliceJoint.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_DoubleSideEndPlate) {
         mainBeam = (IBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[nSecBeamIndex];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_FrontPlateSplice) {
         // Row 0 swaps roles so that input 1 becomes the main beam. Any other row uses input 0 as
         // main and input 1 as secondary, which is the case for the rows 1 to 3 that callSetJoint
         // requests.
         if (0 == nSecBeamIndex) {
            mainBeam = (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1];
            secBeam = (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0];
         }
         else {
            mainBeam = (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0];
            secBeam = (IBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1];
         }
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_GWEndPlate) {
         mainBeam = (IBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_GWEndPlate.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_MomentEndPlate) {
         mainBeam = (IBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_MomentEndPlate.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_BracingToPlate) {
         mainBeam = (IBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[0];
         // Bracing uses input 2 as its secondary member whatever the row.
         secBeam = (IBeam)m_pCurSMRule_BracingToPlate.Joint.InputObjects[2];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_SingleGusset) {
         mainBeam = (IBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_SingleGusset.Joint.InputObjects[1];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_DoubleGusset) {
         mainBeam = (IBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[nSecBeamIndex];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      if (null != m_pCurSMRule_TripleGusset) {
         mainBeam = (IBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0];
         secBeam = (IBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[nSecBeamIndex];
         if ((null != mainBeam) && (null != secBeam)) {
            bFound = true;
         }
      }

      // False when no rule field is set or the checked rule lacks a beam. Recalculation then uses
      // loading cases only.
      return bFound;
   }
   
   /// <summary>
   /// Switches every active rule between automatic and manual mode from the check box state, saving
   /// the flag and re-applying each row. Rules with more than one row recompute automatic values
   /// for each secondary beam before its row, because the fields hold one row at a time. Later rows
   /// save the flag under AutomaticValues2 or AutomaticValues3, while setJoint reads only
   /// AutomaticValues.
   /// </summary>
   private void axCheckAutomaticValues_ClickEvent(object sender, EventArgs e) {
      // The check box state becomes 1 or 0, and that value is written to every active joint below.
      m_nAutomaticValues = axCheckAutomaticValues.Value ? 1 : 0;
      // Single-row rules reuse the automatic values computed during setJoint, so nothing is
      // recomputed for them here.
      if (null != m_pCurSMRule_ShearPlate) {
         m_pCurSMRule_ShearPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_ShearPlate);
      }
      if (null != m_pCurSMRule_ShearPlateNew) {
         m_pCurSMRule_ShearPlateNew.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ShearPlateNew, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_ShearPlateNew);
      }
      if  (null != m_pCurSMRule_ClipAngle) {
         m_pCurSMRule_ClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngle, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_ClipAngle);
      }
      if (null != m_pCurSMRule_SSEndPlate) {
         m_pCurSMRule_SSEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SSEndPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_SSEndPlate);
      }
      if (null != m_pCurSMRule_ClipAngleSkewed) {
         m_pCurSMRule_ClipAngleSkewed.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ClipAngleSkewed, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_ClipAngleSkewed);
      }
      if (null != m_pCurSMRule_SpliceJoint) {
         m_pCurSMRule_SpliceJoint.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SpliceJoint, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_SpliceJoint);
      }
      // Recomputed from beams 0 and 1, because the row 2 computation during setJoint left the
      // fields holding beam 2's values.
      if (null != m_pCurSMRule_DoubleSideEndPlate) {
         computeAutomaticValues(m_pCurSMRule_DoubleSideEndPlate, (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[1]);

         m_pCurSMRule_DoubleSideEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideEndPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_DoubleSideEndPlate);
      }
      if (null != m_pCurSMRule_FrontPlateSplice) {
         // Passes input 1 as main and input 0 as secondary, the reverse of the order used in
         // setJoint for this rule.
         computeAutomaticValues(m_pCurSMRule_FrontPlateSplice, (IStraightBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[1],
                                 (IStraightBeam)m_pCurSMRule_FrontPlateSplice.Joint.InputObjects[0]);

         m_pCurSMRule_FrontPlateSplice.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_FrontPlateSplice, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_FrontPlateSplice);
      }
      // Row 1 of the double-side clip angle uses beam 1, recomputed because the fields may hold
      // another beam's values.
      if (null != m_pCurSMRule_DoubleSideClipAngle) {
         computeAutomaticValues(m_pCurSMRule_DoubleSideClipAngle, (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[1]);
         m_pCurSMRule_DoubleSideClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideClipAngle, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_DoubleSideClipAngle);
      }

      // Row 1 of the through plate uses beams 0 and 1 and the AutomaticValues key.
      if (null != m_pCurSMRule_ThroughPlate) {
         computeAutomaticValues(m_pCurSMRule_ThroughPlate, (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[1]);
         m_pCurSMRule_ThroughPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ThroughPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_ThroughPlate);
      }
      // Row 2 of the through plate uses beam 2, and its flag is saved under AutomaticValues2.
      if (null != m_pCurSMRule_ThroughPlate) {
         computeAutomaticValues(m_pCurSMRule_ThroughPlate, (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_ThroughPlate.Joint.InputObjects[2]);
         m_pCurSMRule_ThroughPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_ThroughPlate, m_nAutomaticValues, "AutomaticValues2");
         setAutomaticValues(2, m_pCurSMRule_ThroughPlate);
      }

      // Second row of the double-side clip angle, from beam 2, saved under AutomaticValues2.
      if (null != m_pCurSMRule_DoubleSideClipAngle) {
         computeAutomaticValues(m_pCurSMRule_DoubleSideClipAngle, (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleSideClipAngle.Joint.InputObjects[2]);
         m_pCurSMRule_DoubleSideClipAngle.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideClipAngle, m_nAutomaticValues, "AutomaticValues2");
         setAutomaticValues(2, m_pCurSMRule_DoubleSideClipAngle);
      }

      // Second row of the double-side end plate, from beam 2, saved under AutomaticValues2.
      if (null != m_pCurSMRule_DoubleSideEndPlate) {
         computeAutomaticValues(m_pCurSMRule_DoubleSideEndPlate, (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleSideEndPlate.Joint.InputObjects[2]);
         m_pCurSMRule_DoubleSideEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleSideEndPlate, m_nAutomaticValues, "AutomaticValues2");
         setAutomaticValues(2, m_pCurSMRule_DoubleSideEndPlate);
      }

      // Single-row end-plate rules reuse the values computed in setJoint.
      if (null != m_pCurSMRule_GWEndPlate) {
         m_pCurSMRule_GWEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_GWEndPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_GWEndPlate);
      }
      if (null != m_pCurSMRule_MomentEndPlate) {
         m_pCurSMRule_MomentEndPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_MomentEndPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_MomentEndPlate);
      }

      // Bracing and single gusset reuse their setJoint values. In automatic mode these values are
      // zero except N.
      if (null != m_pCurSMRule_BracingToPlate) {
         m_pCurSMRule_BracingToPlate.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_BracingToPlate, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_BracingToPlate);
      }

      if (null != m_pCurSMRule_SingleGusset) {
         m_pCurSMRule_SingleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_SingleGusset, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_SingleGusset);
      }

      // Double gusset row 1 is recomputed from beam 1 before it is re-applied.
      if (null != m_pCurSMRule_DoubleGusset) {
         computeAutomaticValues(m_pCurSMRule_DoubleGusset, (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[1]);
         m_pCurSMRule_DoubleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_DoubleGusset);
      }
      // Double gusset row 2 comes from beam 2 and is saved under AutomaticValues2.
      if (null != m_pCurSMRule_DoubleGusset) {
         computeAutomaticValues(m_pCurSMRule_DoubleGusset, (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_DoubleGusset.Joint.InputObjects[2]);
         m_pCurSMRule_DoubleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_DoubleGusset, m_nAutomaticValues, "AutomaticValues2");
         setAutomaticValues(2, m_pCurSMRule_DoubleGusset);
      }

      // Triple gusset rows are recomputed in order 1, 2, 3 from beams 1, 2 and 3, with each row
      // overlaid before the next computation replaces the fields.
      if (null != m_pCurSMRule_TripleGusset) {
         computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[1]);
         m_pCurSMRule_TripleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues");
         setAutomaticValues(1, m_pCurSMRule_TripleGusset);
      }
      if (null != m_pCurSMRule_TripleGusset) {
         computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[2]);
         m_pCurSMRule_TripleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues2");
         setAutomaticValues(2, m_pCurSMRule_TripleGusset);
      }
      // The third row saves its flag under AutomaticValues3.
      if (null != m_pCurSMRule_TripleGusset) {
         computeAutomaticValues(m_pCurSMRule_TripleGusset, (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[0],
                                 (IStraightBeam)m_pCurSMRule_TripleGusset.Joint.InputObjects[3]);
         m_pCurSMRule_TripleGusset.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule_TripleGusset, m_nAutomaticValues, "AutomaticValues3");
         setAutomaticValues(3, m_pCurSMRule_TripleGusset);
      }
   }

   /// <summary>
   /// Locks the three cells of a row. In mode 1 it fills them with the automatic values and saves
   /// them as the row's loading case. In mode 0 it reopens cells for manual editing by the same
   /// rules as callSetJoint. Rows above 2 map to SimpleMaxTorsor3. In manual mode nothing is
   /// written, so the cells keep whatever they last showed.
   /// </summary>
   void setAutomaticValues(int nRow, INodeStressAppModule m_pCurSMRule) {
      // Locking first keeps automatic rows read-only; the manual branch reopens only what is
      // allowed.
      axSimpleTorsors.EnableCell(nRow, 0, 0);
      axSimpleTorsors.EnableCell(nRow, 1, 0);
      axSimpleTorsors.EnableCell(nRow, 2, 0);

      IStressModuleJoint pJoint = m_pCurSMRule.Joint;
      // Only the value 1 counts as automatic; any other value takes the manual branch.
      if(1 == m_nAutomaticValues){
         axSimpleTorsors.set_ItemDoubleValue(nRow, 0, m_dfAutomaticValM);
         axSimpleTorsors.set_ItemDoubleValue(nRow, 1, m_dfAutomaticValN);
         axSimpleTorsors.set_ItemDoubleValue(nRow, 2, m_dfAutomaticValT);

         // The case name follows the row number, the same mapping the cell-edit handler uses.
         if (nRow == 1) {
            callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValT, "SimpleMaxTorsor");
         }
         else if (nRow == 2) {
            callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValT, "SimpleMaxTorsor2");
         }
         else {
            callSetJointSimpleMaxTorsorValues(m_dfAutomaticValM, m_dfAutomaticValN, m_dfAutomaticValT, "SimpleMaxTorsor3");
         }
      }
      else {
         // Detailed torsors leave the row fully locked even in manual mode.
         if (pJoint.UseDetailedTorsors == true) {
            //Nothing enabled
         }
         else {
            // All-cells editing overrides the column indices.
            if (m_bEnableAllCells) {
               axSimpleTorsors.EnableCell(nRow, 0, 1);
               axSimpleTorsors.EnableCell(nRow, 1, 1);
               axSimpleTorsors.EnableCell(nRow, 2, 1);
            }
            else {
               // A -1 index leaves that column locked.
               if (-1 != m_nEnabledColIndex) {
                  axSimpleTorsors.EnableCell(nRow, m_nEnabledColIndex, 1);
               }
               if (-1 != m_nEnabledColIndex2) {
                  axSimpleTorsors.EnableCell(nRow, m_nEnabledColIndex2, 1);
               }
            }
         }
      }
      // Repaints so that enable changes and new values show at once.
      axSimpleTorsors.Refresh();
   }

   /// <summary>
   /// Computes automatic M, N and T for one main and secondary beam pair into the shared
   /// m_dfAutomaticVal fields. Defaults come from Utils.getConfigurationData and are replaced by
   /// values stored on the joint; a missing value is stored back. The formula depends on which rule
   /// fields are set on this instance, not on the rule passed in. Any exception inside is
   /// discarded, and the fields keep whatever was assigned before it.
   /// </summary>
   void computeAutomaticValues(INodeStressAppModule m_pCurSMRule, 
                                IStraightBeam mainBeam, IStraightBeam secBeam) {
      try {
         double dRefSteelP1, dRefSteelV2, dRefSteelV3, dRefSteelPz, dRefSteelPzz;
         Int32 nNAStandardIndex, nUniformLoadTypeIndex, nCaNbMomentIndex, nMomentTypeIndex, nBoltCheckMethodIndex;
         String sUniformLoadValue;
         // These defaults are used only where the joint has no stored value of its own.
         Utils.getConfigurationData(out sUniformLoadValue, out nNAStandardIndex, out nCaNbMomentIndex,
                                    out nUniformLoadTypeIndex, out nMomentTypeIndex, out nBoltCheckMethodIndex);

         // Each joint-level read replaces the configuration default. A missing key throws, and the
         // default is then stored on the joint, so the next read finds it.
         try {
            nNAStandardIndex = (Int32)m_pCurSMRule.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultNAStandard");
         }
         catch (Exception e) {
            m_pCurSMRule.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule, nNAStandardIndex, "DefaultNAStandard");
         }

         try {
            // The value stored under DefaultUniformLoad fills nCaNbMomentIndex, which later
            // selects V3 when it is 0.
            nCaNbMomentIndex = (Int32)m_pCurSMRule.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultUniformLoad");
         }
         catch (Exception e) {
            m_pCurSMRule.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule, nCaNbMomentIndex, "DefaultUniformLoad");
         }

         try {
            // UFLType decides between P1 and V2 when nCaNbMomentIndex is not 0.
            nUniformLoadTypeIndex = (Int32)m_pCurSMRule.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule, "UFLType");
         }
         catch (Exception e) {
            m_pCurSMRule.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule, nUniformLoadTypeIndex, "UFLType");
         }

         try {
            // MomentType 0 selects Pz for the automatic moment, and any other value selects Pzz.
            nMomentTypeIndex = (Int32)m_pCurSMRule.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule, "MomentType");
         }
         catch (Exception e) {
            m_pCurSMRule.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule, nMomentTypeIndex, "MomentType");
         }

         try {
            nBoltCheckMethodIndex = (Int32)m_pCurSMRule.Joint.GetJointNSAModuleSpecificData(m_pCurSMRule, "BoltCheckMethod");
         }
         catch (Exception e) {
            m_pCurSMRule.Joint.SetJointNSAModuleSpecificData(m_pCurSMRule, nBoltCheckMethodIndex, "BoltCheckMethod");
         }

         // Index 0 selects AISC; any other value selects AISI.
         NAStandard eNA_Standard = nNAStandardIndex == 0 ? NAStandard.eAISC : NAStandard.eAISI;
         // Reference efforts for the main-then-secondary pair: P1, V2 and V3 are the candidates
         // for T, and Pz and Pzz for M, chosen by the indices below.
         Utils.getBeamUniformLoadEffort(mainBeam, secBeam, eNA_Standard, out dRefSteelP1, out dRefSteelV2,
                                       out dRefSteelV3, out dRefSteelPz, out dRefSteelPzz);

         // Gusset and bracing family: only the axial column gets a value, the smaller of two
         // results from calls with the beams in each order. For example, 120 from
         // main-then-secondary and 95 from secondary-then-main give N = 95.
         if ((null != m_pCurSMRule_BracingToPlate) || (null != m_pCurSMRule_SingleGusset) ||
             (null != m_pCurSMRule_DoubleGusset) || (null != m_pCurSMRule_TripleGusset)) {
            m_dfAutomaticValT = 0.0;
            m_dfAutomaticValM = 0.0;
            double dfV2_2 = 0.0, dfV3_2 = 0.0;

            // This overload has a sixth output, and only that output is used from each of the two
            // calls.
            Utils.getBeamUniformLoadEffort(mainBeam, secBeam, eNA_Standard, out dRefSteelP1, out dRefSteelV2,
                                          out dRefSteelV3, out dRefSteelPz, out dRefSteelPzz, out dfV2_2);

            Utils.getBeamUniformLoadEffort(secBeam, mainBeam, eNA_Standard, out dRefSteelP1, out dRefSteelV2,
                                          out dRefSteelV3, out dRefSteelPz, out dRefSteelPzz, out dfV3_2);

            m_dfAutomaticValN = Math.Min(dfV2_2, dfV3_2);
         }
         else if ((null != m_pCurSMRule_FrontPlateSplice) || (null != m_pCurSMRule_SpliceJoint)) {
            // Saves the main-then-secondary results before the next call overwrites the out
            // variables.
            double dOldRefSteelV2 = dRefSteelV2;
            double dOldRefSteelP1 = dRefSteelP1;
            double dOldRefSteelV3 = dRefSteelV3;
            double dOldRefSteelPz = dRefSteelPz;
            double dOldRefSteelPzz = dRefSteelPzz;

            Utils.getBeamUniformLoadEffort(secBeam, mainBeam, eNA_Standard, out dRefSteelP1, out dRefSteelV2,
                                          out dRefSteelV3, out dRefSteelPz, out dRefSteelPzz);

            // True when the first ordering gave the smaller value. For example, an old V3 of 40
            // and a new V3 of 55 give T = 40 and bTrue true, so M uses the old Pz or Pzz. A tie
            // gives false, and M then comes from the second ordering.
            bool bTrue = false;
            // Selection order: nCaNbMomentIndex 0 selects V3; otherwise nUniformLoadTypeIndex 0
            // selects P1; otherwise V2 is used.
            if (0 == nCaNbMomentIndex) {
               m_dfAutomaticValT = Math.Min(dRefSteelV3, dOldRefSteelV3);
               bTrue = (dOldRefSteelV3 < dRefSteelV3);
            }
            else if (0 == nUniformLoadTypeIndex) {
               m_dfAutomaticValT = Math.Min(dRefSteelP1, dOldRefSteelP1);
               bTrue = (dOldRefSteelP1 < dRefSteelP1);
            }
            else {
               m_dfAutomaticValT = Math.Min(dRefSteelV2, dOldRefSteelV2);
               bTrue = (dOldRefSteelV2 < dRefSteelV2);
            }

            // Without moment support M is zero. Otherwise nMomentTypeIndex 0 selects Pz and any
            // other value selects Pzz.
            if (m_bJointSupportsMoments) {
               if (0 == nMomentTypeIndex) {
                  m_dfAutomaticValM = bTrue == true ? dOldRefSteelPz : dRefSteelPz;
               }
               else {
                  m_dfAutomaticValM = bTrue == true ? dOldRefSteelPzz : dRefSteelPzz;
               }
            }
            else {
               m_dfAutomaticValM = 0.0;
            }
         }
         else {
            // Remaining rules use the main-then-secondary values directly, with the same selection
            // rules. N is not assigned in this branch or in the splice branch, so it keeps its
            // constructor zero or the value from an earlier call.
            if (0 == nCaNbMomentIndex) {
               m_dfAutomaticValT = dRefSteelV3;
            }
            else if (0 == nUniformLoadTypeIndex) {
               m_dfAutomaticValT = dRefSteelP1;
            }
            else {
               m_dfAutomaticValT = dRefSteelV2;
            }

            // Same moment choice as the splice branch, without the comparison between beam orders.
            if (m_bJointSupportsMoments) {
               if (0 == nMomentTypeIndex) {
                  m_dfAutomaticValM = dRefSteelPz;
               }
               else {
                  m_dfAutomaticValM = dRefSteelPzz;
               }
            }
            else {
               m_dfAutomaticValM = 0.0;
            }
         } 
      }
      catch (Exception e) {
      }
   }

   /// <summary>
   /// Standard designer disposal. The grid and check box were added to Controls, so base.Dispose
   /// releases them.
   /// </summary>
   protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
         components.Dispose();
      }
      base.Dispose(disposing);
   }

   /// <summary>
   /// Designer setup that creates both ActiveX controls, restores their state and layout from
   /// resources, and wires the cell-edit and click events to the handlers above. BeginInit and
   /// EndInit bracket the property loading for the hosted controls.
   /// </summary>
   private void InitializeComponent() {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleTorsorsDlg));
      this.axSimpleTorsors = new AxASTCONTROLSLib.AxAstOCXGrid();
      this.axCheckAutomaticValues = new AxASTCONTROLSLib.AxAstCheckBoxControl();
      ((System.ComponentModel.ISupportInitialize)(this.axSimpleTorsors)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axCheckAutomaticValues)).BeginInit();
      this.SuspendLayout();
      // 
      // axSimpleTorsors
      // 
      resources.ApplyResources(this.axSimpleTorsors, "axSimpleTorsors");
      this.axSimpleTorsors.Name = "axSimpleTorsors";
      this.axSimpleTorsors.OcxState = ((AxHost.State)(resources.GetObject("axSimpleTorsors.OcxState")));
      this.axSimpleTorsors.OnGridCellEdited += new AxASTCONTROLSLib._DAstOCXGridEvents_OnGridCellEditedEventHandler(this.axSimpleTorsors_OnGridCellEdited);
      // 
      // axCheckAutomaticValues
      // 
      resources.ApplyResources(this.axCheckAutomaticValues, "axCheckAutomaticValues");
      this.axCheckAutomaticValues.Name = "axCheckAutomaticValues";
      this.axCheckAutomaticValues.OcxState = ((AxHost.State)(resources.GetObject("axCheckAutomaticValues.OcxState")));
      this.axCheckAutomaticValues.ClickEvent += new EventHandler(this.axCheckAutomaticValues_ClickEvent);
      // 
      // SimpleTorsorsDlg
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = AutoScaleMode.Font;
      this.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.Controls.Add(this.axCheckAutomaticValues);
      this.Controls.Add(this.axSimpleTorsors);
      this.Name = "SimpleTorsorsDlg";
      ((System.ComponentModel.ISupportInitialize)(this.axSimpleTorsors)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axCheckAutomaticValues)).EndInit();
      this.ResumeLayout(false);
   }
}
}
