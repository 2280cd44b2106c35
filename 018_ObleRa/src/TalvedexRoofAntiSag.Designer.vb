Option Strict Off
Option Explicit On

Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.GeneralHelpers

Partial Public Class TalvedexRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

    ''' <summary>Creates the objects.
    ''' </summary>
    ''' <remarks>
    ''' Must be overriden by the user exposing this method.
    ''' This is the methos that creates the objects.
    '''</remarks>
    Public Overrides Sub CreateObjects()

        Try
            MyBase.CreateObjects()

            Dim l_TopLeftCornerPurlin As New DSCGEOMCOMLib.Point3d
            Dim l_TopRightCornerPurlin As New DSCGEOMCOMLib.Point3d
            Dim l_PurlinWidth As Double
            Dim l_RidgePurlinWidth As Double

            Dim l_DifferenceY As Double
            Dim IsTiled As Integer

            Dim l_indexA As Integer
            Dim l_IntStrCnt As Integer

            Dim l_Literal As String
            Dim l_MaxBraceSpacing As Double

            Dim l_StringGirt As String
            Dim l_BraceLevels As String

            l_StringGirt = ""

            l_MaxBraceSpacing = 0

            If IsEavesBeam Then
                l_TopLeftCornerPurlin = CrossSectionCentre(EavesBeam, AstSTEELAUTOMATIONLib.eBeamEnd.kEndStart)
                l_PurlinWidth = EavesBeam.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.kProfHeight)
            Else

                l_TopLeftCornerPurlin = CrossSectionCentre(Purlins.Item(0), AstSTEELAUTOMATIONLib.eBeamEnd.kEndStart)
                l_PurlinWidth = (Purlins.Item(0)).getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.kProfHeight)
            End If


            If IsRidgeEavesBeam Then
                l_TopRightCornerPurlin = CrossSectionCentre(RidgeEavesBeam, AstSTEELAUTOMATIONLib.eBeamEnd.kEndStart)
                l_RidgePurlinWidth = RidgeEavesBeam.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.kProfHeight)
            Else

                l_TopRightCornerPurlin = CrossSectionCentre(Purlins.Item(NumberOfPurlins - 1), AstSTEELAUTOMATIONLib.eBeamEnd.kEndStart)
                l_RidgePurlinWidth = (Purlins.Item(NumberOfPurlins - 1)).getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.kProfHeight)
            End If

            l_TopLeftCornerPurlin.TransformBy(SystemCS.Matrix3d.Inverse)
            l_TopRightCornerPurlin.TransformBy(SystemCS.Matrix3d.Inverse)

            l_DifferenceY = l_TopRightCornerPurlin.y - l_TopLeftCornerPurlin.y + l_PurlinWidth / 2 + l_RidgePurlinWidth / 2

            If DiagonaBraceDesingRule Then
                Select Case RoofCondition
                    Case "Standard", "Cantilever"
                        l_MaxBraceSpacing = 20000
                    Case "Tiled"
                        l_MaxBraceSpacing = 3600
                        If IsRidgeHotRolled = False Then
                            If Purlins.Count > 2 Then
                                l_StringGirt = "1,"
                            End If
                        End If
                    Case "MonoPitch"
                        l_MaxBraceSpacing = 20000
                        If IsRidgeHotRolled = False Then
                            If Purlins.Count > 2 Then
                                l_StringGirt = "1,"
                            End If
                        End If
                End Select

                If (l_DifferenceY >= l_MaxBraceSpacing) Then
                    If RoofCondition = "Tiled" Then
                        IsTiled = (l_DifferenceY - l_MaxBraceSpacing) / l_MaxBraceSpacing
                        If IsTiled > 0 Then
                            l_IntStrCnt = (Purlins.Count - 2) / IsTiled
                        End If
                    Else
                        IsTiled = l_DifferenceY / l_MaxBraceSpacing
                        If IsTiled > 0 Then
                            l_IntStrCnt = (Purlins.Count - 1) / IsTiled
                        End If
                    End If

                    l_Literal = ""

                    For l_indexA = 1 To IsTiled
                        l_Literal = l_Literal & (l_IntStrCnt * l_indexA).ToString & ","
                    Next

                    If l_Literal.EndsWith(",") Then l_Literal = l_Literal.Substring(0, l_Literal.Length - 1)

                    Dim SecondGirt() As String = Nothing
                    If Not l_Literal Is Nothing AndAlso Not l_Literal = "" Then SecondGirt = l_Literal.Split(CChar(","))

                    Dim l_StartPurlin As Integer
                    Dim l_LastPurlin As Integer

                    l_StartPurlin = 0
                    l_LastPurlin = NumberOfPurlins - 1
                    If Not SecondGirt Is Nothing Then

                        If SecondGirt.Length > 0 Then
                            If IsNumeric(SecondGirt(0)) Then
                                l_StartPurlin = CInt(SecondGirt(0))
                            End If

                            If IsNumeric(SecondGirt(SecondGirt.GetUpperBound(0))) Then
                                l_LastPurlin = CInt(SecondGirt(SecondGirt.GetUpperBound(0)))
                            End If

                        End If

                    End If

                    Dim l_TotalPurlinWithNoGirt As Integer
                    l_TotalPurlinWithNoGirt = (NumberOfPurlins - 1) - l_LastPurlin
                    If l_TotalPurlinWithNoGirt < 0 Then l_TotalPurlinWithNoGirt = 0

                    Dim l_LastPurlinDiagonalBrace As Integer 'this will be the Purlin with the First Diagonal Brace from eaves
                    If RoofCondition = "Tiled" Then
                        l_LastPurlinDiagonalBrace = l_StartPurlin - 2
                    Else
                        l_LastPurlinDiagonalBrace = l_StartPurlin - 1
                    End If

                    If l_LastPurlinDiagonalBrace < 0 Then l_LastPurlinDiagonalBrace = 0

                    Dim l_TotalPurlinsWithDiagonalBrace As Integer
                    l_TotalPurlinsWithDiagonalBrace = System.Math.Round((l_LastPurlinDiagonalBrace - l_TotalPurlinWithNoGirt) / 2, 0)

                    l_Literal = ""
                    If Not SecondGirt Is Nothing Then
                        For l_indexA = SecondGirt.GetLowerBound(0) To SecondGirt.GetUpperBound(0)
                            Dim l_Pouet As Integer
                            l_Pouet = CDbl(SecondGirt(l_indexA)) - l_TotalPurlinsWithDiagonalBrace

                            l_Literal = l_Literal & l_Pouet.ToString & ","
                        Next
                    End If

                    l_StringGirt = l_StringGirt & l_Literal
                End If

                DiagonalBracePurlinLevels = l_StringGirt

            End If

            Dim l_SpaceCleat(3) As Double
            Dim l_SpaceUpperCleat(3) As Double
            Dim l_DistCleats(3) As Double
            Dim l_IdxCleat As Integer

            Dim m_Space As Double

            Dim l_CS As DSCGEOMCOMLib.CS3d
            Dim l_CleatLoc As New DSCGEOMCOMLib.Point3dClass
            Dim l_NumberOfCleats As Integer
            Dim l_Cleat As AstSTEELAUTOMATIONLib.StraightBeam

            m_Space = 0

            l_NumberOfCleats = NumberOfUpperEbCleats

            If l_NumberOfCleats > 3 Then
                l_NumberOfCleats = 3
            End If

            For l_IdxCleat = 0 To l_NumberOfCleats - 1
                l_DistCleats(l_IdxCleat) = GetCleatDistToSysCS(UpperEavesBraceCleats.Item(l_IdxCleat)) - m_Space
                l_DistCleats(l_IdxCleat) = l_DistCleats(l_IdxCleat)
                m_Space = m_Space + l_DistCleats(l_IdxCleat)

                l_SpaceCleat(l_IdxCleat) = l_DistCleats(l_IdxCleat)

            Next

            m_Space = 0
            l_NumberOfCleats = NumberOfLowerEbCleats

            If l_NumberOfCleats > 3 Then
                l_NumberOfCleats = 3
            End If

            For l_IdxCleat = 0 To l_NumberOfCleats - 1

                l_SpaceUpperCleat(l_IdxCleat) = GetCleatDistToSysCS(LowerEavesBraceCleats.Item(l_IdxCleat)) - m_Space
                l_SpaceUpperCleat(l_IdxCleat) = l_SpaceUpperCleat(l_IdxCleat)
                m_Space = m_Space + l_SpaceUpperCleat(l_IdxCleat)

                l_SpaceCleat(l_IdxCleat) = l_SpaceUpperCleat(l_IdxCleat)
            Next

            'Retrieve the UpperEaves Cleats Distance to LowerEaves Cleats Distance
            'to know if they are equal or different.
            l_CS = New DSCGEOMCOMLib.CS3dClass


            l_NumberOfCleats = IIf(NumberOfLowerEbCleats > NumberOfUpperEbCleats, NumberOfLowerEbCleats, NumberOfUpperEbCleats)
            'Check for consistent values between Upper and Lower Cleats Distance 
            'This ensure the correct setting out set distance in the dialog
            If NumberOfLowerEbCleats > 0 AndAlso NumberOfUpperEbCleats > 0 Then 'Only if there are cleats


                For l_IdxCleat = 0 To 3
                    If Round(l_SpaceUpperCleat(l_IdxCleat), 0) <> Round(l_DistCleats(l_IdxCleat), 0) Then
                        MsgBox(DatabaseUtilities.GetGUIString(83586), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw (New ASBaseLibrary.CancelRuleException)
                    End If
                Next
            End If

            Dim UpperElementPos As Double
            Dim LowerElementPos As Double
            m_Space = 0

            For l_IdxCleat = 0 To l_NumberOfCleats - 1 'Loop for Eaves Braces Points
                'Define the cleat for the upper eaves beam
                m_Space = m_Space + l_SpaceCleat(l_IdxCleat)


                If l_IdxCleat < NumberOfLowerEbCleats Then

                    l_Cleat = LowerEavesBraceCleats.Item(l_IdxCleat)
                    l_CS = l_Cleat.getSysCSMid
                    l_CleatLoc.setFrom(l_CS.Origin)

                    l_CleatLoc.TransformBy(SystemCS.Matrix3d.Inverse)
                    UpperElementPos = System.Math.Round(l_CleatLoc.x, 0)

                    If Not (UpperElementPos < m_Space) Then
                        MsgBox(DatabaseUtilities.GetGUIString(83588), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw (New ASBaseLibrary.CancelRuleException)
                    End If

                End If


                If l_IdxCleat < NumberOfUpperEbCleats Then

                    l_Cleat = UpperEavesBraceCleats.Item(l_IdxCleat)
                    l_CS = l_Cleat.getSysCSMid
                    l_CleatLoc.setFrom(l_CS.Origin)

                    l_CleatLoc.TransformBy(SystemCS.Matrix3d.Inverse)
                    LowerElementPos = System.Math.Round(l_CleatLoc.x, 0)

                    If Not (LowerElementPos < m_Space) Then
                        MsgBox(DatabaseUtilities.GetGUIString(83589), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw (New ASBaseLibrary.CancelRuleException)
                    End If

                End If

                'Check for the same sequence in cleats
                If l_IdxCleat < NumberOfLowerEbCleats AndAlso l_IdxCleat < NumberOfUpperEbCleats Then
                    If UpperElementPos <> LowerElementPos Then
                        MsgBox(DatabaseUtilities.GetGUIString(83586), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw (New ASBaseLibrary.CancelRuleException)
                    End If
                End If

            Next

            If l_SpaceCleat(0) > 0 Then
                SettingOut1 = l_SpaceCleat(0)
            End If

            If l_SpaceCleat(1) > 0 Then
                SettingOut2 = l_SpaceCleat(1)
            End If

            If l_SpaceCleat(2) > 0 Then
                SettingOut3 = l_SpaceCleat(2)
            End If

            If l_SpaceCleat(3) > 0 Then
                SettingOut4 = l_SpaceCleat(3)
            End If

            Select Case RoofSystemType

                Case "UserDefined"

                    SettingOut4 = RoofBaySpan - SettingOut1 - SettingOut2 - SettingOut3

            End Select

            l_SpaceCleat(0) = SettingOut1
            l_SpaceCleat(1) = SettingOut2
            l_SpaceCleat(2) = SettingOut3
            l_SpaceCleat(3) = SettingOut4

            Dim l_IdxSpacing As Integer
            Dim l_NumberOfRows As Integer
            Dim l_ArrayCountTemp As Integer

            l_NumberOfRows = 0
            l_ArrayCountTemp = 0

            For l_IdxSpacing = 0 To 3
                If l_SpaceCleat(l_IdxSpacing) > 0 Then
                    m_SettingOut(l_ArrayCountTemp) = l_SpaceCleat(l_IdxSpacing)
                    l_ArrayCountTemp = l_ArrayCountTemp + 1
                    l_NumberOfRows = l_NumberOfRows + 1

                End If
            Next
            l_NumberOfRows = l_NumberOfRows - 1
            m_NumberOfRows = l_NumberOfRows


            Dim l_StrutType As Object
            l_StrutType = New Object


            Dim l_SagbarType As String = SagbarType
            Dim l_bracingSpacing As Integer


            'Depending on the roof slope choose the type of Cladding Fix used
            'for non restrained Is both but for now retrieved NonRestrained only


            Dim l_Cladding As Object
            l_Cladding = New Object

            l_StrutType = "Roof_" & RoofCondition
            l_Cladding = CladdingType

            If RoofSlope >= 5 AndAlso RoofSlope <= 25 Then

                If l_SagbarType = "Angle" AndAlso CladdingType = "Restrained" Then
                    l_Cladding = "NonRestrained"
                End If

                l_bracingSpacing = 1

            Else
                l_SagbarType = "Angle"
                l_bracingSpacing = 2
            End If

            If RoofCondition = "Tiled" OrElse CladdingType = "NonRestrained" Then l_SagbarType = "Angle"

            If l_SagbarType = "None" Then l_Cladding = "NonRestrained"


            Dim l_Table As New DSCODBCCOMLib.OdbcTableClass
            With l_Table
                .SetCurrent("UK_SPT_CR_Accessories_Stds")
                .AddSearchCriteria(1, PurlinData.StandardKEY)
                .AddSearchCriteria(2, l_StrutType)
                .AddSearchCriteria(3, l_Cladding)
                .AddSearchCriteria(4, l_bracingSpacing)
                .Search()
            End With

            Dim l_Prefix As String
            Dim l_KnuckVldRaftOverPurlinTop_Section As String
            Dim l_KnuckVldRaftOverPurlinTop_Angle As String
            Dim l_KnuckleStrutType As String
            Dim l_FourStrutType As String

            l_Prefix = New String("")
            l_KnuckVldRaftOverPurlinTop_Section = New String("")
            l_KnuckVldRaftOverPurlinTop_Angle = New String("")

            'retrive the values for the Bracing section and L-angle section
            l_Prefix = l_Table.GetAt(5)
            l_KnuckVldRaftOverPurlinTop_Section = l_Table.GetAt(6)
            l_KnuckVldRaftOverPurlinTop_Angle = l_Table.GetAt(12)
            l_KnuckleStrutType = l_Table.GetAt(9)
            l_FourStrutType = l_Table.GetAt(10)
            l_BraceLevels = l_Table.GetAt(13)


            If l_KnuckleStrutType = "SB" AndAlso l_SagbarType <> "None" Then
                l_SagbarType = "RoundLok"
            ElseIf l_KnuckleStrutType = "SA" AndAlso l_SagbarType <> "None" Then
                l_SagbarType = "Angle"
            End If


            m_StrutData = New ColdRolledStrut
            'retrieve the data for the Struts
            GetStrutData(l_Prefix, m_StrutData)

            'DB Strut retrieved information
            m_DBStrutData = New ColdRolledStrut
            GetStrutData(l_KnuckVldRaftOverPurlinTop_Section, m_DBStrutData)

            'Adjacent DB struts
            m_AdjDbStrutData = New ColdRolledStrut
            GetStrutData(l_KnuckVldRaftOverPurlinTop_Angle, m_AdjDbStrutData)

            'Retrieve the Diagonal Brace data
            l_Table.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
            l_Table.SetCurrentKey("DB_Roof_Std_" & PurlinData.StandardKEY)

            m_DiagonalBrace = New DiagonalBrace
            m_DiagonalBrace.SectionName = l_Table.GetAt(1)
            m_DiagonalBrace.OffsetZ = l_Table.GetAt(3)
            m_DiagonalBrace.ShortenAtStart = l_Table.GetAt(4)
            m_DiagonalBrace.ShortenAtEnd = l_Table.GetAt(5)
            m_DiagonalBrace.HolesPitchX = l_Table.GetAt(6)
            m_DiagonalBrace.BoltsDiameter = l_Table.GetAt(10)

            Dim l_TableDiagBrace As New DSCODBCCOMLib.OdbcTableClass

            l_TableDiagBrace.SetCurrent("UK_SPT_CR_Accessories_Sections")
            l_TableDiagBrace.SetCurrentKey(m_DiagonalBrace.SectionName)
            m_DiagonalBrace.SectionName = l_TableDiagBrace.GetAt(1)
            m_DiagonalBrace.ClassName = l_TableDiagBrace.GetAt(2)

            Dim l_Spacing As Double
            Dim l_SagPurlin() As String


            m_PurlinCount = 0
            m_RowCount = 0

            l_Spacing = 0


            ReDim m_IsDiagonalBrace(NumberOfPurlins - 1, l_NumberOfRows + 1)

            l_SagPurlin = Nothing
            l_StringGirt = DiagonalBracePurlinLevels

            l_SagPurlin = l_StringGirt.Split(CChar(","))

            For m_PurlinCount = 0 To NumberOfPurlins - 2 'Verify if the purlin is a girt

                'Check if the building has the sag bracing in the purlin

                m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) = False

                For Each l_IndexItem As String In l_SagPurlin
                    If IsNumeric(l_IndexItem) AndAlso CType(l_IndexItem, Integer) = m_PurlinCount + 1 Then
                        m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) = True
                        Exit For
                    End If

                Next

            Next


            Dim l_CheckPrevious As Boolean
            Dim m_CheckImplicit As Boolean
            Dim l_ExistDB As Boolean

            l_CheckPrevious = False
            m_CheckImplicit = False
            l_Spacing = 0
            l_ExistDB = False

            For m_PurlinCount = 0 To NumberOfPurlins - 2

                l_ExistDB = False

                For m_RowCount = 0 To l_NumberOfRows - 1

                    l_Spacing = l_Spacing + m_SettingOut(m_RowCount)


                    If m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) = True Then

                        m_IsDiagonalBrace(m_PurlinCount, m_RowCount) = CreateTalvedexDiagonalBrace(m_SettingOut(m_RowCount), l_Spacing, m_SettingOut(m_RowCount + 1))

                        If m_IsDiagonalBrace(m_PurlinCount, m_RowCount) = True Then
                            l_ExistDB = True
                        End If

                    End If

                Next


                If m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) = True And l_ExistDB = False Then

                    MsgBox(String.Format(DatabaseUtilities.GetGUIString(83597) & " " & DatabaseUtilities.GetGUIString(83599) & " " & DatabaseUtilities.GetGUIString(83596), (m_PurlinCount + 1), MinimumDiagonalBraceAngle, MaximumDiagonalBraceAngle), MsgBoxStyle.Information, ApplicationTitle)

                End If

                l_Spacing = 0

            Next

            l_Spacing = 0

            For m_PurlinCount = 0 To NumberOfPurlins - 2

                If m_PurlinCount < NumberOfPurlins - 2 Then
                    m_CheckImplicit = m_IsDiagonalBrace(m_PurlinCount + 1, l_NumberOfRows)
                Else
                    m_CheckImplicit = False
                End If

                If m_PurlinCount > 0 Then
                    l_CheckPrevious = m_IsDiagonalBrace(m_PurlinCount - 1, l_NumberOfRows)
                End If

                'For all the spaces after the diagonal brace or girt, select the proper strutt and fixing.
                For m_RowCount = 0 To l_NumberOfRows - 1

                    l_Spacing = l_Spacing + m_SettingOut(m_RowCount)

                    'Logic for quality 2.0 above standard rows i=1 columns

                    'Create the proper struts
                    'For all the purlins using angle section for the strut but in the
                    '1st
                    If m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) AndAlso l_KnuckleStrutType = "SB" Then

                        If m_CheckImplicit Then
                            'L-angle at 0 degree
                            CreateTalvedexNonRestrainedStrut(l_Spacing, m_DBStrutData, "")

                        Else
                            'L-angle rotated 90 degree
                            CreateTalvedexNonRestrainedStrut(l_Spacing, m_DBStrutData, "RD")

                        End If

                        '4 struts Logic
                        'Criteria for the 4 struts (adjacent to the Angle Diagonal Bracing)
                    ElseIf l_KnuckleStrutType = "SB" AndAlso m_CheckImplicit Then

                        CreateTalvedexNonRestrainedStrut(l_Spacing, m_AdjDbStrutData, "AD")

                        'Criteria for the 8 strutts
                    Else
                        Select Case l_KnuckleStrutType

                            'Standard rows
                            Case "SB" 'Angle Restrained
                                CreateTalvedexRestrainedStrut(l_Spacing, m_StrutData)

                                'First struts i=0
                            Case "SA" 'Angle unRestrained
                                If l_SagbarType = "None" Then

                                    If m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) = True OrElse m_CheckImplicit = True Then
                                        CreateTalvedexNonRestrainedStrut(l_Spacing, m_StrutData, "")
                                    End If
                                Else
                                    CreateTalvedexNonRestrainedStrut(l_Spacing, m_StrutData, "")
                                End If

                        End Select

                    End If


                Next

                l_Spacing = 0

            Next

            l_Spacing = 0


            m_EavesBoltsRole.Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.kNumber) = 0

            Dim l_LowCleat As AstSTEELAUTOMATIONLib.StraightBeam = Nothing


            If IsEavesBeam Then

                GetEavesBraceData(m_EavesBrace, "Standard")

                For m_RowCount = 0 To l_NumberOfRows - 1
                    l_Spacing = l_Spacing + m_SettingOut(m_RowCount)

                    If NumberOfLowerEbCleats > m_RowCount Then
                        l_LowCleat = LowerEavesBraceCleats.Item(m_RowCount)
                    End If

                    CreateTalvedexEavesBrace(l_Spacing, m_EavesBrace, False, False, l_LowCleat, l_KnuckleStrutType)

                Next


            End If
            l_LowCleat = Nothing

            l_Spacing = 0


            If IsRidgeEavesBeam Then

                GetEavesBraceData(m_RidgeEaves, "Standard")

                For m_RowCount = 0 To l_NumberOfRows - 1

                    l_Spacing = l_Spacing + m_SettingOut(m_RowCount)

                    If NumberOfUpperEbCleats > m_RowCount Then
                        l_LowCleat = UpperEavesBraceCleats.Item(m_RowCount)
                    End If

                    If IsRidgeHotRolled Then
                        CreateTalvedexEavesBrace(l_Spacing, m_RidgeEaves, True, True, Nothing, "")
                    Else
                        CreateTalvedexEavesBrace(l_Spacing, m_RidgeEaves, True, False, l_LowCleat, "")
                    End If

                Next
            End If


            l_StringGirt = ""
            For m_PurlinCount = 0 To NumberOfPurlins - 2

                If m_IsDiagonalBrace(m_PurlinCount, l_NumberOfRows) Then
                    l_StringGirt = l_StringGirt & (m_PurlinCount + 1).ToString & ","
                End If
            Next

            DiagonalBracePurlinLevels = l_StringGirt

            ThisJoint.CreatedObjects = ResultObjects

            ThisJoint.SaveData(Me)

            Dialogs.UpdateDisplays()

            If Status.IsFirstRun Then
                ThisJoint.UpdateDrivenConstruction()
            End If

        Catch COMError As System.Runtime.InteropServices.COMException
            If COMError.ErrorCode = 999999 Then
                MsgBox(COMError.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
            Throw (New ASBaseLibrary.CancelRuleException)

        Catch ex As Exception
            If ex.Message <> "" Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
            Throw (New ASBaseLibrary.CancelRuleException)

        End Try

    End Sub

End Class
