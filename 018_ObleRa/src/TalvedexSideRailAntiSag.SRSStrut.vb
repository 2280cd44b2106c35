' Builds one side-rail strut between two neighbouring rails (or the top rail and the eaves beam),
' together with a cleat at each end, optional packing plates on C-section rails, the bolts that
' fix each cleat to its rail, two end shortenings and a weld. Geometry is worked out in a copy of
' SystemCS whose origin is moved along X by the setting-out distance. Each position comes from
' casting a line along that copy's Y axis through the rails. Fixing bolts are kept in
' m_StrutFixingBolts by row and rail, so that a later call for the next rail in the same row
' reuses the bolt this call leaves at rail + 1. SideRailFlushWeb is changed as a side effect,
' which affects later calls.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports System.Runtime.InteropServices
Imports DSCGEOMCOMLib

Partial Public Class TalvedexSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

#Region "SRS"
	''' <summary>
	''' With IsEavesHanger the strut runs from the last side rail to EavesBeam, otherwise from rail
	''' m_RailCount to rail m_RailCount + 1. IsRCR only changes heights in the eaves-hanger case.
	''' Throws CancelRuleException when the Y-axis line misses either rail.
	''' </summary>
	Private Sub CreateTalvedexSRS(ByVal settingOut As Double, ByVal strutData As ASBaseLibrary.ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False, Optional ByVal IsRCR As Boolean = False)

		' The copy is only translated, never rotated. Its origin moves by settingOut along X, and
		' its axes keep SystemCS's directions.
		Dim rotatedSystemCS As DSCGEOMCOMLib.CS3d = New CS3d
		rotatedSystemCS.setFrom(SystemCS)

		' Y offset used to place packing plates. It is also added to the strut ends and
		' shortenings wherever a plate is present, so that the strut clears it.
		Dim outDistnace As Double = 6

		Dim vect As DSCGEOMCOMLib.Vector3d = New Vector3d, point As DSCGEOMCOMLib.Point3d = New Point3d
		vect.setFrom(rotatedSystemCS.XAxis)
		vect.Normalize()
		vect.Multiply(settingOut)

		point.setFrom(rotatedSystemCS.Origin)
		point.Add(vect)
		rotatedSystemCS.Origin = point

		Dim Inpoint As DSCGEOMCOMLib.Point3d = New Point3d

		' The start point is given in local coordinates: X 0, Y far out at 999999 so the line
		' through it crosses both rails, and Z at the bolt height for the case. For ordinary
		' struts that height is GaugeLine1 plus half of GaugeLine2.
		If IsEavesHanger Then
			If IsRCR Then
				Inpoint.Create(0, 999999, RailData.Height - strutData.CSRotation)
			Else
				Inpoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
			End If
		Else
			Inpoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
		End If
		Inpoint.TransformBy(rotatedSystemCS.Matrix3d)

		' The line runs along local Y through Inpoint. Its hit on the first rail becomes the new
		' Inpoint, and a second line from there finds point4 on the other member.
		Dim intAx As New Axis(rotatedSystemCS.YAxis, Inpoint)

		Dim firstRailObject As StraightBeam
		Dim cleatABeams As StraightBeam
		If IsEavesHanger Then
			firstRailObject = SideRails.Item(SideRails.Count - 1)
			cleatABeams = EavesBeam
		Else
			firstRailObject = SideRails.Item(m_RailCount)
			cleatABeams = SideRails.Item(m_RailCount + 1)
		End If

		Dim firstRailThk As Double = SideAntiSagBase2.GetRailThickness(firstRailObject, ManufacturerName)
		Dim cleatABeamsThk As Double = SideAntiSagBase2.GetRailThickness(cleatABeams, ManufacturerName)

		Dim pointIsOK As Boolean = False
		Dim point1 As DSCGEOMCOMLib.Point3d = New Point3d
		pointIsOK = intAx.IntersectWithBeam(firstRailObject, point1, eBodyContext.eBodyContext_general, True, False)
		If Not pointIsOK Then
			Throw New ASBaseLibrary.CancelRuleException
		End If

		' Inpoint is now the hit point on the first rail. Later steps move it in place, and every
		' cleat and strut position below is derived from it.
		Inpoint.setFrom(point1)

		intAx = New Axis(rotatedSystemCS.YAxis, Inpoint)
		pointIsOK = intAx.IntersectWithBeam(cleatABeams, point1, eBodyContext.eBodyContext_general, True, False)
		If Not pointIsOK Then
			Throw New ASBaseLibrary.CancelRuleException
		End If
		Dim point4 As DSCGEOMCOMLib.Point3d = New Point3d

		point4.setFrom(point1)

		' In the eaves case both points are lowered by half of GaugeLine2. This brings the heights
		' set above (GaugeLine1 + GaugeLine2, or Height − CSRotation) down to the middle of the
		' bolt pair.
		If IsEavesHanger Then
			vect.setFrom(rotatedSystemCS.ZAxis)
			vect.Normalize()
			vect.Multiply(RailData.GaugeLine2 / -2)
			Inpoint.Add(vect)
			point4.Add(vect)
		End If

		Dim point2 As DSCGEOMCOMLib.Point3d = New Point3d
		Dim point3 As DSCGEOMCOMLib.Point3d = New Point3d

		Dim railRotation As DSCGEOMCOMLib.CS3d = New CS3d
		Dim bPackingPlate As Boolean = False
		Dim bBottomPackingPlate As Boolean = False
		Dim packingPlateBeam As StraightBeam = Nothing
		Dim packingPlateBeamB As StraightBeam = Nothing

		' Local role used only for the countersunk bolts that pass through a packing plate. Bolts
		' without a plate use m_BoltsRole.
		Dim boltsRole As Role = ASBaseLibrary.ConstructionHelpers.ConstructRole("Bolt#99", eClassType.eClassBoltSet, False)
		ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(boltsRole)

		' On the first rail of a C section whose flush web includes the bottom, a packing plate is
		' added unless CheckRailFlange passes. When the check passes, the bottom is struck off
		' SideRailFlushWeb (Both becomes Top, Bottom becomes None), so the check is not repeated
		' on later calls.
		If m_RailCount = 0 Then
			If IsCSection Then
				If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
					If CheckRailFlange(rotatedSystemCS, firstRailObject, point4, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
						If SideRailFlushWeb = "Both" Then
							SideRailFlushWeb = "Top"
						ElseIf SideRailFlushWeb = "Bottom" Then
							SideRailFlushWeb = "None"
						End If
					Else
						' Inpoint is moved permanently by outDistnace along Y. The end cleat,
						' bolts and strut built later all sit on the plate's face.
						vect.setFrom(rotatedSystemCS.YAxis)
						vect.Normalize()
						vect.Multiply(outDistnace)
						Inpoint.Add(vect)
						point2.setFrom(Inpoint)
						point3.setFrom(Inpoint)

						' Plate ends are GaugeLine2 + 60 apart, centred on Inpoint along Z. For
						' example, GaugeLine2 = 70 puts the ends at ±65, giving a 130 long plate.
						' Both ends then move back half of outDistnace, so the plate lies between
						' the rail and the cleat.
						vect.setFrom(SystemCS.ZAxis)
						vect.Normalize()
						vect.Multiply((RailData.GaugeLine2 + 60) / 2)
						point2.Add(vect)
						vect.Multiply(-1)
						point3.Add(vect)

						vect.setFrom(rotatedSystemCS.YAxis)
						vect.Normalize()
						vect.Multiply(-outDistnace / 2)
						point2.Add(vect)
						point3.Add(vect)

						railRotation.setFrom(rotatedSystemCS)
						railRotation.RotateCSAroundY((90 / 180) * Math.PI)
						railRotation.RotateCSAroundX((90 / 180) * Math.PI)
						' The role name joins the rail and row counts. The bottom plate's name
						' repeats the row count, which keeps the two plates apart (rail 1, row 2
						' gives "#1012" and "#10122").
						m_PackingPlateRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount, eClassType.eClassStraightBeam, False)
						ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
						packingPlateBeam = ThisJoint.CreateStraightBeam _
								 (strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, point2, point3, railRotation)
						packingPlateBeam.Material = PackingPlateMaterial
						packingPlateBeam.Coating = PackingPlateCoating
						packingPlateBeam.Denotation = PackingPlateName
						packingPlateBeam.Note = PackingPlateOthers
						If PackingPlateCommodity <> "" Then
							packingPlateBeam.ItemNumber = PackingPlateCommodity
						End If
						ResultObjects.Add(packingPlateBeam)

						bPackingPlate = True
					End If
				End If
			End If
		End If
		' Mirror of the first-rail case for the last pair of rails, using the top of the flush-web
		' setting. Here the check is skipped altogether for an eaves hanger strut on an eaves
		' beam. point4 moves against Y instead, and the plate shifts forward by half of
		' outDistnace.
		If m_RailCount = NumberOfRails - 2 Then
			If IsCSection Then
				If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
					If (IsEavesBeam AndAlso EavesHangerStrut) OrElse
					CheckRailFlange(rotatedSystemCS, cleatABeams, Inpoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then

						If SideRailFlushWeb = "Both" Then
							SideRailFlushWeb = "Bottom"
						ElseIf SideRailFlushWeb = "Top" Then
							SideRailFlushWeb = "None"
						End If
					Else
						vect.setFrom(rotatedSystemCS.YAxis)
						vect.Normalize()
						vect.Multiply(-outDistnace)
						point4.Add(vect)
						point2.setFrom(point4)
						point3.setFrom(point4)

						vect.setFrom(SystemCS.ZAxis)
						vect.Normalize()
						vect.Multiply((RailData.GaugeLine2 + 60) / 2)
						point2.Add(vect)
						vect.Multiply(-1)
						point3.Add(vect)

						Dim newPoint As New DSCGEOMCOMLib.Point3d
						newPoint.setFrom(point2)

						vect.setFrom(rotatedSystemCS.YAxis)
						vect.Normalize()
						vect.Multiply(outDistnace / 2)
						point2.Add(vect)
						point3.Add(vect)

						railRotation.setFrom(rotatedSystemCS)
						railRotation.RotateCSAroundY((90 / 180) * Math.PI)
						railRotation.RotateCSAroundX((90 / 180) * Math.PI)

						m_PackingPlateRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount, eClassType.eClassStraightBeam, False)
						ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
						packingPlateBeamB = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, point2, point3, railRotation)
						packingPlateBeamB.Material = PackingPlateMaterial
						packingPlateBeamB.Coating = PackingPlateCoating
						packingPlateBeamB.Denotation = PackingPlateName
						packingPlateBeamB.Note = PackingPlateOthers
						If PackingPlateCommodity <> "" Then
							packingPlateBeamB.ItemNumber = PackingPlateCommodity
						End If
						ResultObjects.Add(packingPlateBeamB)

						bBottomPackingPlate = True
					End If
				End If
			End If
		End If

		' The first end cleat is shifted by Cleat.Offset along X and centred on Inpoint along Z.
		' With Lenght 100, point2 sits at −50 and point3 at +50, because multiplying by −2 turns
		' −50 into +100.
		point2.setFrom(Inpoint)

		vect.setFrom(SystemCS.XAxis)
		vect.Normalize()
		vect.Multiply(strutData.Cleat.Offset)
		point2.Add(vect)

		vect.setFrom(SystemCS.ZAxis)
		vect.Normalize()
		vect.Multiply(strutData.Cleat.Lenght / -2)
		point2.Add(vect)

		point3.setFrom(point2)
		vect.Multiply(-2)
		point3.Add(vect)

		railRotation.setFrom(rotatedSystemCS)
		railRotation.RotateCSAroundZ((90 / 180) * Math.PI)

		m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount, eClassType.eClassStraightBeam, False)
		ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

		Dim strutEndCleat As StraightBeam = ThisJoint.CreateStraightBeam _
				(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, point2, point3, railRotation)
		strutEndCleat.refAxis = eProfRefAxis.eProfRefAxis_6
		strutEndCleat.Material = StrutEndCleatMaterial
		strutEndCleat.Coating = StrutEndCleatCoating
		strutEndCleat.Denotation = StrutEndCleatName
		strutEndCleat.Note = StrutEndCleatOthers
		If StrutEndCleatCommodity <> "" Then
			strutEndCleat.ItemNumber = StrutEndCleatCommodity
		End If
		ResultObjects.Add(strutEndCleat)

		Dim bolt As Bolt

		Dim connectSet As AstObjectsArr = ThisJoint.CreateObjectsArray

		' If an earlier call for the previous rail already left a bolt in this slot, that bolt is
		' reused and this cleat is only added to what it connects. Otherwise a new bolt is made at
		' the cleat's midpoint, moved back by Cleat.Offset onto the rail.
		If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
			railRotation.setFrom(rotatedSystemCS)
			railRotation.RotateCSAroundX((90 / 180) * Math.PI)
			point = ASBaseLibrary.GeometryHelpers.RelativePoint(point2, point3, 0.5)

			vect.setFrom(SystemCS.XAxis)
			vect.Normalize()
			vect.Multiply(strutData.Cleat.Offset * -1)
			point.Add(vect)

			railRotation.Origin = point
			If bPackingPlate Then
				' With a packing plate the bolt is countersunk ("CSK"). It connects the plate, the
				' rail and the cleat, instead of only the rail and the cleat.
				bolt = ThisJoint.CreateBoltInfinitMid(boltsRole, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, railRotation)
				bolt.AssemblyLocation = eAssembleLocation.eColumnWebCleatToColumnWeb
				bolt.BoltSet = BoltsAssembly
				bolt.SetHoleTolerance(2, True)
				connectSet.Add(packingPlateBeam)
				connectSet.Add(firstRailObject)
				connectSet.Add(strutEndCleat)
				bolt.Connect(connectSet, eAssembleLocation.eColumnWebCleatToColumnWeb)

				' The rail gets a countersunk hole: head diameter twice the bolt diameter, and
				' depth (2d − d − 2)/2. For d = 12 that is a 24 head and a depth of 5. The plate
				' gets a slotted hole with tolerance 36 − d, which is 24 for d = 12.
				Dim Holes As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
				Holes.HoleType = eHoleType.eHoleSunk
				Holes.HoleTolerance = 2
				Holes.HoleHeadDiameter = strutData.BoltDiameter * 2
				Holes.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
				Holes.HoleAlpha_e = 90
				bolt.ChangeHole(firstRailObject, Holes)

				Holes.HoleType = eHoleType.eHoleSlotted2
				Holes.HoleTolerance = 36 - strutData.BoltDiameter
				bolt.ChangeHole(packingPlateBeam, Holes)
			Else
				bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, railRotation)
				bolt.AssemblyLocation = eAssembleLocation.eColumnWebCleatToColumnWeb
				bolt.BoltSet = BoltsAssembly
				bolt.SetHoleTolerance(2, True)

				connectSet.Add(firstRailObject)
				connectSet.Add(strutEndCleat)
				bolt.Connect(connectSet, eAssembleLocation.eColumnWebCleatToColumnWeb)
			End If
			ResultObjects.Add(bolt)
			' The bolt is stored in the slot for this row and rail, so it can be found again
			' through this index.
			m_StrutFixingBolts(m_RowCount, m_RailCount) = bolt
		Else
			bolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
			connectSet.Add(strutEndCleat)
			bolt.Connect(connectSet, eAssembleLocation.eColumnWebCleatToColumnWeb)
		End If

		' Role for the second cleat. It repeats the row count so its name differs from the first
		' cleat's.
		m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount & m_RowCount, eClassType.eClassStraightBeam, False)
		ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

		Dim cleatPlane As Plane = New DSCGEOMCOMLib.Plane
		Dim cleatSectionName As String = strutData.DroppedCleatSectionName
		Dim isAtop As Boolean = False
		Dim strutEndCleatB As StraightBeam

		' isAtop holds when CSRotation is below 90. It decides how the eaves cleat's ends are
		' swapped, the strut's extra roll and the eaves start shortening.
		If strutData.CSRotation < 90 Then
			isAtop = True
		End If

		If IsEavesHanger Then
			' Turned eaves cleat: it starts at point4, rises by the height for the case, then
			' drops by EavesBeamGaugeLine3 + Cleat.Offset. It spans ±(43 + Cleat.Offset) along X,
			' so an Offset of 10 gives a length of 106.
			If UseTurnedSRS Then
				point.setFrom(point4)
				vect.setFrom(rotatedSystemCS.ZAxis)
				vect.Normalize()
				If IsRCR Then
					vect.Multiply(strutData.CSRotation + RailData.GaugeLine2 / 2)
				Else
					vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
				End If
				point.Add(vect)

				vect.Normalize()
				vect.Multiply(-1 * EavesBraceData.EavesBeamGaugeLine3 - strutData.Cleat.Offset)
				point.Add(vect)

				point2.setFrom(point)
				point3.setFrom(point)

				vect.setFrom(rotatedSystemCS.XAxis)
				vect.Normalize()
				vect.Multiply(-43 - strutData.Cleat.Offset)
				point2.Add(vect)

				vect.Multiply(-1)
				point3.Add(vect)

				railRotation.setFrom(rotatedSystemCS)
				railRotation.RotateCSAroundZ((180 / 180) * Math.PI)
				railRotation.RotateCSAroundX(-(90 / 180) * Math.PI)

				' When isAtop, the ends are swapped and both are raised by twice Cleat.Offset.
				If isAtop Then
					point.setFrom(point2)
					point2.setFrom(point3)
					point3.setFrom(point)

					vect.setFrom(rotatedSystemCS.ZAxis)
					vect.Normalize()
					vect.Multiply(strutData.Cleat.Offset * 2)
					point2.Add(vect)
					point3.Add(vect)
				End If
			Else
				' Plain eaves cleat: it runs 84 down along Z from a point 13 below the same
				' height, shifted by Cleat.Offset along X. Its section name comes from
				' strutData.HoleType.
				point.setFrom(point4)
				vect.setFrom(rotatedSystemCS.ZAxis)
				vect.Normalize()
				If IsRCR Then
					vect.Multiply(strutData.CSRotation + RailData.GaugeLine2 / 2)
				Else
					vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
				End If
				point.Add(vect)

				vect.setFrom(rotatedSystemCS.ZAxis)
				vect.Normalize()
				vect.Multiply(-13)
				point.Add(vect)

				vect.setFrom(rotatedSystemCS.XAxis)
				vect.Normalize()
				vect.Multiply(strutData.Cleat.Offset)
				point.Add(vect)

				point3.setFrom(point)
				point2.setFrom(point3)

				vect.setFrom(rotatedSystemCS.ZAxis)
				vect.Normalize()
				vect.Multiply(-84)
				point2.Add(vect)

				railRotation.setFrom(rotatedSystemCS)
				railRotation.RotateCSAroundY(-(90 / 180) * Math.PI)
				railRotation.RotateCSAroundX((90 / 180) * Math.PI)

				cleatSectionName = strutData.HoleType
			End If

			strutEndCleatB = ThisJoint.CreateStraightBeam _
							  (strutData.DroppedCleatClassName, cleatSectionName, m_StrutEndCleatRole, point3, point2, railRotation)
			strutEndCleatB.refAxis = eProfRefAxis.eProfRefAxis_6
			strutEndCleatB.Material = StrutEndCleatMaterial
			strutEndCleatB.Coating = StrutEndCleatCoating
			strutEndCleatB.Denotation = StrutEndCleatName
			strutEndCleatB.Note = StrutEndCleatOthers
			If StrutEndCleatCommodity <> "" Then
				strutEndCleatB.ItemNumber = StrutEndCleatCommodity
			End If
			ResultObjects.Add(strutEndCleatB)

			' Eaves stiffeners are placed from point4 against the second cleat just built.
			CreateTalvedexEavesStiffeners(rotatedSystemCS, point4, strutEndCleatB, True)
		Else
			' For an ordinary strut, the second cleat copies the first cleat's ends projected onto
			' the plane through point4 across Y. Both cleats therefore match in X and Z, one on
			' each rail.
			cleatPlane.CreateFromPointAndNormal(point4, rotatedSystemCS.YAxis)
			point2.orthoProject(cleatPlane)
			point3.orthoProject(cleatPlane)

			railRotation.setFrom(rotatedSystemCS)
			railRotation.RotateCSAroundZ((180 / 180) * Math.PI)
			railRotation.RotateCSAroundX(-(90 / 180) * Math.PI)
			strutEndCleatB = ThisJoint.CreateStraightBeam _
						(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, point3, point2, railRotation)
			strutEndCleatB.refAxis = eProfRefAxis.eProfRefAxis_6
			strutEndCleatB.Material = StrutEndCleatMaterial
			strutEndCleatB.Coating = StrutEndCleatCoating
			strutEndCleatB.Denotation = StrutEndCleatName
			strutEndCleatB.Note = StrutEndCleatOthers
			If StrutEndCleatCommodity <> "" Then
				strutEndCleatB.ItemNumber = StrutEndCleatCommodity
			End If
			ResultObjects.Add(strutEndCleatB)

			railRotation.setFrom(rotatedSystemCS)
			railRotation.RotateCSAroundX((90 / 180) * Math.PI)
			Dim boltB As Bolt
			point = ASBaseLibrary.GeometryHelpers.RelativePoint(point2, point3, 0.5)

			vect.setFrom(SystemCS.XAxis)
			vect.Normalize()
			vect.Multiply(strutData.Cleat.Offset * -1)
			point.Add(vect)

			railRotation.Origin = point
			' A bottom packing plate flips the bolt's system half a turn about X and uses the same
			' countersunk and slotted holes as above, this time on the upper rail and the bottom
			' plate.
			If bBottomPackingPlate Then
				railRotation.RotateCSAroundX(180 / 180 * Math.PI)
				boltB = ThisJoint.CreateBoltInfinitMid(boltsRole, BoltsGrade, "CSK", 0.0#, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, railRotation)
				boltB.AssemblyLocation = eAssembleLocation.eColumnWebCleatToColumnWeb
				boltB.BoltSet = BoltsAssembly
				boltB.SetHoleTolerance(2, True)

				ResultObjects.Add(boltB)
				' Stored at rail + 1 so that the next call in this row, for the next rail up,
				' finds this bolt and only adds its own first cleat to it.
				m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = boltB

				connectSet = ThisJoint.CreateObjectsArray
				connectSet.Add(strutEndCleatB)
				connectSet.Add(cleatABeams)
				connectSet.Add(packingPlateBeamB)
				boltB.Connect(connectSet, eAssembleLocation.eColumnWebCleatToColumnWeb)

				Dim Holes As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
				Holes.HoleType = eHoleType.eHoleSunk
				Holes.HoleTolerance = 2
				Holes.HoleHeadDiameter = strutData.BoltDiameter * 2
				Holes.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
				Holes.HoleAlpha_e = 90
				boltB.ChangeHole(cleatABeams, Holes)
				Holes.HoleType = eHoleType.eHoleSlotted2
				Holes.HoleTolerance = 36 - strutData.BoltDiameter
				boltB.ChangeHole(packingPlateBeamB, Holes)
			Else
				boltB = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0#, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, railRotation)
				boltB.AssemblyLocation = eAssembleLocation.eColumnWebCleatToColumnWeb
				boltB.BoltSet = BoltsAssembly
				boltB.SetHoleTolerance(2, True)

				ResultObjects.Add(boltB)
				m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = boltB

				connectSet = ThisJoint.CreateObjectsArray
				connectSet.Add(strutEndCleatB)
				connectSet.Add(cleatABeams)
				boltB.Connect(connectSet, eAssembleLocation.eColumnWebCleatToColumnWeb)
			End If
		End If

		' The first cleat's profile web value is subtracted from Cleat.Offset, so the strut lies
		' against the cleat rather than on its setting-out line.
		Dim dCleatOffset As Double = strutEndCleat.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eWeb)

		point2.setFrom(Inpoint)
		vect.setFrom(rotatedSystemCS.XAxis)
		vect.Normalize()
		vect.Multiply(strutData.Cleat.Offset - dCleatOffset)
		point2.Add(vect)

		' In every case the result sits at local height GaugeLine1 + strutData.Offset. For
		' ordinary struts Inpoint is at GaugeLine1 + GaugeLine2/2, and adding −GaugeLine2/2 +
		' Offset gives that height. In the eaves cases, the lowering above and the RCR terms
		' cancel to the same value.
		vect.setFrom(rotatedSystemCS.ZAxis)
		vect.Normalize()
		If IsRCR Then
			vect.Multiply(((RailData.GaugeLine2 / 2) + strutData.CSRotation) - (RailData.Height - RailData.GaugeLine1) + strutData.Offset)
		Else
			vect.Multiply((RailData.GaugeLine2 / -2) + strutData.Offset)
		End If
		point2.Add(vect)

		Dim shortDist As Double = strutData.EndGap

		' A turned eaves strut is lifted from GaugeLine1 + Offset to Height − EavesBeamGaugeLine3
		' − Cleat.Offset + web. When isAtop it is lifted 2 further.
		If IsEavesHanger AndAlso UseTurnedSRS Then
			Dim newDist As Double
			newDist = RailData.Height - RailData.GaugeLine1 - strutData.Offset
			newDist -= EavesBraceData.EavesBeamGaugeLine3 + strutData.Cleat.Offset - dCleatOffset

			vect.setFrom(rotatedSystemCS.ZAxis)
			vect.Normalize()
			If isAtop Then
				vect.Multiply(newDist + 2)
			Else
				vect.Multiply(newDist)
			End If
			point2.Add(vect)
			shortDist = 20

		ElseIf IsEavesHanger AndAlso Not UseTurnedSRS Then
			Dim newDist As Double
			newDist = ((RailData.GaugeLine2 / -2) + strutData.Offset)
			newDist *= -1
			newDist -= strutData.Cleat.Rotation
			newDist += RailData.Height / 2
			vect.setFrom(rotatedSystemCS.ZAxis)
			vect.Normalize()
			vect.Multiply(newDist)
			point2.Add(vect)
			shortDist = 20
		End If


		' The start point is pushed back along Y by the first rail's thickness, and also by
		' outDistnace when the first rail has a packing plate.
		vect.setFrom(rotatedSystemCS.YAxis)
		vect.Normalize()
		If bPackingPlate Then
			vect.Multiply(-firstRailThk - outDistnace)
		Else
			vect.Multiply(-firstRailThk)
		End If
		point2.Add(vect)

		' The end point is the start point projected onto the plane through point4, so the strut
		' runs straight along Y. It is pushed further by outDistnace when a bottom packing plate
		' sits on the second member.
		cleatPlane.CreateFromPointAndNormal(point4, rotatedSystemCS.YAxis)
		point3.setFrom(point2)
		point3.orthoProject(cleatPlane)

		If bBottomPackingPlate Then
			vect.setFrom(rotatedSystemCS.YAxis)
			vect.Normalize()
			vect.Multiply(outDistnace)
			point3.Add(vect)
		End If

		' The strut's system is turned a quarter turn about Z and a half turn about X. Unless
		' isAtop, it is then rolled by CSRotation degrees: the expression is π × CSRotation / 180,
		' so 120 gives a 120° roll.
		railRotation.setFrom(rotatedSystemCS)
		railRotation.RotateCSAroundZ((90 / 180) * Math.PI)
		railRotation.RotateCSAroundX(((180) / 180) * Math.PI)
		If isAtop Then
			railRotation.RotateCSAroundX(((0 / 180) * Math.PI))
		Else
			railRotation.RotateCSAroundX(((180) / 180) * Math.PI * strutData.CSRotation / 180)
		End If

		m_SRSRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(SRSRoleName & "#6" & m_RailCount & m_RowCount, eClassType.eClassStraightBeam, False)
		ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_SRSRole)

		Dim srs As StraightBeam = ThisJoint.CreateStraightBeam _
					(strutData.ClassName, strutData.SectionName, m_SRSRole, point2, point3, railRotation)
		srs.refAxis = strutData.Cleat.RefAxis
		srs.Material = SRSMaterial
		srs.Coating = SRSCoating
		srs.Denotation = SRSName
		srs.Note = SRSOthers
		If SRSCommodity <> "" Then
			srs.ItemNumber = SRSCommodity
		End If
		srs.Assembly = LotOrPhase
		srs.IsMainPart = True
		srs.MainPartPrefix = SRSPrefix
		ResultObjects.Add(srs)

		' The start cut plane lies past the start point along Y by longDist plus the rail
		' thickness (and plate offset). This undoes the push-back above, leaving the cut longDist
		' clear of the rail face. longDist is EndGap, or 30 for an isAtop eaves strut, or
		' Cleat.CSRotation for other eaves struts.
		point.setFrom(point2)
		vect.setFrom(rotatedSystemCS.YAxis)
		vect.Normalize()
		Dim longDist As Double = strutData.EndGap
		If IsEavesHanger AndAlso isAtop = True Then
			longDist = 30
		ElseIf IsEavesHanger Then
			longDist = strutData.Cleat.CSRotation
		End If
		If bPackingPlate Then
			vect.Multiply((longDist + firstRailThk + outDistnace))
		Else
			vect.Multiply((longDist + firstRailThk))
		End If

		point.Add(vect)

		cleatPlane.CreateFromPointAndNormal(point, rotatedSystemCS.YAxis)

		Dim newBeamShortening As BeamShortening = srs.addBeamShortening(eBeamEnd.eEndSt, cleatPlane)
		ResultObjects.Add(newBeamShortening)

		' The end cut sits back from the end point by EndGap, doubled for eaves struts. When a
		' bottom packing plate is present it also sits back by outDistnace. vect still points
		' along Y, so normalising it gives the Y unit again.
		If IsEavesHanger Then
			longDist = strutData.EndGap * 2
		End If
		point.setFrom(point3)
		vect.Normalize()
		If bBottomPackingPlate Then
			vect.Multiply((-longDist - outDistnace))
		Else
			vect.Multiply((-longDist))
		End If
		point.Add(vect)

		cleatPlane.CreateFromPointAndNormal(point, rotatedSystemCS.YAxis)

		newBeamShortening = srs.addBeamShortening(eBeamEnd.eEndEnd, cleatPlane)
		ResultObjects.Add(newBeamShortening)

		' The weld is placed at the end cut point and joins the first cleat, the strut and the
		' second cleat. It uses the configured upper and lower seam settings.
		Dim srsStrutEndPoint As DSCGEOMCOMLib.Point3d = New Point3d
		srsStrutEndPoint.setFrom(point)

		Dim connectSet2 As AstObjectsArr = ThisJoint.CreateObjectsArray
		connectSet2.Add(strutEndCleat)
		connectSet2.Add(srs)
		connectSet2.Add(strutEndCleatB)

		railRotation.setFrom(rotatedSystemCS)
		railRotation.Origin = srsStrutEndPoint

		Dim weld As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, _
																				  srsStrutEndPoint, railRotation)
		weld.AssemblyLocation = eAssembleLocation.eColumnFlangeBeamToRafter
		weld.ChangeSeamType(eWeldSeam.eFirstRow, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
		weld.ChangeSeamType(eWeldSeam.eSecondRow, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
		weld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
		weld.Connect(connectSet2, eAssembleLocation.eColumnFlangeBeamToRafter)
		ResultObjects.Add(weld)

	End Sub
#End Region

End Class
