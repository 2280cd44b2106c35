/*
 * Builds the gusset-side bolt pattern for a bracing connection, with two routines that differ only
 * in which set of filler fields they read: the M1 fields or the M2 fields. Each routine works in
 * four steps. It optionally adds a bolt row and stores the new count on the joint. It fills the
 * row distances according to the stagger code. It reads the angle profile to set the two column
 * distances and the angle thickness. Last, it sizes each hole as round or slotted. Both routines
 * depend on the class fields m_joint and m_DesignSystem being set before they are called.
 */
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;
using DSCGEOMCOMLib;
using DSCPROFILESACCESSCOMLib;
using eProfCommonData = DSCPROFILESACCESSCOMLib.eProfCommonData;
using ValsaVel;
using System.Drawing.Printing;
using System.Data.SqlClient;
namespace CyvaBex
{
    public partial class BracingToPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        /// <summary>
        /// Fills BoltPattern from the M1 filler fields. Because fillerData is passed by ref, a bolt
        /// count raised here stays in the caller's copy as well as in the joint parameter.
        /// </summary>
        private void getBoltPatternOnGussetAtColum(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset, out double dAngleThickness)
        {
            // All three out values start at zero; only dAngleThickness is reassigned later, from
            // the profile.
            dLeftOffset = 0;
            dRightOffset = 0;
            dAngleThickness = 0;
            // Adds one bolt row in both places, the filler data and the joint parameter, so that
            // later reads of either source agree on the count.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBoltsC_BB_BW_WB_M1 = fillerData.nNumberOfBoltsC_BB_BW_WB_M1 + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsC_BB_BW_WB_M1, "NumberOfBoltsC_BB_BW_WB_M1");
            }
            // With stagger code 4 the pattern is created with one fewer row (N-1), which matches
            // the N distance entries that the final else branch writes.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nBoltStaggerC_BB_BW_WB_M1 == 4 ? fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1 : fillerData.nNumberOfBoltsC_BB_BW_WB_M1, 1, fillerData.dMemberBoltsDiameter, 2);
            // Codes 0, 1 and 3 write N+1 row distances: edge distance 2, then N-1 spacings, then
            // edge distance 1. For example, N=3 with edges 40 and 35 and spacing 70 gives [40, 70,
            // 70, 35], a total of 215.
            if (fillerData.nBoltStaggerC_BB_BW_WB_M1 == 0 || fillerData.nBoltStaggerC_BB_BW_WB_M1 == 1 || fillerData.nBoltStaggerC_BB_BW_WB_M1 == 3)
            {
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance2C_BB_BW_WB_M1;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M1; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M1;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1] = fillerData.dEdgeDistance1C_BB_BW_WB_M1;
            }
            else if (fillerData.nBoltStaggerC_BB_BW_WB_M1 == 2)
            {
                // Shifts the whole group by half a spacing toward the edge-distance-2 end while
                // keeping the total length unchanged. With the same numbers as above, the result
                // is [5, 70, 70, 70], still 215.
                double dEdgeDistance2Pattern1 = fillerData.dEdgeDistance2C_BB_BW_WB_M1 - fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                double dEdgeDistance1Pattern1 = fillerData.dEdgeDistance1C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Pattern1;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M1; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M1;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1] = dEdgeDistance1Pattern1;
            }
            else
            {
                // Adds half a spacing to both edges and drops one spacing, giving N entries. With
                // the same numbers, the result is [75, 70, 70], again 215. Every branch keeps the
                // sum at edge2 + edge1 + (N-1)·spacing.
                double dEdgeDistance2Pattern2 = fillerData.dEdgeDistance2C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                double dEdgeDistance1Pattern2 = fillerData.dEdgeDistance1C_BB_BW_WB_M1 + fillerData.dSpacingC_BB_BW_WB_M1 / 2;
                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Pattern2;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M1;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M1 - 1] = dEdgeDistance1Pattern2;
            }
            // The angle section is looked up by its type and size; TF1 from this profile becomes
            // the returned angle thickness.
            ProfType objProfTypeOperations = new ProfType();
            objProfTypeOperations.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M1, fillerData.sSectionSizeC_BB_BW_WB_M1);
            dAngleThickness = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_TF1);
            double dMetalDepth = 0;
            // Leg side 1 takes the depth D as the leg length that the two column distances share;
            // any other value takes flange width BF1.
            if (fillerData.nLongLegSideC_BB_BW_WB_M1 == 1)
            {
                dMetalDepth = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_D);
            }
            else
            {
                dMetalDepth = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_BF1);
            }
            // In both branches the two column distances add up to dMetalDepth. With set-out 0 the
            // first distance is the back mark itself, for example 55 of 100 gives [55, 45].
            if (fillerData.nSetOutAtGussetC_BB_BW_WB_M1 == 0)
            {
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark2C_BB_BW_WB_M1;
                BoltPattern.IntermedDistCols[1] = dMetalDepth - fillerData.dBackMark2C_BB_BW_WB_M1;
            }
            else
            {
                // Any other set-out value first subtracts the clip clearance. For example, a back
                // mark of 55, a clearance of 10 and a depth of 100 give [45, 55].
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark2C_BB_BW_WB_M1 - fillerData.dClipClearanceToMainC_BB_BW_WB_M1;
                BoltPattern.IntermedDistCols[1] = dMetalDepth - BoltPattern.IntermedDistCols[0];
            }
            // The tolerance is added to the bolt diameter for every hole dimension that is not a
            // slot length. For example, a 20 bolt with a tolerance of 2 gives 22.
            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i = 0; i < 2; i++)
            {
                // Slotted-parts code 3 slots both hole entries, 2 slots only entry 0 and 1 slots
                // only entry 1. Any other value leaves both holes round.
                if ((i == 0 && (fillerData.nSlottedPartsGussetC_M1 == 2 || fillerData.nSlottedPartsGussetC_M1 == 3)) || (i == 1 && (fillerData.nSlottedPartsGussetC_M1 == 1 || fillerData.nSlottedPartsGussetC_M1 == 3)))
                {
                    // Direction 0 runs the slot horizontally, with the slot offset on the
                    // horizontal axis. Any other value swaps the length and offset onto the
                    // vertical axis.
                    if (fillerData.nSlotDirectionGussetC_M1 == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLengthGussetC_M1;
                        BoltPattern.Hole.VertLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffsetGussetC_M1;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLengthGussetC_M1;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffsetGussetC_M1;
                    }
                }
                else
                {
                    // Round holes get equal clearance sizes in both directions and no offset.
                    BoltPattern.Hole.HorizLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }
        }
        /// <summary>
        /// Mirrors the M1 routine step for step but reads and writes only the M2 filler fields and
        /// the NumberOfBoltsC_BB_BW_WB_M2 joint parameter.
        /// </summary>
        private void getBoltPatternOnGussetAtBasePlate(ref JointFillerData fillerData, out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, out double dLeftOffset, out double dRightOffset, out double dAngleThickness)
        {
            // As in the M1 routine, only dAngleThickness is reassigned below.
            dLeftOffset = 0;
            dRightOffset = 0;
            dAngleThickness = 0;
            // Adds one bolt row to both the M2 filler field and the joint parameter, so the two
            // stay equal.
            if (bIncreaseNumberOfRows)
            {
                fillerData.nNumberOfBoltsC_BB_BW_WB_M2 = fillerData.nNumberOfBoltsC_BB_BW_WB_M2 + 1;
                m_joint.SetJointParam(fillerData.nNumberOfBoltsC_BB_BW_WB_M2, "NumberOfBoltsC_BB_BW_WB_M2");
            }
            // With stagger code 4 the pattern again gets N-1 rows, matching the N distance entries
            // written by the last branch.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, fillerData.nBoltStaggerC_BB_BW_WB_M2 == 4 ? fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1 : fillerData.nNumberOfBoltsC_BB_BW_WB_M2, 1, fillerData.dMemberBoltsDiameter, 2);
            // Codes 0, 1 and 3 write N+1 entries: edge distance 2, then N-1 spacings, then edge
            // distance 1.
            if (fillerData.nBoltStaggerC_BB_BW_WB_M2 == 0 || fillerData.nBoltStaggerC_BB_BW_WB_M2 == 1 || fillerData.nBoltStaggerC_BB_BW_WB_M2 == 3)
            {
                BoltPattern.IntermedDistRows[0] = fillerData.dEdgeDistance2C_BB_BW_WB_M2;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M2; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M2;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2] = fillerData.dEdgeDistance1C_BB_BW_WB_M2;
            }
            else if (fillerData.nBoltStaggerC_BB_BW_WB_M2 == 2)
            {
                // Moves half a spacing from the first edge to the last, so the total row length
                // stays the same.
                double dEdgeDistance2Pattern1 = fillerData.dEdgeDistance2C_BB_BW_WB_M2 - fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                double dEdgeDistance1Pattern1 = fillerData.dEdgeDistance1C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Pattern1;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M2; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M2;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2] = dEdgeDistance1Pattern1;
            }
            else
            {
                // Adds half a spacing to both edges and drops one inner spacing, giving N entries
                // with the same total length.
                double dEdgeDistance2Pattern2 = fillerData.dEdgeDistance2C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                double dEdgeDistance1Pattern2 = fillerData.dEdgeDistance1C_BB_BW_WB_M2 + fillerData.dSpacingC_BB_BW_WB_M2 / 2;
                BoltPattern.IntermedDistRows[0] = dEdgeDistance2Pattern2;
                for (int i = 1; i < fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1; i++)
                {
                    BoltPattern.IntermedDistRows[i] = fillerData.dSpacingC_BB_BW_WB_M2;
                }
                BoltPattern.IntermedDistRows[fillerData.nNumberOfBoltsC_BB_BW_WB_M2 - 1] = dEdgeDistance1Pattern2;
            }
            // The M2 angle section supplies both the thickness TF1 and the leg length used for the
            // columns.
            ProfType objProfTypeOperations = new ProfType();
            objProfTypeOperations.createProfType(fillerData.sSectionTypeC_BB_BW_WB_M2, fillerData.sSectionSizeC_BB_BW_WB_M2);
            dAngleThickness = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_TF1);
            double dMetalDepth = 0;
            if (fillerData.nLongLegSideC_BB_BW_WB_M2 == 1)
            {
                dMetalDepth = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_D);
            }
            else
            {
                dMetalDepth = objProfTypeOperations.getGeometricalData(eProfCommonData.PRFCMN_BF1);
            }
            // As for M1, the two column distances always add up to dMetalDepth; a nonzero set-out
            // code moves the first one in by the clip clearance.
            if (fillerData.nSetOutAtGussetC_BB_BW_WB_M2 == 0)
            {
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark2C_BB_BW_WB_M2;
                BoltPattern.IntermedDistCols[1] = dMetalDepth - fillerData.dBackMark2C_BB_BW_WB_M2;
            }
            else
            {
                BoltPattern.IntermedDistCols[0] = fillerData.dBackMark2C_BB_BW_WB_M2 - fillerData.dClipClearanceToMainC_BB_BW_WB_M2;
                BoltPattern.IntermedDistCols[1] = dMetalDepth - BoltPattern.IntermedDistCols[0];
            }
            // Round holes and the cross-slot dimension both use the bolt diameter plus this
            // tolerance.
            double dHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            for (int i = 0; i < 2; i++)
            {
                // Uses the same code mapping as M1: 3 slots both entries, 2 slots entry 0 and 1
                // slots entry 1.
                if ((i == 0 && (fillerData.nSlottedPartsGussetC_M2 == 2 || fillerData.nSlottedPartsGussetC_M2 == 3)) || (i == 1 && (fillerData.nSlottedPartsGussetC_M2 == 1 || fillerData.nSlottedPartsGussetC_M2 == 3)))
                {
                    if (fillerData.nSlotDirectionGussetC_M2 == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dSlotLengthGussetC_M2;
                        BoltPattern.Hole.VertLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = fillerData.dSlotOffsetGussetC_M2;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = fillerData.dSlotLengthGussetC_M2;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = fillerData.dSlotOffsetGussetC_M2;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = fillerData.dMemberBoltsDiameter + dHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }
        }
    }
}
