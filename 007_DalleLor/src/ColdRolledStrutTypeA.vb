' Builds a cold-rolled strut assembly between two members: a strut beam, a cleat at each end,
' holes in the bottom member, bolts and a weld, all added to the rule's result objects. Every
' value is held in shared fields, so the order of calls matters: Initialise must run first to take
' the rule and its joint, then ReadValuesFromTable and the setters fill in the geometry, and only
' then is CreateStrut called. CreateStrut works on one temporary coordinate system copied from the
' system CS, rotating and translating it step by step and undoing most moves, so the order of
' those transforms matters too. For sag bars it calls itself once more to bolt the new top cleat
' to the upper member.
Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

''' <summary>
''' All members are Shared, so one set of values serves every call, and values set for one strut
''' stay in place for the next until they are overwritten.
''' </summary>
Friend Class ColdRolledStrutTypeA

    ''' <summary>
    ''' Joint that creates every beam, bolt, hole and weld; set by Initialise or through ThisJoint.
    ''' </summary>
    Private Shared m_Joint As Joint

    ''' <summary>
    ''' Rule that supplies parameters by name, roof and brace flags, tie cleats, grip lengths and
    ''' the result list; set only by Initialise.
    ''' </summary>
    Private Shared m_Rule As AstCADSRuleBase


    'Member Section Values
    Private Shared m_NumberOfMembers As Integer
    Private Shared m_MemberThickness As Double
    Private Shared m_MemberGuageLine1 As Double
    Private Shared m_MemberGuageLine2 As Double

    'Strut Section Values
    Private Shared m_StrutTypeNameText As String
    Private Shared m_StrutSectionName As String
    Private Shared m_StrutCleatTypeNameText As String
    Private Shared m_StrutCleatSectionName As String
    Private Shared m_StrutCSRotation As Double
    Private Shared m_StrutEndGap As Double
    Private Shared m_StrutOffset As Double
    Private Shared m_StrutRailHoleType As String
    Private Shared m_StrutNumHoleOnRail_X As Integer
    Private Shared m_StrutNumHoleOnRail_Y As Integer
    Private Shared m_StrutHolesPitchAlong As Double
    Private Shared m_StrutCleatLength As Double
    Private Shared m_StrutRotationReference As Integer
    Private Shared m_StrutCleatRefAxis As Integer
    Private Shared m_StrutCleatCSRotation As Double
    Private Shared m_StrutPointRefFactor As Double
    Private Shared m_StrutCleatOffset As Double
    Private Shared m_StrutNumBolts_X As Integer
    Private Shared m_StrutNumBolts_Y As Integer
    Private Shared m_StrutBoltsDiameter As Double

    'Role Objects
    Private Shared m_Role_Struts As Role
    Private Shared m_Role_Strut_Components As Role
    Private Shared m_Role_Bolts As Role
    Private Shared m_Role_Weld As Role

    Private Shared m_StrutOffsetAlongX As Double

    Private Shared m_4HolesMayReqd As Boolean = False

#Region "Properties"

    Friend Shared Property ThisJoint() As Joint
        Get
            Return m_Joint
        End Get
        Set(ByVal Value As Joint)
            m_Joint = Value
        End Set
    End Property

    Friend Shared WriteOnly Property NumberOfMembers() As Integer
        Set(ByVal Value As Integer)
            m_NumberOfMembers = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the thickness or either gauge line here also pushes the same value into
    ''' ColdRolledEavesTieTypeA, which keeps the two classes in step.
    ''' </summary>
    Friend Shared WriteOnly Property MemberThickness() As Double
        Set(ByVal Value As Double)
            m_MemberThickness = Value
            ColdRolledEavesTieTypeA.MemberThickness = Value
        End Set
    End Property 'End - [MemberThickness]

    Friend Shared WriteOnly Property MemberGuageLine1() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine1 = Value
            ColdRolledEavesTieTypeA.MemberGuageLine1 = Value
        End Set
    End Property 'End - [MemberGuageLine1]

    Friend Shared WriteOnly Property MemberGuageLine2() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine2 = Value
            ColdRolledEavesTieTypeA.MemberGuageLine2 = Value
        End Set
    End Property 'End - [MemberGuageLine2]
    Friend Shared Property StrutPointRefFactor() As Double
        Get
            Return m_StrutPointRefFactor
        End Get
        Set(ByVal Value As Double)
            m_StrutPointRefFactor = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutEndGap() As Double
        Set(ByVal Value As Double)
            m_StrutEndGap = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCSRotation() As Double
        Set(ByVal Value As Double)
            m_StrutCSRotation = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutOffset() As Double
        Set(ByVal Value As Double)
            m_StrutOffset = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutTypeNameText() As String
        Set(ByVal Value As String)
            m_StrutTypeNameText = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutSectionName() As String
        Set(ByVal Value As String)
            m_StrutSectionName = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatCSRotation() As Double
        Set(ByVal Value As Double)
            m_StrutCleatCSRotation = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatLength() As Double
        Set(ByVal Value As Double)
            m_StrutCleatLength = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatTypeNameText() As String
        Set(ByVal Value As String)
            m_StrutCleatTypeNameText = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatSectionName() As String
        Set(ByVal Value As String)
            m_StrutCleatSectionName = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatRefAxis() As Integer
        Set(ByVal Value As Integer)
            m_StrutCleatRefAxis = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutCleatOffset() As Double
        Set(ByVal Value As Double)
            m_StrutCleatOffset = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutRailHoleType() As String
        Set(ByVal Value As String)
            m_StrutRailHoleType = Value
        End Set
    End Property
    Friend Shared WriteOnly Property StrutBoltsDiameter() As Double
        Set(ByVal Value As Double)
            m_StrutBoltsDiameter = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutNumHoleOnRail_X() As Integer
        Set(ByVal Value As Integer)
            m_StrutNumHoleOnRail_X = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutNumHoleOnRail_Y() As Integer
        Set(ByVal Value As Integer)
            m_StrutNumHoleOnRail_Y = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutHolesPitchAlong() As Double
        Set(ByVal Value As Double)
            m_StrutHolesPitchAlong = Value
        End Set
    End Property
    Friend Shared WriteOnly Property StrutNumBolts_X() As Integer
        Set(ByVal Value As Integer)
            m_StrutNumBolts_X = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutNumBolts_Y() As Integer
        Set(ByVal Value As Integer)
            m_StrutNumBolts_Y = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutRotationReference() As Integer
        Set(ByVal Value As Integer)
            m_StrutRotationReference = Value
        End Set
    End Property

    Friend Shared WriteOnly Property Role_Struts() As Role
        Set(ByVal Value As Role)
            m_Role_Struts = Value
        End Set
    End Property

    Friend Shared WriteOnly Property Role_Strut_Components() As Role
        Set(ByVal Value As Role)
            m_Role_Strut_Components = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_Bolts() As Role
        Set(ByVal Value As Role)
            m_Role_Bolts = Value
        End Set
    End Property

    Friend Shared WriteOnly Property Role_Weld() As Role
        Set(ByVal Value As Role)
            m_Role_Weld = Value
        End Set
    End Property

    ''' <summary>
    ''' Readable as well as writable. CreateStrut adds it to the setting-out distance and uses it to
    ''' place a mirrored second set of square holes.
    ''' </summary>
    Friend Shared Property StrutOffsetAlongX() As Double
        Get
            Return m_StrutOffsetAlongX
        End Get
        Set(ByVal Value As Double)
            m_StrutOffsetAlongX = Value
        End Set
    End Property

#End Region

#Region " Initialise RULES "
    ''' <summary>
    ''' Must run before CreateStrut. It stores the rule, whose parameters, flags and result list
    ''' CreateStrut reads, and the rule's joint, which creates every object.
    ''' </summary>
    Friend Shared Sub Initialise(ByVal CurrentRule As AstCADSRuleBase)

        m_Rule = CurrentRule

        m_Joint = CurrentRule.Joint

    End Sub

#End Region

#Region " Read Values from the Table "
    ''' <summary>
    ''' Reads one row of the caller's standards table, which must already be positioned on the
    ''' wanted record; every column is read by a fixed index.
    ''' </summary>
    Friend Shared Sub ReadValuesFromTable(ByVal StandardsTable As DSCODBCCOMLib.OdbcTable)

        'Temp Table
        Dim TempStandardsTable As DSCODBCCOMLib.OdbcTable
        ' Columns 1 and 2 of the row are keys into the accessories sections table. For each key,
        ' that table's column 2 gives the type name and column 1 gives the section name.
        TempStandardsTable = New DSCODBCCOMLib.OdbcTableClass
        TempStandardsTable.SetCurrent("UK_SPT_CR_Accessories_Sections")

        'Strut Type
        TempStandardsTable.SetCurrentKey(StandardsTable.GetAt(1))
        StrutTypeNameText = CType(TempStandardsTable.GetAt(2), String)
        StrutSectionName = CType(TempStandardsTable.GetAt(1), String)

        'Strut Cleat Type
        TempStandardsTable.SetCurrentKey(StandardsTable.GetAt(2))
        ' Same lookup for the cleat, keyed by column 2 of the standards row.
        StrutCleatTypeNameText = CType(TempStandardsTable.GetAt(2), String)
        StrutCleatSectionName = CType(TempStandardsTable.GetAt(1), String)

        'CS Rot
        StrutCSRotation = StandardsTable.GetAt(3)
        'End Gap
        StrutEndGap = StandardsTable.GetAt(4)
        'Offset
        StrutOffset = StandardsTable.GetAt(5)
        'Hole Type
        StrutRailHoleType = StandardsTable.GetAt(6)
        'Num of Holes on the Rail
        StrutNumHoleOnRail_X = StandardsTable.GetAt(7)
        ' With Option Strict Off, the table values are converted implicitly to each property's
        ' type, and a value that cannot be converted raises an error at run time.
        StrutNumHoleOnRail_Y = StandardsTable.GetAt(8)
        'Pitch Along
        StrutHolesPitchAlong = StandardsTable.GetAt(9)
        'Cleat Length
        StrutCleatLength = StandardsTable.GetAt(10)
        'Strut Rotation Reference
        StrutRotationReference = StandardsTable.GetAt(11)

        StrutCleatRefAxis = StandardsTable.GetAt(12)
        StrutCleatCSRotation = StandardsTable.GetAt(13)
        ' This factor scales GuageLine2 to set where across the gauge lines the strut axis lies.
        StrutPointRefFactor = CType(StandardsTable.GetAt(14), Double)
        StrutCleatOffset = StandardsTable.GetAt(15)
        'Holes Info
        StrutNumBolts_X = StandardsTable.GetAt(17)
        StrutNumBolts_Y = StandardsTable.GetAt(18)
        'Bolt Diameter
        StrutBoltsDiameter = StandardsTable.GetAt(20)

    End Sub

#End Region


#Region " CREATING A STRUT  "
    ''' <summary>
    ''' Creates one strut between BottomMember and TopMember at SettingOut along the system X axis,
    ''' together with its cleats, holes, bolts and weld. StrutTopCleat returns the new top cleat, so
    ''' the next level's call can pass it as PreviousStrutTopCleat and bolt through it. StrutSide 1
    ''' turns the working CS half a turn about Y, scaled by the rotation reference. StrutSide 0
    ''' gives a single bolt group unless EavesTieSide is set.
    ''' </summary>
    Friend Shared Sub CreateStrut(ByVal SettingOut As Single, ByRef BottomMember As StraightBeam, ByRef TopMember As StraightBeam, ByVal SysCS As CS3d, ByVal StrutToBeCreate As Boolean, ByVal LevelCount As Integer, ByVal IsSingleDiagonalBrace As Boolean,
                            ByRef StrutTopCleat As StraightBeam, ByRef PreviousStrutTopCleat As StraightBeam, ByVal StrutSide As Integer, Optional ByVal RowCount As Integer = 0, Optional ByVal EavesTieSide As String = "None", Optional ByVal IsPartOfSagBars As Boolean = False, Optional ByVal IsSecondPartOfSagBars As Boolean = False)
        'LevelCount:
        '0 for Eaves tie
        '(NumberOfMembers - 1) for RidgeTie
        '0 and (NumberOfMembers - 1) can exist together

        If BottomMember Is Nothing OrElse TopMember Is Nothing Then
            ' Without both members there is nothing to span, so the strut, both cleats and the
            ' weld are skipped. The holes and bolts below still run.
            StrutToBeCreate = False
        End If

        ' StrutNotch becomes 6 for a single diagonal brace and stays 0 otherwise. UpperPoint and
        ' LowerPoint hold the extra grip lengths given to the two bolts.
        Dim StrutNotch As Single
        Dim SpecialStrutCleatOnLeft As StraightBeam
        Dim UpperPoint As Single
        Dim LowerPoint As Single

        'Variable to control the Subrutine call for cremps and Strut Cleat
        Dim RollStrutOnZAxis As Boolean = False
        Dim CremprAngle As Single

        ' Any StrutSide other than 1 leaves CremprAngle at 0, so only side 1 produces a rotation.
        If StrutSide = 0 Then
            RollStrutOnZAxis = True
        ElseIf StrutSide = -1 Then
            CremprAngle = 0
        ElseIf StrutSide = 1 Then
            CremprAngle = Math.PI
        End If

        'Create Diagonal Brace Temp CS
        Dim CS_DB As CS3d
        ' The code works on a copy, so SysCS itself is never moved. The copy is then shifted along
        ' X by SettingOut plus m_StrutOffsetAlongX; for example, 1200 and 50 give 1250.
        CS_DB = New CS3dClass
        CS_DB.Matrix3d = SysCS.Matrix3d
        CS_DB.Origin.setFrom(SysCS.Origin)

        'Translate Diagonal Brace Temp CS
        CS_DB.TranslateCS(ConstructVector3d(SettingOut + m_StrutOffsetAlongX, 0, 0))

        'Diagonal Brace Calculations
        'CREATE A LINE ALONG MEMBER 1
        Dim DB_GeomAxis As Axis
        Dim DB_CenterAxisPoint As Point3d
        DB_CenterAxisPoint = New Point3d
        ' The start point lies far out along local Y, at a height of GuageLine1 + GuageLine2 ×
        ' factor; for example, 20 + 40 × 0.5 = 40. A line cast from it along −Y is intersected
        ' with BottomMember, and the point passed in receives the hit, which becomes the strut's
        ' lower end.
        DB_CenterAxisPoint.Create(0, 99999999, m_MemberGuageLine1 + (m_MemberGuageLine2 * m_StrutPointRefFactor))
        DB_CenterAxisPoint.TransformBy(CS_DB.Matrix3d)
        DB_GeomAxis = New Axis
        DB_GeomAxis.Direction.setFrom(SysCS.YAxis)
        DB_GeomAxis.Direction.Multiply(-1)
        DB_GeomAxis.Origin.setFrom(New Point3d)
        DB_GeomAxis.Origin.setFrom(DB_CenterAxisPoint)
        Dim DB_IsIntersect As Boolean = False
        'BottomMember
        DB_IsIntersect = DB_GeomAxis.IntersectWithBeam(BottomMember, DB_CenterAxisPoint)

        Dim StrutCreationAllowed As Boolean
        StrutCreationAllowed = True
        If m_Rule.IsRoof Then
            If m_Rule("IsCantilever").Value = 0 Then
                StrutCreationAllowed = True
            Else
                StrutCreationAllowed = False
            End If
        End If

        ' From here the CS origin sits on the bottom member, and the bottom cleat is built around
        ' it.
        CS_DB.Origin = DB_CenterAxisPoint
        Dim StrutCleatOnLeftPoint1, StrutCleatOnLeftPoint2 As Point3d
        StrutCleatOnLeftPoint1 = New Point3d
        StrutCleatOnLeftPoint2 = New Point3d
        Dim StrutCleatUAC As Point3d
        StrutCleatUAC = New Point3d
        Dim StrutText As StraightBeam
        Dim StrutCleatShift As Point3d = New Point3d
        ' Collects the strut and its cleats, so that the weld at the end connects them together.
        Dim StrutCleatOptionsArray As AstObjectsArr = ThisJoint.CreateObjectsArray()

        'Rotate the Strut Temp CS
        CS_DB.RotateCSAroundY(CremprAngle * m_StrutRotationReference)

        ' Before this block the CS was turned about Y by CremprAngle × m_StrutRotationReference,
        ' for example π × 1 for side 1. It is turned back after the block.
        If StrutToBeCreate Then

            'This is a cheat to prevent the Diagonal Brace clashing with the Eaves Tie
            Dim DB_Direction As Vector3d = New Vector3dClass()
            ' Both ends are pulled inward by m_StrutEndGap. The lower point moves up along Y
            ' before the upward line is cast to TopMember, and the upper hit is then moved back
            ' down by the same gap. With members 1000 apart and a gap of 10, the strut is 980
            ' long.
            DB_Direction.setFrom(SysCS.YAxis)
            DB_Direction.Normalize()
            DB_Direction.Multiply(m_StrutEndGap)
            DB_CenterAxisPoint.Add(DB_Direction)

            StrutCleatOnLeftPoint1.setFrom(DB_CenterAxisPoint)

            ' Flipping the axis back to +Y makes the cast from the raised lower point run towards
            ' TopMember.
            DB_GeomAxis.Direction.Multiply(-1)
            DB_GeomAxis.Origin.setFrom(New Point3d)
            DB_GeomAxis.Origin.setFrom(StrutCleatOnLeftPoint1)
            DB_IsIntersect = False
            DB_IsIntersect = DB_GeomAxis.IntersectWithBeam(TopMember, StrutCleatOnLeftPoint1)

            'This is a cheat to prevent the Diagonal Brace clashing with the Eaves Tie
            DB_Direction.Normalize()
            DB_Direction.Multiply(-1 * m_StrutEndGap)
            StrutCleatOnLeftPoint1.Add(DB_Direction)

            ' The strut rotation, converted from degrees to radians, applies only while the strut
            ' is offset and created, and is then reversed. The offset moves both ends the same
            ' distance along the rotated Z axis.
            CS_DB.RotateCSAroundY((m_StrutCSRotation * Math.PI / 180))

            'Shift the diag brace away from the connection by the Strut Offset
            DB_Direction.setFrom(CS_DB.ZAxis)
            DB_Direction.Multiply(m_StrutOffset)
            DB_CenterAxisPoint.Add(DB_Direction)
            StrutCleatOnLeftPoint1.Add(DB_Direction)

            'Create the Strut
            Dim TheSpecialStrut As StraightBeam
            TheSpecialStrut = ThisJoint.CreateStraightBeam(m_StrutTypeNameText, m_StrutSectionName, m_Role_Struts, DB_CenterAxisPoint, StrutCleatOnLeftPoint1, CS_DB)
            TheSpecialStrut.Material = CType(m_Rule("StrutMaterial").Value, String)
            TheSpecialStrut.Coating = CType(m_Rule("StrutCoating").Value, String)
            TheSpecialStrut.Denotation = CType(m_Rule("StrutName").Value, String)
            TheSpecialStrut.ItemNumber = CType(m_Rule("StrutCommodity").Value, String)
            TheSpecialStrut.IsMainPart = True

            ' Only the VS and RS strut types get a main-part prefix; any other type leaves it
            ' unset.
            If m_Rule("StrutType").Value = "VS" Then
                TheSpecialStrut.MainPartPrefix = m_Rule("VerticalStrutPrefix").Value
            ElseIf m_Rule("StrutType").Value = "RS" Then
                TheSpecialStrut.MainPartPrefix = m_Rule("RestraintStrutPrefix").Value
            End If

            ' Each new part goes both to the rule's results and to the weld group.
            m_Rule.ResultObjects.Add(TheSpecialStrut)
            StrutCleatOptionsArray.Add(TheSpecialStrut)

            'Rotate the Strut Temp CS back
            CS_DB.RotateCSAroundY(m_StrutCSRotation * Math.PI / -180)
            'set beam reference axis
            TheSpecialStrut.SetBeamRefAxis(CType(1, eProfRefAxis))

            DB_Direction.setFrom(SysCS.XAxis)
            DB_Direction.Multiply(m_StrutOffset * -2)

            ' The weld point starts at the strut's start CS origin and is moved by −m_StrutOffset
            ' along the CS X axis.
            StrutCleatShift.setFrom(TheSpecialStrut.getSysCSStart.Origin)

            'Shift the weld point away from the connection by the Strut Offset
            DB_Direction.setFrom(CS_DB.XAxis)
            DB_Direction.Multiply(m_StrutOffset * -1)
            StrutCleatShift.Add(DB_Direction)

            ' The bottom cleat is centred on the CS origin along the cleat-rotated Z axis. With a
            ' cleat length of 100, one end lies 50 behind the origin and StrutCleatUAC lies 50
            ' ahead. DB_Direction is reversed in place, so both ends use the same vector.
            CS_DB.RotateCSAroundY(((CType(m_StrutCleatCSRotation, Double)) * (Math.PI) / 180))
            StrutCleatOnLeftPoint2.setFrom(CS_DB.Origin)
            DB_Direction.setFrom(CS_DB.ZAxis)
            DB_Direction.Multiply(m_StrutCleatLength * -1 / 2)
            StrutCleatOnLeftPoint2.Add(DB_Direction)
            StrutCleatUAC.setFrom(CS_DB.Origin)
            DB_Direction.Multiply(-1)
            StrutCleatUAC.Add(DB_Direction)

            'Create the Strut Cleat on the Left
            SpecialStrutCleatOnLeft = ThisJoint.CreateStraightBeam(m_StrutCleatTypeNameText, m_StrutCleatSectionName, m_Role_Strut_Components, StrutCleatOnLeftPoint2, StrutCleatUAC, CS_DB)
            SpecialStrutCleatOnLeft.Material = CType(m_Rule("StrutFixingMaterial").Value, String)
            SpecialStrutCleatOnLeft.Coating = CType(m_Rule("StrutFixingCoating").Value, String)
            SpecialStrutCleatOnLeft.Denotation = CType(m_Rule("StrutFixingName").Value, String)
            SpecialStrutCleatOnLeft.ItemNumber = CType(m_Rule("StrutFixingCommodity").Value, String)
            m_Rule.ResultObjects.Add(SpecialStrutCleatOnLeft)
            StrutCleatOptionsArray.Add(SpecialStrutCleatOnLeft)

            ' BeamOffsetY takes the negated cleat offset, and the top cleat later uses the same
            ' reference axis and offset.
            SpecialStrutCleatOnLeft.SetBeamRefAxis(m_StrutCleatRefAxis)
            SpecialStrutCleatOnLeft.BeamOffsetY = (CType(m_StrutCleatOffset, Double)) * -1

            ' Undoes the cleat rotation, so that later transforms start from the strut-side
            ' orientation.
            CS_DB.RotateCSAroundY((CType(m_StrutCleatCSRotation, Double)) * (Math.PI) / -180)

        End If


        'Rotate the Strut Temp CS back
        CS_DB.RotateCSAroundY((CremprAngle * m_StrutRotationReference) * -1)

        'Translate Strut Temp CS
        CS_DB.TranslateCS(ConstructVector3d(0, 0, ((m_MemberGuageLine2 * m_StrutPointRefFactor * -1) + (m_MemberGuageLine2 / 2))))

        ' After the side rotation is undone, the origin moves along Z by GuageLine2/2 − GuageLine2
        ' × factor (40 and 0.25 give +10), and the CS is turned −90° about X for the hole
        ' patterns. Both moves are reversed once the holes are made.
        CS_DB.RotateCSAroundX(-Math.PI / 2)

        Dim TempStrutBoltsArray As AstObjectsArr
        TempStrutBoltsArray = ThisJoint.CreateObjectsArray()

        Dim TempBladeHeightOnNextMember As Single
        ' End levels (eaves at 0 and ridge at the last member) and both sag-bar parts add one
        ' member thickness to the bolt grip; other levels add nothing.
        If LevelCount = 0 OrElse LevelCount = m_NumberOfMembers - 1 OrElse IsPartOfSagBars OrElse IsSecondPartOfSagBars Then
            TempBladeHeightOnNextMember += m_MemberThickness
        End If
        If IsSingleDiagonalBrace Then StrutNotch = 6

        If (m_StrutRailHoleType) = "Square" Then

            Dim TempStrutBoltsObjects As AstObjectsArr
            TempStrutBoltsObjects = ThisJoint.CreateObjectsArray()
            ' Square holes are the bolt diameter + 2 each way, laid out NumHoleOnRail_X by
            ' NumHoleOnRail_Y, with the along pitch and with GuageLine2 as the across spacing.
            TempStrutBoltsObjects = CreateASObjects.CreateRectangularHoles(BottomMember, CS_DB, (CType(m_StrutBoltsDiameter, Double) + 2),
                                                                                 (CType(m_StrutBoltsDiameter, Double) + 2),
                                                                                 (CType(m_StrutNumHoleOnRail_X, Integer)),
                                                                                 (CType(m_StrutNumHoleOnRail_Y, Integer)),
                                                                                 (CType(m_StrutHolesPitchAlong, Double)),
                                                                                 (CType(m_MemberGuageLine2, Double)))

            For Each TempStrutBolts As AstObject In TempStrutBoltsObjects
                m_Rule.ResultObjects.Add(TempStrutBolts)
            Next

            If m_StrutOffsetAlongX <> 0 Then

                ' For a single diagonal brace shifted along X, a second hole set is made, mirrored
                ' about SettingOut. With an offset of 50, the first set is at SettingOut + 50 and
                ' this one is 100 back, at SettingOut − 50. The CS is then moved forward again.
                If IsSingleDiagonalBrace Then

                    Dim StrutOffsetAlongXDir As Vector3d
                    StrutOffsetAlongXDir = New Vector3dClass()
                    StrutOffsetAlongXDir.setFrom(SysCS.XAxis)
                    StrutOffsetAlongXDir.Multiply(-2 * m_StrutOffsetAlongX)

                    CS_DB.TranslateCS(StrutOffsetAlongXDir)
                    TempStrutBoltsObjects = CreateASObjects.CreateRectangularHoles(BottomMember, CS_DB, (CType(m_StrutBoltsDiameter, Double) + 2),
                                                                                         (CType(m_StrutBoltsDiameter, Double) + 2),
                                                                                         (CType(m_StrutNumHoleOnRail_X, Integer)),
                                                                                         (CType(m_StrutNumHoleOnRail_Y, Integer)),
                                                                                         (CType(m_StrutHolesPitchAlong, Double)),
                                                                                         (CType(m_MemberGuageLine2, Double)))

                    For Each TempStrutBolts As AstObject In TempStrutBoltsObjects
                        m_Rule.ResultObjects.Add(TempStrutBolts)
                    Next

                    StrutOffsetAlongXDir.Multiply(-1)
                    CS_DB.TranslateCS(StrutOffsetAlongXDir)

                End If

            End If

        ElseIf (m_StrutRailHoleType) = "Round" Then
            ' Round holes are made only when NumHoleOnRail_Y is above 1. The CS is shifted half of
            ' GuageLine2 across before the pattern is placed and shifted back after, and the
            ' pattern takes the along pitch, GuageLine2 and NumHoleOnRail_X.
            If CType(m_StrutNumHoleOnRail_Y, Integer) > 1 Then
                CS_DB.TranslateCS(ConstructVector3d(0, (m_MemberGuageLine2 / 2), 0))
                Dim PlateHoles As Hole
                PlateHoles = CType(BottomMember, StraightBeam).CreateHolePattern(ConstructRole("Not_Visible"), CType(1, eHoleType), CType(2, ePatternArranger), ((CType(m_StrutBoltsDiameter, Double) + 2)), CType(1, eBeamEnd), CS_DB)
                PlateHoles.SetRectangularArrangerInfo(CType(m_StrutHolesPitchAlong, Double), (CType(m_MemberGuageLine2, Double)), CType(m_StrutNumHoleOnRail_X, Double), 1)
                CS_DB.TranslateCS(ConstructVector3d(0, (m_MemberGuageLine2 / 2) * -1, 0))
                m_Rule.ResultObjects.Add(PlateHoles)
            End If

        End If

        ' The bottom member is the first part in the set that the strut bolts connect, in both
        ' bolt branches.
        TempStrutBoltsArray.Add(BottomMember)

        CS_DB.RotateCSAroundX(Math.PI / 2)

        'Translate Strut Temp CS
        CS_DB.TranslateCS(ConstructVector3d(0, 0, (((m_MemberGuageLine2 / -2) + (m_MemberGuageLine2 * m_StrutPointRefFactor)))))

        ' With the −90° turn and the Z shift both reversed, the bolt CS is a copy of the working
        ' CS turned −90° about X. Its Z axis is the bolt axis used in the tie-cleat tests below.
        Dim StrutActualOrianttion As CS3d
        StrutActualOrianttion = New CS3dClass
        StrutActualOrianttion.Origin = CS_DB.Origin
        StrutActualOrianttion.Matrix3d = (CS_DB.Matrix3d)
        StrutActualOrianttion.RotateCSAroundX(-Math.PI / 2)

        'CREATE THE STRUT BOLTS
        If (EavesTieSide <> "None") OrElse ((StrutSide <> 0) _
            AndAlso (((LevelCount = m_NumberOfMembers - 2) AndAlso m_Rule.IsTopBraceInversed) = False) AndAlso ((StrutNotch > 0) OrElse (CType(m_Rule.BoltsAdditionalGripLenghts(LevelCount, RowCount), Double) > 0))) Then

            ' This branch runs when EavesTieSide is anything but "None", or for a side strut (side
            ' not 0) that has a notch or an extra grip and is not the level below an inversed top
            ' brace. It places two single bolts at opposite corners of the NumBolts_X × NumBolts_Y
            ' grid. With 2 × 1 bolts at a pitch of 60, the first sits at −30 along X and the
            ' second, after the +60 move, at +30.
            StrutActualOrianttion.RotateCSAroundZ(CremprAngle * m_StrutRotationReference)
            StrutActualOrianttion.TranslateCS(ConstructVector3d((CType((m_StrutNumBolts_X - 1), Double) * CType(m_StrutHolesPitchAlong, Double) * -1 / 2), (CType((m_StrutNumBolts_Y - 1), Double) * CType(m_MemberGuageLine2, Double) * -1 / 2), 0))

            Dim BoltsAxisUpperPoint, BoltsAxisLowerPoint As Point3d
            BoltsAxisUpperPoint = New Point3d()
            BoltsAxisLowerPoint = New Point3d()

            ' At the top level with an inversed top brace, the side is flipped here and flipped
            ' again by a matching step after the grip lengths are assigned.
            If (LevelCount = m_NumberOfMembers - 1) AndAlso m_Rule.IsTopBraceInversed Then StrutSide = StrutSide * -1

            ' A cantilever VS roof strut takes its side from the purlin restraint position: "Left"
            ' gives 1 and anything else gives −1, whatever side was passed in.
            If (m_Rule.IsRoof AndAlso ((m_Rule("IsCantilever").Value = 1) AndAlso ((m_Rule("StrutType")).Value = "VS"))) Then
                If m_Rule("CantileverPurlinRestraintPosition").Value = "Left" Then
                    StrutSide = 1
                Else
                    StrutSide = -1
                End If
            End If

            ' Side 1 puts the notch on the upper point and the rule's extra grip on the lower
            ' point; any other side swaps them. Both points add the blade height. For example, a
            ' notch of 6, a thickness of 1.5 and a grip of 3 give upper 7.5 and lower 4.5 for side
            ' 1.
            If StrutSide = 1 Then
                UpperPoint = StrutNotch + TempBladeHeightOnNextMember
                LowerPoint = m_Rule.BoltsAdditionalGripLenghts(LevelCount, RowCount) + TempBladeHeightOnNextMember
            Else
                LowerPoint = StrutNotch + TempBladeHeightOnNextMember
                UpperPoint = m_Rule.BoltsAdditionalGripLenghts(LevelCount, RowCount) + TempBladeHeightOnNextMember
            End If

            If (LevelCount = m_NumberOfMembers - 1) AndAlso m_Rule.IsTopBraceInversed Then StrutSide = StrutSide * -1

            BoltsAxisUpperPoint.setFrom(StrutActualOrianttion.Origin)
            Dim SpecialStrutBoltOnLeft As Bolt
            SpecialStrutBoltOnLeft = ThisJoint.CreateBoltInfinitMid(m_Role_Bolts, CType(m_Rule("StrutBoltsGrade").Value, String), CType(m_Rule("StrutBoltsType").Value, String), CType(m_StrutHolesPitchAlong, Double), (CType(m_MemberGuageLine2, Double)), 1, 1, CType(m_StrutBoltsDiameter, Double), StrutActualOrianttion)
            ' The top level and the second sag-bar part bolt through the previous level's top
            ' cleat only. Middle levels outside sag bars go through this strut's bottom cleat and,
            ' when present, the previous top cleat. Level 0 and the first sag-bar part use the
            ' bottom cleat alone.
            If (LevelCount = m_NumberOfMembers - 1) OrElse IsSecondPartOfSagBars Then
                If PreviousStrutTopCleat IsNot Nothing Then
                    TempStrutBoltsArray.Add(PreviousStrutTopCleat)
                End If
            ElseIf ((LevelCount > 0) AndAlso (IsPartOfSagBars = False)) Then
                TempStrutBoltsArray.Add(SpecialStrutCleatOnLeft)
                If PreviousStrutTopCleat IsNot Nothing Then
                    TempStrutBoltsArray.Add(PreviousStrutTopCleat)
                End If
            Else
                TempStrutBoltsArray.Add(SpecialStrutCleatOnLeft)
            End If
            SpecialStrutBoltOnLeft.BoltSet = m_Rule("StrutBoltsAssembly").Value
            SpecialStrutBoltOnLeft.SetHoleTolerance(2, True)
            SpecialStrutBoltOnLeft.Connect(TempStrutBoltsArray)

            StrutActualOrianttion.TranslateCS(ConstructVector3d(CType(((m_StrutNumBolts_X - 1)), Double) * CType(m_StrutHolesPitchAlong, Double), CType(((m_StrutNumBolts_Y - 1)), Double) * CType(m_MemberGuageLine2, Double), 0))

            BoltsAxisLowerPoint.setFrom(StrutActualOrianttion.Origin)
            Dim SpecialStrutBoltOnRight As Bolt
            SpecialStrutBoltOnRight = ThisJoint.CreateBoltInfinitMid(m_Role_Bolts, CType(m_Rule("StrutBoltsGrade").Value, String), CType(m_Rule("StrutBoltsType").Value, String), CType(m_StrutHolesPitchAlong, Double), (CType(m_MemberGuageLine2, Double)), 1, 1, CType(m_StrutBoltsDiameter, Double), StrutActualOrianttion)
            SpecialStrutBoltOnRight.BoltSet = m_Rule("StrutBoltsAssembly").Value
            SpecialStrutBoltOnRight.SetHoleTolerance(2, True)
            SpecialStrutBoltOnRight.Connect(TempStrutBoltsArray)
            ' On roofs, the left bolt gets the upper grip when the diagonal brace location factor
            ' is 0 and either the strut is RS, or it is not RS and the pitch is 0. In every other
            ' case, including all non-roof cases, the left bolt gets the lower grip.
            If m_Rule.IsRoof Then
                If ((ColdRolledDiagonalBraceTypeA.DBLocationFactor = 0) AndAlso (m_Rule("StrutType").Value = "RS")) OrElse
                    ((m_Rule("StrutType").Value <> "RS") AndAlso ((m_StrutHolesPitchAlong = 0) AndAlso (ColdRolledDiagonalBraceTypeA.DBLocationFactor = 0))) Then

                    SpecialStrutBoltOnLeft.BindingLengthAddition = UpperPoint
                    SpecialStrutBoltOnRight.BindingLengthAddition = LowerPoint

                Else
                    SpecialStrutBoltOnLeft.BindingLengthAddition = LowerPoint
                    SpecialStrutBoltOnRight.BindingLengthAddition = UpperPoint
                End If
            Else
                SpecialStrutBoltOnLeft.BindingLengthAddition = LowerPoint
                SpecialStrutBoltOnRight.BindingLengthAddition = UpperPoint
            End If

            ' TempTopCleat stays Nothing on middle levels, so the cleat check below acts only on
            ' the eaves tie cleat at level 0 or the ridge tie cleat at the last level, for the
            ' given row.
            Dim TempTopCleat As StraightBeam
            If LevelCount = 0 Then
                TempTopCleat = m_Rule.EavesTieCleats(RowCount)
            ElseIf LevelCount = m_NumberOfMembers - 1 Then
                TempTopCleat = m_Rule.RidgeTieCleats(RowCount)
            End If
            If m_Rule.IsRoof Then
                If (LevelCount = 0) OrElse (LevelCount = m_NumberOfMembers - 1) Then
                    If TempTopCleat IsNot Nothing Then
                        Dim TempCleatHolesObjects As AstObjectsArr
                        TempCleatHolesObjects = ThisJoint.CreateObjectsArray()

                        ' Holes changed in the tie cleat use hole type 1 with tolerance 6, while
                        ' the strut bolts use tolerance 2.
                        Dim DBUpperHoleDef As BoltHoleDefinition
                        DBUpperHoleDef = m_Joint.CreateBoltHoleParameter()
                        DBUpperHoleDef.HoleType = CType(1, eHoleType)
                        DBUpperHoleDef.HoleTolerance = 6


                        TempCleatHolesObjects.Add(TempTopCleat)
                        ' The left bolt axis is tested first. Whichever axis passes through the
                        ' tie cleat also connects the cleat, loses one member thickness from its
                        ' grip addition and has its hole in that cleat changed. At most one bolt
                        ' is altered.
                        If GeometryHelpers.IntersectionOfAxisAndBody(BoltsAxisUpperPoint, StrutActualOrianttion.ZAxis, TempTopCleat, BoltsAxisUpperPoint) Then
                            SpecialStrutBoltOnLeft.Connect(TempCleatHolesObjects)
                            SpecialStrutBoltOnLeft.BindingLengthAddition -= m_MemberThickness
                            SpecialStrutBoltOnLeft.ChangeHole(TempTopCleat, DBUpperHoleDef)

                        ElseIf GeometryHelpers.IntersectionOfAxisAndBody(BoltsAxisLowerPoint, StrutActualOrianttion.ZAxis, TempTopCleat, BoltsAxisLowerPoint) Then
                            SpecialStrutBoltOnRight.Connect(TempCleatHolesObjects)
                            SpecialStrutBoltOnRight.BindingLengthAddition -= m_MemberThickness
                            SpecialStrutBoltOnRight.ChangeHole(TempTopCleat, DBUpperHoleDef)

                        End If

                    End If
                End If
            End If

            ' Both bolts are added to the results only after all connections and grip changes are
            ' made.
            m_Rule.ResultObjects.Add(SpecialStrutBoltOnLeft)
            m_Rule.ResultObjects.Add(SpecialStrutBoltOnRight)

        Else
            'CREATE THE STRUT BOLTS
            Dim SpecialStrutBoltOnLeft As Bolt
            ' This branch places one bolt group of NumBolts_X × NumBolts_Y at the bolt CS and
            ' connects it by the same part rules as the two-bolt branch.
            SpecialStrutBoltOnLeft = ThisJoint.CreateBoltInfinitMid(m_Role_Bolts, CType(m_Rule("StrutBoltsGrade").Value, String), CType(m_Rule("StrutBoltsType").Value, String), CType(m_StrutHolesPitchAlong, Double), (CType(m_MemberGuageLine2, Double)), (CType(m_StrutNumBolts_X, Double)), (CType(m_StrutNumBolts_Y, Double)), CType(m_StrutBoltsDiameter, Double), StrutActualOrianttion)
            If (LevelCount = m_NumberOfMembers - 1) OrElse IsSecondPartOfSagBars Then
                If PreviousStrutTopCleat IsNot Nothing Then
                    TempStrutBoltsArray.Add(PreviousStrutTopCleat)
                End If
            ElseIf ((LevelCount > 0) AndAlso (IsPartOfSagBars = False)) Then
                TempStrutBoltsArray.Add(SpecialStrutCleatOnLeft)
                If PreviousStrutTopCleat IsNot Nothing Then
                    TempStrutBoltsArray.Add(PreviousStrutTopCleat)
                End If
            Else
                TempStrutBoltsArray.Add(SpecialStrutCleatOnLeft)
            End If
            SpecialStrutBoltOnLeft.BoltSet = m_Rule("StrutBoltsAssembly").Value
            SpecialStrutBoltOnLeft.SetHoleTolerance(2, True)
            SpecialStrutBoltOnLeft.Connect(TempStrutBoltsArray)
            ' The level below an inversed top brace gets no notch allowance. Elsewhere, for
            ' example, a single diagonal brace at level 0 with a thickness of 1.5 gets 1.5 + 6 =
            ' 7.5.
            If LevelCount = m_NumberOfMembers - 2 AndAlso m_Rule.IsTopBraceInversed Then
                SpecialStrutBoltOnLeft.BindingLengthAddition = TempBladeHeightOnNextMember
            Else
                SpecialStrutBoltOnLeft.BindingLengthAddition = TempBladeHeightOnNextMember + StrutNotch
            End If
            m_Rule.ResultObjects.Add(SpecialStrutBoltOnLeft)

        End If

        ' Reapplies the side rotation without undoing it again, so the top cleat follows the same
        ' side as the strut.
        CS_DB.RotateCSAroundY(CremprAngle * m_StrutRotationReference)

        'STRUT CLEAT
        If StrutToBeCreate Then
            'Rotate the Strut CLeat Temp CS by Given Angle degrees
            CS_DB.RotateCSAroundY((CType(m_StrutCleatCSRotation, Double)) * (Math.PI) / 180)

            'Put the TrussClreatOnLeft in the right CS for the weld
            StrutCleatOnLeftPoint2.TransformBy(CS_DB.Matrix3d.Inverse)
            ' The cleat end points are moved into the CS's local frame. The CS origin is then
            ' moved by intersecting its Y axis with TopMember, and the points are mapped back
            ' through the moved CS. This carries the bottom cleat's geometry up to the top member
            ' while keeping it unchanged relative to the origin.
            StrutCleatUAC.TransformBy(CS_DB.Matrix3d.Inverse)

            DB_IsIntersect = False
            DB_IsIntersect = GeometryHelpers.IntersectionOfAxisAndBody(((CS_DB).Origin), ((CS_DB).YAxis), TopMember, (CS_DB).Origin)

            StrutCleatOnLeftPoint2.TransformBy(CS_DB.Matrix3d)
            StrutCleatUAC.TransformBy(CS_DB.Matrix3d)

            ' The top cleat is built with its end points swapped compared with the bottom cleat.
            ' It is returned through StrutTopCleat for the next level.
            StrutTopCleat = ThisJoint.CreateStraightBeam(m_StrutCleatTypeNameText, m_StrutCleatSectionName, m_Role_Strut_Components,
                                                            (StrutCleatUAC), (StrutCleatOnLeftPoint2), CS_DB)
            StrutTopCleat.Material = CType(m_Rule("StrutFixingMaterial").Value, String)
            StrutTopCleat.Coating = CType(m_Rule("StrutFixingCoating").Value, String)
            StrutTopCleat.Denotation = CType(m_Rule("StrutFixingName").Value, String)
            StrutTopCleat.ItemNumber = CType(m_Rule("StrutFixingCommodity").Value, String)

            m_Rule.ResultObjects.Add(StrutTopCleat)
            StrutCleatOptionsArray.Add(StrutTopCleat)

            StrutTopCleat.SetBeamRefAxis(m_StrutCleatRefAxis)
            StrutTopCleat.BeamOffsetY = (CType(m_StrutCleatOffset, Double)) * -1

            ' A further cleat rotation follows. The weld is placed at StrutCleatShift in SysCS, so
            ' it does not depend on this CS.
            CS_DB.RotateCSAroundY(CType(m_StrutCleatCSRotation, Double) * Math.PI / 180)
            Dim StrutTopCleatWeldOnStrutLeft As Weld
            ' Seam 0 takes the rule's upper weld settings and seam 1 takes the lower ones, both
            ' with the same distance parameter. The weld then connects the strut and both cleats
            ' collected in StrutCleatOptionsArray.
            StrutTopCleatWeldOnStrutLeft = ThisJoint.CreateWeld(m_Role_Weld, CType(m_Rule("UpperWeldTypeStrut").Value, eWeldType), CType(m_Rule("UpperWeldSizeStrut").Value, Double), StrutCleatShift, SysCS)
            StrutTopCleatWeldOnStrutLeft.ChangeSeamType(CType(0, eWeldSeam), CType(m_Rule("UpperWeldTypeStrut").Value, eWeldType), CType(m_Rule("UpperWeldSurfaceShapeStrut").Value, eWeldSurface), CType(m_Rule("UpperWeldPreparationStrut").Value, eWeldSeamExecType), CType(m_Rule("UpperWeldSizeStrut").Value, Double), CType(m_Rule("LowerWeldDistanceFromUpperStrut").Value, Double))
            StrutTopCleatWeldOnStrutLeft.ChangeSeamType(CType(1, eWeldSeam), CType(m_Rule("LowerWeldTypeStrut").Value, eWeldType), CType(m_Rule("LowerWeldSurfaceShapeStrut").Value, eWeldSurface), CType(m_Rule("LowerWeldPreparationStrut").Value, eWeldSeamExecType), CType(m_Rule("LowerWeldSizeStrut").Value, Double), CType(m_Rule("LowerWeldDistanceFromUpperStrut").Value, Double))
            StrutTopCleatWeldOnStrutLeft.ChangeWeldInfos(CType(m_Rule("WeldSingleLengthStrut").Value, Double), CType(m_Rule("WeldContinuousStrut").Value, Integer), m_Rule("WeldTextStrut").Value)
            m_Rule.ResultObjects.Add(StrutTopCleatWeldOnStrutLeft)
            StrutTopCleatWeldOnStrutLeft.Connect(StrutCleatOptionsArray, CType(1, eAssembleLocation))
        End If

        If IsPartOfSagBars Then
            ' For sag bars, a second pass bolts the new top cleat to the upper member. TopMember
            ' becomes the bottom member and no top member is given, so no strut or cleats are
            ' made, and the cleat just built is passed as the previous top cleat. The 0 given for
            ' EavesTieSide converts to the string "0", which is not "None", so this pass always
            ' takes the two-bolt branch.
            Call CreateStrut(SettingOut, TopMember, Nothing, SysCS, False, LevelCount, False, StrutText, StrutTopCleat, StrutSide, RowCount, 0, False, True)
        End If

    End Sub

#End Region

End Class
