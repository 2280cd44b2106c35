''' <summary>
''' Holds shared settings for one kind of cold-rolled strut and uses them to make a sag bar between
''' two stacked rail members, along with the bolt holes in the lower rail. Initialise stores the
''' rule and its joint. The settings come from ReadValuesFromTable and the property setters, and
''' they stay in shared fields, so they carry over from one CreateSagBars call to the next.
''' CreateSagBars finds the bar's two end points by intersecting axes with the bottom and top
''' members, creates and dresses the bar, and then punches a hole grid in the bottom member whether
''' or not a bar was made.
''' </summary>
Friend Class ColdRolledStrutTypeB
    '-----------------------------------------------------------------
    ' Private Variables
    '-----------------------------------------------------------------
    Private Shared m_Rule As AstCADSRuleBase
    ''' <summary>
    ''' Every sag bar is created through this joint, so Initialise or ThisJoint must set it before
    ''' CreateSagBars runs.
    ''' </summary>
    Private Shared m_Joint As AstSTEELAUTOMATIONLib.Joint

    Private Shared m_NumberOfMembers As Integer
    Private Shared m_MemberThickness As Double
    Private Shared m_MemberGuageLine1 As Double
    Private Shared m_MemberGuageLine2 As Double

    Private Shared m_StrutTypeNameText As String
    Private Shared m_StrutSectionName As String
    Private Shared m_StrutSectionNameHD As String
    Private Shared m_StrutCSRotation As Double
    Private Shared m_StrutOffset As Double
    Private Shared m_StrutRailHoleType As String
    Private Shared m_StrutNumHoleOnRail_X As Integer
    Private Shared m_StrutNumHoleOnRail_Y As Integer
    Private Shared m_StrutHolesPitchAlong As Double
    Private Shared m_StrutPointRefFactor As Double
    Private Shared m_StrutBoltsDiameter As Double

    ''' <summary>
    ''' Multiplies half the hole pitch to give the bar's X position. With a pitch of 300, the
    ''' default of 1 puts it at X 150 and -1 puts it at X -150.
    ''' </summary>
    Private Shared m_SagBarsStaggerPosition As Short = 1
    Private Shared m_StaggerPositionFactor As Short = 1
    Private Shared m_Role_Struts As AstSTEELAUTOMATIONLib.Role

    Private Shared m_DiagonalBraceOffset As Double

    Friend Shared WriteOnly Property StrutSectionNameHD() As String
        Set(ByVal value As String)
            m_StrutSectionNameHD = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is a Double, but values come in and go out through a Single conversion.
    ''' </summary>
    Friend Shared Property StrutPointRefFactor() As Single
        Get
            Return CSng(m_StrutPointRefFactor)
        End Get
        Set(ByVal Value As Single)
            m_StrutPointRefFactor = Value
        End Set
    End Property

    Friend Shared Property StaggerPositionFactor() As Short
        Get
            Return m_StaggerPositionFactor
        End Get
        Set(ByVal Value As Short)
            m_StaggerPositionFactor = Value
        End Set
    End Property

    Friend Shared Property DiagonalBraceOffset() As Double
        Get
            Return m_DiagonalBraceOffset
        End Get
        Set(ByVal Value As Double)
            m_DiagonalBraceOffset = Value
        End Set
    End Property

    Friend Shared Property SagBarsStaggerPosition() As Short
        Get
            Return m_SagBarsStaggerPosition
        End Get
        Set(ByVal Value As Short)
            m_SagBarsStaggerPosition = Value
        End Set
    End Property

    Friend Shared Property ThisJoint() As AstSTEELAUTOMATIONLib.Joint
        Get
            Return m_Joint
        End Get
        Set(ByVal Value As AstSTEELAUTOMATIONLib.Joint)
            m_Joint = Value
        End Set
    End Property

    Friend Shared WriteOnly Property NumberOfMembers() As Integer
        Set(ByVal Value As Integer)
            m_NumberOfMembers = Value
        End Set
    End Property

    Friend Shared WriteOnly Property MemberThickness() As Double
        Set(ByVal Value As Double)
            m_MemberThickness = Value
        End Set
    End Property

    Friend Shared WriteOnly Property MemberGuageLine1() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine1 = Value
        End Set
    End Property

    Friend Shared WriteOnly Property MemberGuageLine2() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine2 = Value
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
    Friend Shared Property StrutNumHoleOnRail_X() As Integer
        Get
            Return m_StrutNumHoleOnRail_X
        End Get
        Set(ByVal Value As Integer)
            m_StrutNumHoleOnRail_X = Value
        End Set
    End Property

    Friend Shared WriteOnly Property StrutNumHoleOnRail_Y() As Integer
        Set(ByVal Value As Integer)
            m_StrutNumHoleOnRail_Y = Value
        End Set
    End Property

    Friend Shared Property StrutHolesPitchAlong() As Double
        Get
            Return m_StrutHolesPitchAlong
        End Get
        Set(ByVal Value As Double)
            m_StrutHolesPitchAlong = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_Struts() As AstSTEELAUTOMATIONLib.Role
        Set(ByVal Value As AstSTEELAUTOMATIONLib.Role)
            m_Role_Struts = Value
        End Set
    End Property

    ''' <summary>
    ''' Must run before CreateSagBars, because the rule's indexer supplies the bar's material,
    ''' coating and names, and the joint creates the beam.
    ''' </summary>
    Friend Shared Sub Initialise(ByVal CurrentRule As AstCADSRuleBase)
        m_Rule = CurrentRule
        m_Joint = CurrentRule.Joint
    End Sub

    ''' <summary>
    ''' Reads fixed column positions of the table's current row into the same fields the setters
    ''' write, so whichever of the two runs last wins. The heavy section, member count, gauge lines
    ''' and role are not read here and must come from their setters.
    ''' </summary>
    Friend Shared Sub ReadValuesFromTable(ByVal StandardsTable As DSCODBCCOMLib.OdbcTable)
        m_StrutTypeNameText = StandardsTable.GetAt(6)
        m_StrutSectionName = StandardsTable.GetAt(7)
        m_StrutCSRotation = StandardsTable.GetAt(10)
        m_StrutOffset = StandardsTable.GetAt(12)
        m_StrutRailHoleType = StandardsTable.GetAt(13)
        m_StrutNumHoleOnRail_X = StandardsTable.GetAt(14)
        m_StrutNumHoleOnRail_Y = StandardsTable.GetAt(15)
        m_StrutHolesPitchAlong = StandardsTable.GetAt(16)
        m_StrutPointRefFactor = StandardsTable.GetAt(21)
        m_StaggerPositionFactor = StandardsTable.GetAt(26)
        m_StrutBoltsDiameter = StandardsTable.GetAt(27)
        m_DiagonalBraceOffset = StandardsTable.GetAt(45)
    End Sub

    ''' <summary>
    ''' Builds at most one bar for each call. It returns its results only by adding the bar, its end
    ''' details and the holes to OutObjects.
    ''' </summary>
    Friend Shared Sub CreateSagBars(ByVal SettingOut As Single, ByRef BottomMember As AstSTEELAUTOMATIONLib.StraightBeam, ByRef TopMember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal SystemCS As DSCGEOMCOMLib.CS3d, ByRef OutObjects As AstSTEELAUTOMATIONLib.AstObjectsArr, ByVal LevelCount As Integer, ByVal IsSingleDiagonalBrace As Boolean)
        Dim IsValid As Boolean
        Dim TempCS2 As New DSCGEOMCOMLib.CS3d
        TempCS2.Matrix3d = SystemCS.Matrix3d
        TempCS2.Origin = SystemCS.Origin
        ' Works on a copy so SystemCS is not changed, shifted along its X axis by SettingOut.
        TempCS2.TranslateCS(ASBaseLibrary.ConstructionHelpers.ConstructVector3d(SettingOut, 0, 0))

        Dim SagBar As AstSTEELAUTOMATIONLib.StraightBeam
        Dim ResultPoint1 As DSCGEOMCOMLib.Point3d
        Dim ResultPoint2 As DSCGEOMCOMLib.Point3d
        Dim NormalScaled As DSCGEOMCOMLib.Vector3d
        Dim sName As String
        ResultPoint1 = New DSCGEOMCOMLib.Point3d
        ResultPoint2 = New DSCGEOMCOMLib.Point3d
        Dim ResultPoint3 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3d
        NormalScaled = New DSCGEOMCOMLib.Vector3d

        ' The bar is skipped when LevelCount equals NumberOfMembers - 1 (for example 3 with four
        ' members), for single diagonal braces, or when either member is missing. Each of these
        ' jumps straight to the hole creation.
        If LevelCount <> m_NumberOfMembers - 1 Then
            If IsSingleDiagonalBrace = True Then GoTo CreateBoltHolesAndLabel
            If BottomMember Is Nothing Then GoTo CreateBoltHolesAndLabel
            If TopMember Is Nothing Then GoTo CreateBoltHolesAndLabel

            ' The Z value is chosen so the two end points sit symmetrically about the hole centre
            ' line. With gauge1 50, gauge2 100 and factor 0.25, the start is at Z 75, the end at
            ' 125, and the holes are centred at 100. The Y value is a large negative number, and
            ' the axis intersection supplies the real point on the bottom member.
            ResultPoint3.Create((m_StrutHolesPitchAlong / 2) * m_SagBarsStaggerPosition, -999999, m_MemberGuageLine1 + (m_MemberGuageLine2 * (0.5 - m_StrutPointRefFactor)))
            ResultPoint3.TransformBy(TempCS2.Matrix3d)

            IsValid = False
            ' On success ResultPoint1 is the point on the bottom member's final geometry. On
            ' failure no bar is made, but the holes are still created.
            IsValid = ASBaseLibrary.GeometryHelpers.IntersectionOfAxisAndBody(ResultPoint3, SystemCS.YAxis, BottomMember, ResultPoint1, AstSTEELAUTOMATIONLib.eBodyContext.eFINAL_GEOMETRY, True, False)
            If Not IsValid Then GoTo CreateBoltHolesAndLabel
            ResultPoint3.setFrom(ResultPoint1)
            NormalScaled.setFrom(SystemCS.ZAxis)
            NormalScaled.Normalize()
            ' Twice gauge2 times the factor, which is 50 in the example above, lifts the search
            ' point to the mirror position before the top member is intersected.
            NormalScaled.Multiply(m_MemberGuageLine2 * m_StrutPointRefFactor * 2)

            ResultPoint3.Add(NormalScaled)
            IsValid = False
            IsValid = ASBaseLibrary.GeometryHelpers.IntersectionOfAxisAndBody(ResultPoint3, SystemCS.YAxis, TopMember, ResultPoint2, AstSTEELAUTOMATIONLib.eBodyContext.eFINAL_GEOMETRY, True, False)
            If Not IsValid Then GoTo CreateBoltHolesAndLabel

            ' Turns the shifted system frame a quarter turn about Y so it can serve as the bar's
            ' coordinate system.
            TempCS2.RotateCSAroundY(System.Math.PI / 2)

            ' The length is measured between the bar's two end points. Bars over
            ' 2000 take the heavy section, which is Nothing if it was never set.
            If ResultPoint1.DistanceTo(ResultPoint2) > 2000 Then
                sName = m_StrutSectionNameHD
            Else
                sName = m_StrutSectionName
            End If
            ' The bar runs from the bottom member point to the top member point, and its section
            ' depends on that distance.
            SagBar = m_Joint.CreateStraightBeam(m_StrutTypeNameText, sName, m_Role_Struts, ResultPoint1, ResultPoint2, TempCS2)

            SagBar.Material = CStr(m_Rule("SagBarMaterial").Value)
            SagBar.Coating = CStr(m_Rule("SagBarCoating").Value)
            SagBar.Denotation = CStr(m_Rule("SagBarName").Value)
            SagBar.ItemNumber = CStr(m_Rule("SagBarCommodity").Value)
            SagBar.IsMainPart = True
            SagBar.MainPartPrefix = CStr(m_Rule("SagBarPrefix").Value)
            Call SagBar.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.eMinorMinus)
            ' The bar is aligned on its minor-minus reference axis and then moved back by the
            ' strut offset.
            SagBar.BeamOffsetX = -1 * m_StrutOffset

            ' End details for both ends go into OutObjects before the bar itself is added.
            Call DalleLor.Common.CreateSagBagBarEndDetail(SagBar, AstSTEELAUTOMATIONLib.BeamEnd.eSTART, OutObjects)
            Call DalleLor.Common.CreateSagBagBarEndDetail(SagBar, AstSTEELAUTOMATIONLib.BeamEnd.eFINISH, OutObjects)

            OutObjects.Add(SagBar)
        End If
CreateBoltHolesAndLabel:
        ' Holes only need the bottom member, so they are made even on the last level or for a
        ' single diagonal brace.
        If BottomMember Is Nothing Then Exit Sub
        TempCS2.Matrix3d = SystemCS.Matrix3d
        TempCS2.Origin = SystemCS.Origin
        ' Resets the frame and centres it at gauge1 + gauge2/2, which is 100 in the example and
        ' the midpoint between the bar's end heights.
        TempCS2.TranslateCS(ASBaseLibrary.ConstructionHelpers.ConstructVector3d(SettingOut, 0, m_MemberGuageLine1 + (m_MemberGuageLine2 / 2)))

        '' This is use to defined the postion
        ResultPoint3.setFrom(TempCS2.Origin)

        IsValid = False
        ' Replaces the frame origin with the point where the system Y axis meets the bottom
        ' member, so the holes start on the member's body.
        IsValid = ASBaseLibrary.GeometryHelpers.IntersectionOfAxisAndBody(ResultPoint3, SystemCS.YAxis, BottomMember, TempCS2.Origin, AstSTEELAUTOMATIONLib.eBodyContext.eFINAL_GEOMETRY, True, False)
        '' This is Then rotated to the correct Angle
        TempCS2.RotateCSAroundX(System.Math.PI / 2)

        ' Exact string match: any hole type other than "Square" or "Round" produces no holes.
        ' Square holes are the bolt diameter plus 2 on each side, so 16 gives 18 by 18. They form
        ' an X by Y grid spaced at the hole pitch along the member and at gauge2 across it.
        If m_StrutRailHoleType = "Square" Then
            Dim Arrays As AstSTEELAUTOMATIONLib.AstObjectsArr
            Arrays = ASBaseLibrary.CreateASObjects.CreateRectangularHoles(BottomMember, TempCS2, m_StrutBoltsDiameter + 2, m_StrutBoltsDiameter + 2, m_StrutNumHoleOnRail_X, m_StrutNumHoleOnRail_Y, m_StrutHolesPitchAlong, m_MemberGuageLine2)
            For Each TempObject As AstSTEELAUTOMATIONLib.IAstObject In Arrays
                OutObjects.Add(TempObject)
            Next
        ElseIf m_StrutRailHoleType = "Round" Then
            Dim Hole As AstSTEELAUTOMATIONLib.Hole
            ' A single round hole pattern of the bolt diameter plus 2, under a "Not_Visible" role,
            ' is arranged below as the same rectangular grid used for square holes.
            Hole = BottomMember.CreateHolePattern(ASBaseLibrary.ConstructionHelpers.ConstructRole("Not_Visible", CType(0, AstSTEELAUTOMATIONLib.eClassType), False), AstSTEELAUTOMATIONLib.eHoleType.eROUND, AstSTEELAUTOMATIONLib.ePatternArranger.eRECTANGULAR, m_StrutBoltsDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.eSTART, TempCS2)
            Hole.SetRectangularArrangerInfo(m_StrutHolesPitchAlong, m_MemberGuageLine2, m_StrutNumHoleOnRail_X, m_StrutNumHoleOnRail_Y)
            OutObjects.Add(Hole)
        End If

    End Sub
End Class
