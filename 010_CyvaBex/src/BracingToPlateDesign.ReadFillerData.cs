/*
 * Copies the saved parameters of one joint into a JointFillerData record, one field per named
 * parameter. For each name, readFillerData asks Utils.getJointParameter on m_joint, passing a
 * fallback value, then casts the returned object to the field's type. Fallbacks are either
 * literals or defaults looked up by key through Utils.getDefaultDBL and Utils.getDefaultSTR. Some
 * of those defaults are read once into locals and reused across several fields. The method only
 * reads the joint and writes the record, so m_joint must already refer to the joint before it is
 * called.
 */
using System;
using Microsoft.Win32;
using ACM = AstSTEELAUTOMATIONLib;
using AstDocReport;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Windows.Forms;


namespace CyvaBex
{    
    public partial class BracingToPlateDesign: ACM.INodeStressAppModule, ACM.INodeStressAppAutoConnection
    {
        /// <summary>
        /// Writes into the caller's fillerData in place through ref and returns nothing. Fields
        /// listed here end up holding the joint's stored value or the fallback, and any others keep
        /// what they had. Each read passes m_joint, a key and a fallback to
        /// Utils.getJointParameter, and the returned object is cast to the field's type. For int
        /// and double fields the cast unboxes, so the object must be exactly that type: a boxed int
        /// cannot be cast to double in C#.
        /// </summary>
        private void readFillerData(ref JointFillerData fillerData)
        {
            /*Read Bolts parameters*/
            fillerData.dBoltDiameter = (double)Utils.getJointParameter(m_joint, "DiagonalBoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));

            /****Main Gusset Dimension Data****/
            fillerData.dGussetThickness = (double)Utils.getJointParameter(m_joint, "Thickness", Utils.getDefaultDBL("C300_Thickness"));
            // Switches like StraightCorner and Centered are ints with fallback 0. Their int
            // literal matches the (int) cast, while double fields take 0.0, and each new default
            // should keep that pairing.
            fillerData.nStraightCorner = (int)Utils.getJointParameter(m_joint, "StraightCorner", 0);
            fillerData.nCentered = (int)Utils.getJointParameter(m_joint, "Centered", 0);

            /*PlateWithBeam Data*/
            fillerData.nShapeAtmainBeam = (int)Utils.getJointParameter(m_joint, "ShapeAtmainBeam", 0);
            fillerData.nShapeAtBeamPlate = (int)Utils.getJointParameter(m_joint, "ShapeAtBeamPlate", 0);
            // DistanceLayout is one of the few switches whose fallback is 1 rather than 0. A joint
            // with no stored value therefore gets layout 1.
            fillerData.nDistanceLayout = (int)Utils.getJointParameter(m_joint, "DistanceLayout", 1);
            fillerData.nAlignedToBasePlate = (int)Utils.getJointParameter(m_joint, "AlignedToBasePlate", 0);
            fillerData.dOffsetFromPlate = (double)Utils.getJointParameter(m_joint, "OffsetFromPlate", 0.0);
            fillerData.dProjection1 = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
            fillerData.dProjection2 = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
            // Plate outline fallbacks are fixed literals (upper width 175, height 225, lower width
            // 225) and follow no stored default key.
            fillerData.dUpperWidth = (double)Utils.getJointParameter(m_joint, "UpperWidth", 175.0);
            fillerData.dHeight = (double)Utils.getJointParameter(m_joint, "Height", 225.0);
            fillerData.dLowerWidth = (double)Utils.getJointParameter(m_joint, "LowerWidth", 225.0);
            fillerData.dOffsetFromPlateBeam = (double)Utils.getJointParameter(m_joint, "OffsetFromPlateBeam", 0.0);
            fillerData.dProjection = (double)Utils.getJointParameter(m_joint,"Projection",0.0);
            fillerData.dGap = (double)Utils.getJointParameter(m_joint, "Gap", 0.0);

            // Read once and reused as fallbacks for the main bolt pattern and both clip-angle
            // blocks. Wx feeds their edge distances and Dx their intermediate distances and
            // spacings, so changing either key moves all of those together.
            double dDefPtnWx = Utils.getDefaultDBL("C0_Pattern_Wx");
            double dDefPtnDx = Utils.getDefaultDBL("C0_Pattern_Dx");

            /*PlateWithBeamToMember*/
            fillerData.nCutBackLayout = (int)Utils.getJointParameter(m_joint, "CutBackLayout", 0);
            // The cut-back fallback is not a stored default. It is whichever of the candidates 25
            // and 25.4 Utils.getUnitDependentValue returns for m_joint.
            fillerData.dCutBack = (double)Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 25, 25.4));
            fillerData.dEdgeDistance1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1", dDefPtnWx);
            // Both bolt counts on the main pattern, along and oblong, fall back to 2.
            fillerData.nNumberOfBoltsAlong = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsAlong", 2);
            fillerData.dIntermediateDistance1 = (double)Utils.getJointParameter(m_joint, "IntermediateDistance1", dDefPtnDx);
            fillerData.dEdgeDistanceGusset = (double)Utils.getJointParameter(m_joint, "EdgeDistanceGusset", dDefPtnWx);
            fillerData.dEdgeDistance2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2", dDefPtnWx);
            fillerData.nNumberOfBoltsOblong = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsOblong", 2);
            fillerData.dIntermediateDistance2 = (double)Utils.getJointParameter(m_joint, "IntermediateDistance2", dDefPtnDx);
            fillerData.nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 0);

