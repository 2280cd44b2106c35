Imports ASBaseLibrary

''' <summary>
''' Builds diagonal braces (or cleats in their place) between a bottom and a top member for one row
''' of a joint rule, with their shortenings, bolts and holes, and adds every created object to the
''' rule's result list. All state is shared. Initialise binds the joint and the rule, the properties
''' load section, bolt and geometry settings, and then CreateDiagonalBrace is called for each row.
''' It picks the left side, the right side or both from the row index, builds a setting-out system
''' for each side, finds the end points by intersecting axes with the two members, and passes each
''' side to CreateBrace. CreateBoltAtDDB adds an extra strut bolt set when four holes may be needed.
''' </summary>
Friend Class ColdRolledDiagonalBraceTypeA
    'Diagonal Brace Scnd and Thrd Column

    '*************************************************************************
    '* Procedure Name: Initialise
    '*     Procedure Type: Common procedure
    '*     Inputs - CurrentRule  Current Rule
    '*     Outputs - None
    '*     Detailed behaviour -
    '* 1. It initialize the Joint level variables.
    '*************************************************************************
    Friend Enum eSideType
        ''' <summary>
        ''' Used only to classify which sides of the row get a brace; the numeric values are not
        ''' used in any calculation.
        ''' </summary>
        kBoth = 0
        kLeft = -1
        kRight = 1
    End Enum
    ''' <summary>
    ''' Set only by Initialise; every Create method uses it to create beams, bolts and object
    ''' arrays, so Initialise must run first.
    ''' </summary>
    Private Shared m_Joint As AstSTEELAUTOMATIONLib.Joint
    Private Shared m_TypeNameText As String
    Private Shared m_SectionName As String
    Private Shared m_NumberOfRows As Integer
    Private Shared m_StrutHolesPitchAlong As Single
    Private Shared m_BoltsDiameter As Single
    Private Shared m_RoleObject As AstSTEELAUTOMATIONLib.Role
    Private Shared m_BoltsRole As AstSTEELAUTOMATIONLib.Role
    Private Shared m_BoltsRoleStrut As AstSTEELAUTOMATIONLib.Role
    Private Shared m_MemberGaugeLine1 As Single
    Private Shared m_MemberGaugeLine2 As Single
    Private Shared m_ShortenStart As Single
    Private Shared m_ShortenEnd As Single
    Private Shared m_Offset_Z As Single
    ''' <summary>
    ''' Scales the second gauge line in the start point's Z; with gauges 40 and 30, a factor of 0.5
    ''' and an Offset_Z of 10, the brace starts at Z = 40 + 15 - 10 = 45.
    ''' </summary>
    Private Shared m_DBLocationFactor As Single
    ''' <summary>
    ''' Also set only by Initialise; it supplies the row and level counters, the named rule
    ''' parameters, the rafters and the ResultObjects list that collects all output.
    ''' </summary>
    Private Shared m_ThisRule As RoofAntiSagType1
    Private Shared m_StrutBoltsDiameter As Single
    Private Shared m_MemberThickness As Single
    Private Shared m_FBCleat As AstSTEELAUTOMATIONLib.StraightBeam
    Private Shared m_IsFBCleat As Boolean
    Friend Shared Property IsFBCleat() As Boolean
        Get
            Return m_IsFBCleat
        End Get
        Set(ByVal value As Boolean)
            m_IsFBCleat = value
        End Set
    End Property
    Friend Shared Property FBCleat() As AstSTEELAUTOMATIONLib.StraightBeam
        Get
            Return m_FBCleat
        End Get
        Set(ByVal value As AstSTEELAUTOMATIONLib.StraightBeam)
            m_FBCleat = value
        End Set
    End Property
    Friend Shared Property DBLocationFactor() As Single
        Get
            Return m_DBLocationFactor
        End Get
        Set(ByVal value As Single)
            m_DBLocationFactor = value
        End Set
    End Property
    ''' <summary>
    ''' The write-only properties below only store into shared fields, so their values stay in place
    ''' for every later call until they are set again.
    ''' </summary>
    Friend Shared WriteOnly Property Offset_Z() As Single
        Set(ByVal Value As Single)
            m_Offset_Z = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberGaugeLine1() As Single
        Set(ByVal Value As Single)
            m_MemberGaugeLine1 = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberGaugeLine2() As Single
        Set(ByVal Value As Single)
            m_MemberGaugeLine2 = Value
        End Set
    End Property
    Friend Shared WriteOnly Property BoltsRole() As AstSTEELAUTOMATIONLib.Role
        Set(ByVal Value As AstSTEELAUTOMATIONLib.Role)
            m_BoltsRole = Value
        End Set
    End Property
    Friend Shared WriteOnly Property BoltsRoleStrut() As AstSTEELAUTOMATIONLib.Role
        Set(ByVal Value As AstSTEELAUTOMATIONLib.Role)
            m_BoltsRoleStrut = Value
        End Set
    End Property
    Friend Shared WriteOnly Property BoltsDiameter() As Single
        Set(ByVal Value As Single)
            m_BoltsDiameter = Value
        End Set
    End Property
    Friend Shared WriteOnly Property NumberOfRows() As Integer
        Set(ByVal Value As Integer)
            m_NumberOfRows = Value
        End Set
    End Property
    Friend Shared WriteOnly Property StrutHolesPitchAlong() As Single
        Set(ByVal Value As Single)
            m_StrutHolesPitchAlong = Value
        End Set
    End Property
    Friend Shared WriteOnly Property TypeNameText() As String
        Set(ByVal Value As String)
            m_TypeNameText = Value
        End Set
    End Property
    Friend Shared WriteOnly Property SectionName() As String
        Set(ByVal Value As String)
            m_SectionName = Value
        End Set
    End Property
    Friend Shared WriteOnly Property RoleObject() As AstSTEELAUTOMATIONLib.Role
        Set(ByVal Value As AstSTEELAUTOMATIONLib.Role)
            m_RoleObject = Value
        End Set
    End Property
    Friend Shared WriteOnly Property ShortenStart() As Single
        Set(ByVal Value As Single)
            m_ShortenStart = Value
        End Set
    End Property
    Friend Shared WriteOnly Property ShortenEnd() As Single
        Set(ByVal Value As Single)
            m_ShortenEnd = Value
        End Set
    End Property
    ''' <summary>
    ''' With MidSettingOutOffset, decides whether CreateDiagonalBrace adds the extra strut bolt set:
    ''' a positive offset adds it on the left side and a negative one on the right.
    ''' </summary>
    Private Shared m_4HolesMayReqd As Boolean = False
    Friend Shared Property FourHolesMayReqd() As Boolean
        Get
            Return m_4HolesMayReqd
        End Get
        Set(ByVal value As Boolean)
            m_4HolesMayReqd = value
        End Set
    End Property
    Private Shared m_MidSettingOutOffset As Double = 0
    Friend Shared Property MidSettingOutOffset() As Double
        Get
            Return m_MidSettingOutOffset
        End Get
        Set(ByVal value As Double)
            m_MidSettingOutOffset = value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutBoltsDiameter() As Single
        Set(ByVal Value As Single)
            m_StrutBoltsDiameter = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberThickness() As Double
        Set(ByVal Value As Double)
            m_MemberThickness = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be called before the other methods, because they read m_Joint and m_ThisRule without
    ''' checking for Nothing.
    ''' </summary>
    Friend Shared Sub Initialise(ByRef CurrentRule As ASBaseLibrary.ASRuleBase)
        m_Joint = CurrentRule.Joint
        m_ThisRule = CurrentRule
    End Sub
    ''' <summary>
    ''' Returns True when the braces this row needs can be placed. When IsBrace is False,
    ''' CreateBrace only checks the angle and creates nothing, so the call works as a feasibility
    ''' test. BottomMember and TopMember are ByRef and may be swapped inside, but they are swapped
    ''' back before returning.
    ''' </summary>
    Friend Shared Function CreateDiagonalBrace(ByVal SettingOut As Double, ByVal LeftSettingOut As Double, _
    ByVal RightSettingOut As Double, ByVal SystemCS As DSCGEOMCOMLib.CS3d _
    , ByRef BottomMember As AstSTEELAUTOMATIONLib.StraightBeam, ByRef TopMember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal IsBrace As Boolean) As Boolean
        Dim BraceEnd2Shorten As Double
        Dim InvFact As Short
        'if The member layout is contrary to the single layout then for the V purlin the SC cards were ivnersed as  made on the other member web 
        ' as the tube has no web available so change the BottomMember & TopMember , as these members are used to carry Type A beam
        If m_ThisRule.IsTopBraceInversed Then
            ' The swap and the sign flip apply only at the level two below the purlin count; other
            ' levels and non-inversed rules keep InvFact at 1.
            If m_ThisRule.LevelCount = m_ThisRule("NumberOfPurlins").Value - 2 Then
                InvFact = -1
                Dim mem As AstSTEELAUTOMATIONLib.StraightBeam = BottomMember
                BottomMember = TopMember
                TopMember = mem
            Else
                InvFact = 1
            End If
        Else
            InvFact = 1
        End If
        Dim BraceSide As eSideType
        ' Divides as floating point, so with 5 rows the midpoint is 3: rows 1 and 2 brace left,
        ' row 3 both sides, rows 4 and 5 right. With 4 rows the midpoint is 2.5, so no row gets
        ' both sides.
        If m_ThisRule.RowCount + 1 < ((m_NumberOfRows + 1) / 2) Then
            BraceSide = eSideType.kLeft
        ElseIf m_ThisRule.RowCount + 1 > ((m_NumberOfRows + 1) / 2) Then
            BraceSide = eSideType.kRight
        Else
            BraceSide = eSideType.kBoth
        End If
        Dim BraceEnd1Shorten As Double = -m_ShortenStart
        Dim SettingOutX As Double
        Dim SettingOutY As Double
        Dim DoubleBolting As Boolean

        ' The first and last rows take their setting out from rule parameters, shorten the far end
        ' by -ShortenEnd and bolt to the rafter. Middle rows sit half a strut pitch along, with no
        ' Y offset, and are not bolted.
        If m_ThisRule.RowCount + 1 = 1 Then
            SettingOutX = m_ThisRule("SettingOutXLeft").Value
            SettingOutY = m_ThisRule("SettingOutYLeft").Value * InvFact
            BraceEnd2Shorten = -m_ShortenEnd
            DoubleBolting = True
        ElseIf m_ThisRule.RowCount + 1 = m_NumberOfRows Then
            SettingOutX = m_ThisRule("SettingOutXRight").Value
            SettingOutY = m_ThisRule("SettingOutYRight").Value * InvFact
            BraceEnd2Shorten = -m_ShortenEnd
            DoubleBolting = True
        Else
            SettingOutX = m_StrutHolesPitchAlong / 2
            SettingOutY = 0
            BraceEnd2Shorten = m_ShortenStart
            DoubleBolting = False
        End If

        Dim SettingOutCS As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass()
        Dim BraceStartPoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        Dim BraceEndPoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        Dim BraceVector As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass()
        Dim TempVector As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass()
        Dim BraceExists As Boolean
        Dim Brace2Exists As Boolean
        ' SettingOutCS, BraceStartPoint and BraceEndPoint are shared by both sides. The right-hand
        ' block resets the matrix, origin and points, so the rotations that this block and
        ' CreateBrace apply do not carry over.
        If BraceSide = eSideType.kLeft OrElse BraceSide = eSideType.kBoth Then
            'Build up the setting out coordinate system for the brace
            SettingOutCS.Matrix3d = SystemCS.Matrix3d
            SettingOutCS.Origin = SystemCS.Origin
            SettingOutCS.TranslateCS(ConstructionHelpers.ConstructVector3d(SettingOut, 0, 0))
            ' Starts the axis at a far point along Y, on the side chosen by InvFact, and casts it
            ' back toward the bottom member.
            BraceStartPoint.setFrom(ConstructionHelpers.ConstructPoint3d((m_StrutHolesPitchAlong / -2), _
                    Math.Sign(InvFact) * 999999, m_MemberGaugeLine1 + m_MemberGaugeLine2 * m_DBLocationFactor - m_Offset_Z))
            BraceStartPoint.TransformBy(SettingOutCS.Matrix3d)
            BraceVector.setFrom(SettingOutCS.YAxis)
            BraceVector.Multiply(-1 * Math.Sign(InvFact))
            'Check the Column flange is actually furter away then the outer tube
            'In such a situation there is bound to more leg of SE card hence two brace can not be provided around V
            Dim IsIntersect As Boolean = False
            ' BraceStartPoint is passed both as the axis origin and as the result point, so the
            ' start moves onto the bottom member. A second cast along Y from that start gives the
            ' raw end point on the top member.
            IsIntersect = GeometryHelpers.IntersectionOfAxisAndBody(BraceStartPoint, BraceVector, BottomMember, BraceStartPoint, _
                    AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)

            IsIntersect = False
            IsIntersect = GeometryHelpers.IntersectionOfAxisAndBody(BraceStartPoint, SettingOutCS.YAxis, TopMember, BraceEndPoint, _
                    AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)

            ' Shifts the raw end point toward the left setting out. Only the matrix is applied, so
            ' the offset stays a direction. With LeftSettingOut 500, SettingOutX 40 and a pitch of
            ' 60, the end moves -430 along X.
            TempVector.setFrom(ConstructionHelpers.ConstructVector3d(-1 * (LeftSettingOut - SettingOutX - m_StrutHolesPitchAlong / 2), -SettingOutY, 0))
            TempVector.TransformBy(SettingOutCS.Matrix3d)
            BraceEndPoint.Add(TempVector)
            ' Turns the system a quarter turn about Y before creating the brace; CreateBrace turns
            ' it back by the same amount before placing the rafter bolt.
            SettingOutCS.RotateCSAroundY(-3.14159265358979 / 2)

            If IsBrace Then
                ' Adds the extra bolt set only for real braces and only on the side that matches
                ' the sign of the mid offset; an offset of zero adds it on neither side.
                If m_4HolesMayReqd AndAlso m_MidSettingOutOffset > 0 Then
                    CreateBoltAtDDB(SystemCS, BottomMember, BraceStartPoint)
                End If
            End If

            BraceExists = CreateBrace(BraceStartPoint, BraceEndPoint, SettingOutCS, BraceEnd1Shorten, BraceEnd2Shorten, _
                  m_ThisRule.Rafter1, DoubleBolting, InvFact, IsBrace)
        End If
        If BraceSide = eSideType.kRight OrElse BraceSide = eSideType.kBoth Then
            SettingOutCS.Matrix3d = SystemCS.Matrix3d

            'Build up the setting out coordinate system for the brace
            SettingOutCS.Origin = SystemCS.Origin
            SettingOutCS.TranslateCS(ConstructionHelpers.ConstructVector3d(SettingOut, 0, 0))
            BraceStartPoint.setFrom(ConstructionHelpers.ConstructPoint3d((m_StrutHolesPitchAlong / 2), _
                   Math.Sign(InvFact) * 999999, m_MemberGaugeLine1 + m_MemberGaugeLine2 * m_DBLocationFactor - m_Offset_Z))
            BraceStartPoint.TransformBy(SettingOutCS.Matrix3d)
            BraceVector.setFrom(SettingOutCS.YAxis)
            BraceVector.Multiply(-1 * Math.Sign(InvFact)) 'Direction of the next axis is to be reversed so that value can be positive
            Dim IsIntersect As Boolean = False
            IsIntersect = GeometryHelpers.IntersectionOfAxisAndBody(BraceStartPoint, BraceVector, BottomMember, BraceStartPoint, _
                    AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)

            IsIntersect = False
            IsIntersect = GeometryHelpers.IntersectionOfAxisAndBody(BraceStartPoint, SettingOutCS.YAxis, TopMember, BraceEndPoint, _
                    AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, False)

            ' Mirrors the left side with a positive X shift: with RightSettingOut 500, SettingOutX
            ' 40 and a pitch of 60, the end moves +430.
            TempVector.setFrom(ConstructionHelpers.ConstructVector3d(RightSettingOut - SettingOutX - m_StrutHolesPitchAlong / 2, -SettingOutY, 0))
            TempVector.TransformBy(SettingOutCS.Matrix3d)
            BraceEndPoint.Add(TempVector)
            SettingOutCS.RotateCSAroundY(-3.14159265358979 / 2)
            Dim temCS As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass()
            If IsBrace Then
                If m_4HolesMayReqd AndAlso m_MidSettingOutOffset < 0 Then
                    CreateBoltAtDDB(SystemCS, BottomMember, BraceStartPoint)
                End If
            End If
            Brace2Exists = CreateBrace(BraceStartPoint, BraceEndPoint, SettingOutCS, BraceEnd1Shorten, BraceEnd2Shorten, _
                    m_ThisRule.Rafter2, DoubleBolting, InvFact, IsBrace)
        End If
        ' Swaps the ByRef members back, so the caller's variables hold the same beams they passed
        ' in.
        If InvFact = -1 Then
            Dim mem As AstSTEELAUTOMATIONLib.StraightBeam = BottomMember
            BottomMember = TopMember
            TopMember = mem
        End If
        ' In a cantilever, or on a row that braces only one side, a single brace is enough. A row
        ' that braces both sides succeeds only when both braces exist.
        If m_ThisRule("IsCantilever").Value = 1 OrElse BraceSide <> eSideType.kBoth Then
            If BraceExists OrElse Brace2Exists Then
                Return True
            Else
                Return False
            End If
        Else
            If BraceExists Then
                If Brace2Exists Then
                    Return True
                End If
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns False only when a strut is too shallow. A strut at an acceptable angle returns True
    ''' without creating anything; only when IsBrace is set does it create the beam, its shortenings
    ''' and an optional rafter bolt.
    ''' </summary>
    Private Shared Function CreateBrace(ByVal BraceStartPoint As DSCGEOMCOMLib.Point3d _
        , ByVal BraceEndPoint As DSCGEOMCOMLib.Point3d, ByVal SettingOutCS As DSCGEOMCOMLib.CS3d _
    , ByVal BraceEnd1Shorten As Double, ByVal BraceEnd2Shorten As Double, _
    ByRef SupportMember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal IsRafterBolting As Boolean, _
                ByVal InverseFactor As Short, ByVal IsBrace As Boolean) As Boolean
        CreateBrace = True

        Dim CurrentBrace As AstSTEELAUTOMATIONLib.StraightBeam
        Dim BraceName As String = m_TypeNameText
        Dim SectionName As String = m_SectionName
        'if it is a strut then chceck the angle
        Dim BraceVector As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass()
        BraceVector.setFrom(BraceEndPoint.Subtract(BraceStartPoint))
        BraceVector.Normalize()
        ' Takes the absolute dot product, so the angle between the brace and the Z axis of the
        ' system always lies between 0 and 90 degrees; a dot product of 0.5 gives 60 degrees.
        Dim BraceAngle As Single = Math.Acos(Math.Abs(BraceVector.DotProduct(SettingOutCS.ZAxis))) * 180 / Math.PI
        If BraceAngle < m_ThisRule("MinAngleOfDiagonalBrace").Value Then
            If IsBrace Then
                CreateBrace = True
                ' A brace below the minimum angle is still created, but under a cleat name and an
                ' unavailable section, both chosen by a test on the start of the type name.
                If Microsoft.VisualBasic.Left(m_TypeNameText, 8) = "Mivira" Then
                    BraceName = "Mivira Purlin Cleat"
                    SectionName = "MINELIA-Unavailable"
                Else
                    BraceName = "Jalvitix Purlin Cleat"
                    SectionName = "TELROZA-Unavailable"
                End If
            Else
                Return False
            End If
        Else
            If Not IsBrace Then Return True
        End If

        Dim LocVector As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass()
        ' A half turn about Y flips the profile for inversed layouts; the same turn after creation
        ' puts SettingOutCS back for the later bolt placement.
        If InverseFactor = -1 Then SettingOutCS.RotateCSAroundY(3.14159265358979)
        'Create the diagonal brace
        CurrentBrace = m_Joint.CreateStraightBeam(BraceName, SectionName, m_RoleObject, BraceStartPoint, BraceEndPoint, SettingOutCS)

        If InverseFactor = -1 Then SettingOutCS.RotateCSAroundY(3.14159265358979)
        CurrentBrace.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.kWebAxis)
        CurrentBrace.Material = m_ThisRule("DiagonalBraceMaterial").Value
        CurrentBrace.Coating = m_ThisRule("DiagonalBraceCoating").Value
        CurrentBrace.ItemNumber = m_ThisRule("DiagonalBraceCommodity").Value

        'Add the shortening
        Dim ShortenPlane As DSCGEOMCOMLib.plane = New DSCGEOMCOMLib.planeClass()
        Dim ShortenPoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        ShortenPoint.setFrom(BraceStartPoint)
        ' The start cut plane lies BraceEnd1Shorten along the brace's start X axis from the start
        ' point, with that normalized axis as its normal.
        LocVector.setFrom(CurrentBrace.getSysCSStart().XAxis)
        LocVector.Normalize()
        LocVector.Multiply(BraceEnd1Shorten)
        ShortenPoint.Add(LocVector)
        LocVector.Normalize()
        ShortenPlane.CreateFromPointAndNormal(ShortenPoint, LocVector)
        m_ThisRule.ResultObjects.Add(CurrentBrace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.kSt, ShortenPlane))

        ' The end plane uses the same axis scaled by BraceEnd2Shorten, so a negative value puts
        ' the plane on the opposite side of the end point from a positive one.
        ShortenPoint.setFrom(BraceEndPoint)
        LocVector.setFrom(CurrentBrace.getSysCSStart().XAxis)
        LocVector.Normalize()
        LocVector.Multiply(BraceEnd2Shorten)
        ShortenPoint.Add(LocVector)
        ShortenPlane.CreateFromPointAndNormal(ShortenPoint, LocVector)
        m_ThisRule.ResultObjects.Add(CurrentBrace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.kEn, ShortenPlane))
        m_ThisRule.ResultObjects.Add(CurrentBrace)
        ' Only the first and last rows bolt the brace end to the rafter. The quarter turn back and
        ' the new origin put the bolt at the brace end point.
        If IsRafterBolting Then
            SettingOutCS.RotateCSAroundY(3.14159265358979 / 2)
            SettingOutCS.Origin = BraceEndPoint
            Dim CurrentBolt As AstSTEELAUTOMATIONLib.Bolt = m_Joint.CreateBoltInfinitMid(m_BoltsRole, _
                   m_ThisRule("DiagonalBraceFixingBoltsGrade").Value, m_ThisRule("DiagonalBraceFixingBoltsType").Value, _
                    0, 0, 1, 1, m_BoltsDiameter, SettingOutCS)
            CurrentBolt.BoltSet = m_ThisRule("DiagonalBraceFixingBoltsAssembly").Value
            CurrentBolt.SetHoleTolerance(2, True)
            Dim Members As AstSTEELAUTOMATIONLib.AstObjectsArr = m_Joint.CreateObjectsArray()
            Members.Add(CurrentBrace)
            CurrentBolt.Connect(Members, AstSTEELAUTOMATIONLib.eAssembleLocation.kCloseConnection)
            ' Adds the support profile's second dimension to the binding length, because the bolt
            ' is connected only to the brace while the hole is cut in the support member.
            CurrentBolt.BindingLengthAddition = SupportMember.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.kSecondDimension)
            m_ThisRule.ResultObjects.Add(CurrentBolt)

            ' The hole diameter is the bolt diameter plus 2, which matches the hole tolerance of 2
            ' set on the bolt.
            Dim DiagonalBraceHole As AstSTEELAUTOMATIONLib.Hole = SupportMember.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", AstSTEELAUTOMATIONLib.eClassType.kNone, False), AstSTEELAUTOMATIONLib.eHoleType.kPatternHole, AstSTEELAUTOMATIONLib.ePatternArranger.kRectangularArranger, _
                    m_BoltsDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.kSt, SettingOutCS)
            DiagonalBraceHole.SetRectangularArrangerInfo(0, 0, 1, 1)
            m_ThisRule.ResultObjects.Add(DiagonalBraceHole)

        End If

    End Function
    'following function is always called with bolt cs with version  9. so z loc is offset and x is rotated by 90 degXD
    Friend Shared Sub CreateBoltAtDDB(ByVal BoltCS As DSCGEOMCOMLib.CS3d, ByRef BottomMember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal BraceStPt As DSCGEOMCOMLib.Point3d)
        Dim StrutBoltsLineRole As String = New String("")
        Dim TempCS As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass()
        'Create the CS of the bolt set
        TempCS.Matrix3d = BoltCS.Matrix3d
        Dim TempPoint As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass()
        TempPoint.setFrom(BraceStPt)
        TempCS.Origin = TempPoint
        TempCS.TranslateCS(ConstructionHelpers.ConstructVector3d(0, 0, m_Offset_Z))
        TempCS.RotateCSAroundX(-1.5707963267948966)
        Dim CurrentBolt As AstSTEELAUTOMATIONLib.Bolt
        'Create the Brace Strut Bolts
        If m_IsFBCleat Then
            StrutBoltsLineRole = m_ThisRule("StrutBoltsModelRoleName").Value & "#" & "8"
        Else
            StrutBoltsLineRole = m_ThisRule("StrutBoltsModelRoleName").Value & "#" & "8"
        End If
        CurrentBolt = m_Joint.CreateBoltInfinitMid(ConstructionHelpers.ConstructRole(StrutBoltsLineRole, AstSTEELAUTOMATIONLib.eClassType.UI1, True), _
                    m_ThisRule("StrutBoltsGrade").Value, m_ThisRule("StrutBoltsType").Value, _
                    m_StrutHolesPitchAlong, Math.Abs(m_MidSettingOutOffset), 1, 1, m_StrutBoltsDiameter, TempCS)
        Dim temObj As AstSTEELAUTOMATIONLib.AstObjectsArr = m_Joint.CreateObjectsArray()
        If m_IsFBCleat Then
            temObj.Add(m_FBCleat)       'collection contain one member(Col) onlu
        End If
        temObj.Add(BottomMember)
        CurrentBolt.BoltSet = m_ThisRule("StrutBoltsAssembly").Value
        CurrentBolt.SetHoleTolerance(2, True)
        CurrentBolt.Connect(temObj, AstSTEELAUTOMATIONLib.eAssembleLocation.kCloseConnection)

        ' With a cleat, 6 plus the member thickness is added to the binding length; without a
        ' cleat it becomes the whole binding length.
        If m_IsFBCleat Then
            CurrentBolt.BindingLengthAddition = 6 + m_MemberThickness
        Else
            CurrentBolt.BindingLength = 6 + m_MemberThickness
        End If


        m_ThisRule.ResultObjects.Add(CurrentBolt)
    End Sub
End Class