            /*Diagonal Gusset Connection Weld Data*/
            double dFillerThk = Utils.getDefaultDBL("C800_Thickness");
            // dFillerThk, read from C800_Thickness just above, is the shared fallback for three
            // weld thicknesses: the diagonal gusset, column gusset and plate-beam gusset welds.
            // The diagonal weld length instead falls back to a fixed 200.
            fillerData.dWeldLengthDiagonalGusset = (double)Utils.getJointParameter(m_joint, "WeldLengthDiagonalGusset", 200.0);
            // The key here is DiagonalGusset, not a name matching the field. Any rename must leave
            // this exact string untouched.
            fillerData.nWeldLocationDiagonalGusset = (int)Utils.getJointParameter(m_joint, "DiagonalGusset", 0);
            fillerData.dWeldThicknessDiagonalGusset = (double)Utils.getJointParameter(m_joint, "WeldThicknessDiagonalGusset", dFillerThk);

            /*Main Gusset Connection Weld Data*/
            fillerData.dWeldColumnGusset = (double)Utils.getJointParameter(m_joint, "ColumnGusset", dFillerThk);

            // Key PlateBeam_Gusset feeds dWeldBasePlateGusset; like ColumnGusset above, key and
            // field name differ.
            fillerData.dWeldBasePlateGusset = (double)Utils.getJointParameter(m_joint, "PlateBeam_Gusset", dFillerThk);

            /*Main Gusset Stiffner Data*/
            fillerData.nStiffener = (int)Utils.getJointParameter(m_joint, "Stiffener", 0);
            // Stiffener thickness shares the C300_Thickness fallback with the gusset thickness and
            // both plate-web thicknesses, so one default key drives all four.
            fillerData.dStiffThickness = (double)Utils.getJointParameter(m_joint, "StiffThickness", Utils.getDefaultDBL("C300_Thickness"));

            /*Plate Web To Beam Data*/
            fillerData.nConnectionAtMember1 = (int)Utils.getJointParameter(m_joint, "ConnectionAtMember1", 0);
            fillerData.nConnectionAtMember2 = (int)Utils.getJointParameter(m_joint, "ConnectionAtMember2", 0);
            // Falls back to the same C401_Diameter key as the diagonal bolts and the slot lengths.
            // It is stored under its own key, so the two diameters can differ per joint.
            fillerData.dMemberBoltsDiameter = (double)Utils.getJointParameter(m_joint, "MemberBoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));

            /*Plate Web To Beam Member 1*/
            fillerData.dThicknessPWBM1 = (double)Utils.getJointParameter(m_joint, "ThicknessPWBM1", Utils.getDefaultDBL("C300_Thickness"));

            // For member 1, each of width and height has a layout switch, a size and two offsets,
            // all falling back to 0.
            fillerData.nWidthLayoutPWBM1 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPWBM1", 0);
            fillerData.dWidthPWBM1 = (double)Utils.getJointParameter(m_joint, "WidthPWBM1", 0.0);
            fillerData.dWidthOffset1PWBM1 = (double)Utils.getJointParameter(m_joint, "WidthOffset1PWBM1", 0.0);
            fillerData.dWidthOffset2PWBM1 = (double)Utils.getJointParameter(m_joint, "WidthOffset2PWBM1", 0.0);

            fillerData.nHeightLayoutPWBM1 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPWBM1", 0);
            fillerData.dHeightPWBM1 = (double)Utils.getJointParameter(m_joint, "HeightPWBM1", 0.0);
            fillerData.dHeightOffset1PWBM1 = (double)Utils.getJointParameter(m_joint, "HeightOffset1PWBM1", 0.0);
            fillerData.dHeightOffset2PWBM1 = (double)Utils.getJointParameter(m_joint, "HeightOffset2PWBM1", 0.0);

            // Bolt pattern keys end in PBM1 while the plate keys above end in PWBM1; both suffixes
            // belong to member 1.
            fillerData.nBoltLayoutPBM1 = (int)Utils.getJointParameter(m_joint, "BoltLayoutPBM1", 0);
            // Falls back to 1, whereas BoltsOnGaugeLine on the main pattern falls back to 0.
            fillerData.nBoltsOnGaugeLinePBM1 = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLinePBM1", 1);
            fillerData.dGaugePBM1 = (double)Utils.getJointParameter(m_joint, "GaugePBM1", 0.0);
            // These fall back to fixed literals rather than the C0_Pattern defaults used by the
            // main pattern and the clip angles. Edge distances take 25 and the intermediate
            // distance takes 50.
            fillerData.dEdgeDistance1PBM1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1PBM1", 25.0);
            fillerData.dEdgeDistance2PBM1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2PBM1", 25.0);
            fillerData.dOffset1PBM1 = (double)Utils.getJointParameter(m_joint, "Offset1PBM1", 0.0);
            fillerData.nNumberOfBoltsPBM1 = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPBM1", 2);
            fillerData.dIntermediateDistancePBM1 = (double)Utils.getJointParameter(m_joint, "IntermediateDistancePBM1", 50.0);
            fillerData.dEdgeDistance3PBM1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3PBM1", 25.0);
            fillerData.dEdgeDistance4PBM1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4PBM1", 25.0);
            fillerData.dOffset2PBM1 = (double)Utils.getJointParameter(m_joint, "Offset2PBM1", 0.0);


            /*Plate Web To Beam Member 2*/
            fillerData.dThicknessPWBM2 = (double)Utils.getJointParameter(m_joint, "ThicknessPWBM2", Utils.getDefaultDBL("C300_Thickness"));

            // Member 2 repeats member 1 key for key, with PWBM2 and PBM2 suffixes and identical
            // fallbacks. A default changed in one block must be copied to the other to keep the
            // two members alike.
            fillerData.nWidthLayoutPWBM2 = (int)Utils.getJointParameter(m_joint, "WidthLayoutPWBM2", 0);
            fillerData.dWidthPWBM2 = (double)Utils.getJointParameter(m_joint, "WidthPWBM2", 0.0);
            fillerData.dWidthOffset1PWBM2 = (double)Utils.getJointParameter(m_joint, "WidthOffset1PWBM2", 0.0);
            fillerData.dWidthOffset2PWBM2 = (double)Utils.getJointParameter(m_joint, "WidthOffset2PWBM2", 0.0);

            fillerData.nHeightLayoutPWBM2 = (int)Utils.getJointParameter(m_joint, "HeightLayoutPWBM2", 0);
            fillerData.dHeightPWBM2 = (double)Utils.getJointParameter(m_joint, "HeightPWBM2", 0.0);
            fillerData.dHeightOffset1PWBM2 = (double)Utils.getJointParameter(m_joint, "HeightOffset1PWBM2", 0.0);
            fillerData.dHeightOffset2PWBM2 = (double)Utils.getJointParameter(m_joint, "HeightOffset2PWBM2", 0.0);

            fillerData.nBoltLayoutPBM2 = (int)Utils.getJointParameter(m_joint, "BoltLayoutPBM2", 0);
            fillerData.nBoltsOnGaugeLinePBM2 = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLinePBM2", 1);
            fillerData.dGaugePBM2 = (double)Utils.getJointParameter(m_joint, "GaugePBM2", 0.0);
            fillerData.dEdgeDistance1PBM2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1PBM2", 25.0);
            fillerData.dEdgeDistance2PBM2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2PBM2", 25.0);
            fillerData.dOffset1PBM2 = (double)Utils.getJointParameter(m_joint, "Offset1PBM2", 0.0);
            fillerData.nNumberOfBoltsPBM2 = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPBM2", 2);
            fillerData.dIntermediateDistancePBM2 = (double)Utils.getJointParameter(m_joint, "IntermediateDistancePBM2", 50.0);
            fillerData.dEdgeDistance3PBM2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance3PBM2", 25.0);
            fillerData.dEdgeDistance4PBM2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance4PBM2", 25.0);
            fillerData.dOffset2PBM2 = (double)Utils.getJointParameter(m_joint, "Offset2PBM2", 0.0);

            /* ClipAngles To M1*/
            String sDefSectionType, sDefSectionSize;
            // The default section name from C0_HyperSectionW is split once into a type and a size
            // through out parameters. Both values must be set here, before the clip-angle reads
            // below use them as fallbacks for members 1 and 2.
            String sDefSection= Utils.getDefaultSTR("C0_HyperSectionW");
            Utils.splitBeamsInternalName(sDefSection, out sDefSectionType, out sDefSectionSize);

            // The angle count falls back to 0, while the bolt count falls back to 3 and
            // SetOutAtMain to 1. The bolt values are therefore filled even when no angles are
            // stored.
            fillerData.nNumberOfAnglesC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "NumberOfAnglesC_BB_BW_WB_M1", 0);
            // The string cast is a reference cast. A null result passes through as null, but any
            // non-string object throws.
            fillerData.sSectionTypeC_BB_BW_WB_M1 = (String)Utils.getJointParameter(m_joint, "SectionTypeC_BB_BW_WB_M1", sDefSectionType);
            fillerData.sSectionSizeC_BB_BW_WB_M1 = (String)Utils.getJointParameter(m_joint, "SectionSizeC_BB_BW_WB_M1", sDefSectionSize);
            fillerData.nLongLegSideC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "LongLegSideC_BB_BW_WB_M1", 0);
            fillerData.nSetOutAtMainC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "SetOutAtMainC_BB_BW_WB_M1", 1);
            // Back marks and the set-out distance fall back to 50, and the clearances and clip
            // angle length fall back to 0.
            fillerData.dBackMark1C_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "BackMark1C_BB_BW_WB_M1", 50.0);
            fillerData.dClipClearanceToMainC_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "ClipClearanceToMainC_BB_BW_WB_M1", 0.0);
            fillerData.nSetOutAtGussetC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "SetOutAtGussetC_BB_BW_WB_M1", 0);
            fillerData.dBackMark2C_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "BackMark2C_BB_BW_WB_M1", 50.0);
            fillerData.dClipClearanceToGussetC_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "ClipClearanceToGussetC_BB_BW_WB_M1", 0.0);
            fillerData.nSetOutC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "SetOutC_BB_BW_WB_M1", 0);
            fillerData.dSetOutDistanceC_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "SetOutDistanceC_BB_BW_WB_M1", 50.0);
            fillerData.nNumberOfBoltsC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsC_BB_BW_WB_M1", 3);
            fillerData.dEdgeDistance1C_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1C_BB_BW_WB_M1", dDefPtnWx);
            fillerData.dSpacingC_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "SpacingC_BB_BW_WB_M1", dDefPtnDx);
            fillerData.dEdgeDistance2C_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2C_BB_BW_WB_M1", dDefPtnWx);
            fillerData.nBoltStaggerC_BB_BW_WB_M1 = (int)Utils.getJointParameter(m_joint, "BoltStaggerC_BB_BW_WB_M1", 0);
            fillerData.dClipAngleLengthC_BB_BW_WB_M1 = (double)Utils.getJointParameter(m_joint, "ClipAngleLengthC_BB_BW_WB_M1", 0.0);

            /* ClipAngles To M2*/
            fillerData.nNumberOfAnglesC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "NumberOfAnglesC_BB_BW_WB_M2", 0);
            // Member 2 clip angles reuse the section type and size split for member 1 and mirror
            // its keys with the M2 suffix.
            fillerData.sSectionTypeC_BB_BW_WB_M2 = (String)Utils.getJointParameter(m_joint, "SectionTypeC_BB_BW_WB_M2", sDefSectionType);
            fillerData.sSectionSizeC_BB_BW_WB_M2 = (String)Utils.getJointParameter(m_joint, "SectionSizeC_BB_BW_WB_M2", sDefSectionSize);
            fillerData.nLongLegSideC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "LongLegSideC_BB_BW_WB_M2", 0);
            fillerData.nSetOutAtMainC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "SetOutAtMainC_BB_BW_WB_M2", 1);
            fillerData.dBackMark1C_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "BackMark1C_BB_BW_WB_M2", 50.0);
            fillerData.dClipClearanceToMainC_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "ClipClearanceToMainC_BB_BW_WB_M2", 0.0);
            fillerData.nSetOutAtGussetC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "SetOutAtGussetC_BB_BW_WB_M2", 0);
            fillerData.dBackMark2C_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "BackMark2C_BB_BW_WB_M2", 50.0);
            fillerData.dClipClearanceToGussetC_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "ClipClearanceToGussetC_BB_BW_WB_M2", 0.0);
            fillerData.nSetOutC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "SetOutC_BB_BW_WB_M2", 0);
            fillerData.dSetOutDistanceC_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "SetOutDistanceC_BB_BW_WB_M2", 50.0);
            fillerData.nNumberOfBoltsC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsC_BB_BW_WB_M2", 3);
            fillerData.dEdgeDistance1C_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance1C_BB_BW_WB_M2", dDefPtnWx);
            fillerData.dSpacingC_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "SpacingC_BB_BW_WB_M2", dDefPtnDx);
            fillerData.dEdgeDistance2C_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "EdgeDistance2C_BB_BW_WB_M2", dDefPtnWx);
            fillerData.nBoltStaggerC_BB_BW_WB_M2 = (int)Utils.getJointParameter(m_joint, "BoltStaggerC_BB_BW_WB_M2", 0);
            fillerData.dClipAngleLengthC_BB_BW_WB_M2 = (double)Utils.getJointParameter(m_joint, "ClipAngleLengthC_BB_BW_WB_M2", 0.0);

            /* Slotted Holes */
            /*Main Member 1 */
            fillerData.nSlottedPartsMainC_M1 = (int)Utils.getJointParameter(m_joint, "SlottedPartsMainC_M1", 0);
            // Slotted holes come in four matching groups: main member and gusset, for each of
            // members 1 and 2. Every group has a parts switch, a direction, an offset and a
            // length.
            fillerData.nSlotDirectionMainC_M1 = (int)Utils.getJointParameter(m_joint, "SlotDirectionMainC_M1", 0);
            fillerData.dSlotOffsetMainC_M1 = (double)Utils.getJointParameter(m_joint, "SlotOffsetMainC_M1", 0.0);
            // The slot length fallback is twice the C401_Diameter default, so a stored default of
            // 20 gives 40. The default is fetched again in each group rather than cached in a
            // local like dDefPtnWx.
            fillerData.dSlotLengthMainC_M1 = (double)Utils.getJointParameter(m_joint, "SlotLengthMainC_M1", Utils.getDefaultDBL("C401_Diameter")*2);

            /*Gusset to M1*/
            fillerData.nSlottedPartsGussetC_M1 = (int)Utils.getJointParameter(m_joint, "SlottedPartsGussetC_M1", 0);
            fillerData.nSlotDirectionGussetC_M1 = (int)Utils.getJointParameter(m_joint, "SlotDirectionGussetC_M1", 0);
            fillerData.dSlotOffsetGussetC_M1 = (double)Utils.getJointParameter(m_joint, "SlotOffsetGussetC_M1", 0.0);
            // Gusset slot to member 1 uses the same doubled-diameter fallback as the main-member
            // slot.
            fillerData.dSlotLengthGussetC_M1 = (double)Utils.getJointParameter(m_joint, "SlotLengthGussetC_M1", Utils.getDefaultDBL("C401_Diameter") * 2);

            /*Main Member 2*/
            fillerData.nSlottedPartsMainC_M2 = (int)Utils.getJointParameter(m_joint, "SlottedPartsMainC_M2", 0);
            fillerData.nSlotDirectionMainC_M2 = (int)Utils.getJointParameter(m_joint, "SlotDirectionMainC_M2", 0);
            fillerData.dSlotOffsetMainC_M2 = (double)Utils.getJointParameter(m_joint, "SlotOffsetMainC_M2", 0.0);
            // Main member 2 slot length repeats the doubled C401_Diameter fallback.
            fillerData.dSlotLengthMainC_M2 = (double)Utils.getJointParameter(m_joint, "SlotLengthMainC_M2", Utils.getDefaultDBL("C401_Diameter") * 2);

            /*Gusset to M2*/
            fillerData.nSlottedPartsGussetC_M2 = (int)Utils.getJointParameter(m_joint, "SlottedPartsGussetC_M2", 0);
            fillerData.nSlotDirectionGussetC_M2 = (int)Utils.getJointParameter(m_joint, "SlotDirectionGussetC_M2", 0);
            fillerData.dSlotOffsetGussetC_M2 = (double)Utils.getJointParameter(m_joint, "SlotOffsetGussetC_M2", 0.0);
            // The last group, gusset to member 2, keeps the same doubled-diameter slot length.
            fillerData.dSlotLengthGussetC_M2 = (double)Utils.getJointParameter(m_joint, "SlotLengthGussetC_M2", Utils.getDefaultDBL("C401_Diameter") * 2);

        }

    }
}
