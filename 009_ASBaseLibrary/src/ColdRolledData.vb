Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' The accessories data of a cold-rolled purlin or rail section, from its row of the table
''' UK_SPT_CR_Accessories: the manufacturer's standard and where its gauge lines lie. GaugeLine1
''' is the distance of the first gauge line from the top of the web, GaugeLine2 the distance from
''' the first gauge line to the second.
''' </summary>
Public Class ColdRolledSectionData
    Public StandardKEY As String = ""
    Public Height As Double
    Public Thickness As Double
    Public GaugeLines As Integer
    Public GaugeLine1 As Double
    Public GaugeLine2 As Double
    ''' <summary>
    ''' The gauge line of the flange (column 9), the third gauge line of an eaves beam.
    ''' </summary>
    Friend FlangeGauge As Double

    ''' <summary>
    ''' Reads the row of the section for the manufacturer whose flag column (10 side rail, 11 purlin,
    ''' 12 eaves beam) is set. Without such a row the rule is cancelled.
    ''' </summary>
    Friend Shared Function Read(ByVal Member As a.IBeam, ByVal ManufacturerName As String, ByVal FlagColumn As Short) As ColdRolledSectionData
        Dim SectionClass As String = "", SectionName As String = "", TypeNameText As String = ""
        Member.getProfType().getSectionClass(SectionClass, SectionName, TypeNameText)
        Dim Accessories As New DSCODBCCOMLib.OdbcTable
        Accessories.SetCurrent("UK_SPT_CR_Accessories")
        Accessories.AddSearchCriteria(1, TypeNameText)
        Accessories.AddSearchCriteria(2, SectionName)
        Accessories.AddSearchCriteria(3, ManufacturerName)
        Accessories.AddSearchCriteria(FlagColumn, 1)
        If Accessories.Search().ToString = "-1" Then
            Throw New CancelRuleException("The section " & SectionName & " is no " & ManufacturerName & " section for this rule.")
        End If
        Dim Data As New ColdRolledSectionData
        Data.Height = CDbl(Accessories.GetAt(4))
        Data.Thickness = CDbl(Accessories.GetAt(5))
        Data.GaugeLines = CInt(Accessories.GetAt(6))
        Data.GaugeLine1 = CDbl(Accessories.GetAt(7))
        Data.GaugeLine2 = CDbl(Accessories.GetAt(8))
        Data.FlangeGauge = CDbl(Accessories.GetAt(9))
        Data.StandardKEY = CStr(Accessories.GetAt(13))
        Return Data
    End Function
End Class

''' <summary>
''' A cold-rolled strut and the cleats at its ends, from a row of UK_SPT_CR_Accessories_Struts
''' (see RoofAntiSagBase1.GetStrutData).
''' </summary>
Public Class ColdRolledStrut
    Public SectionName As String = ""
    Public ClassName As String = ""
    Public CSRotation As Double
    Public EndGap As Double
    Public Offset As Double
    ''' <summary>
    ''' The hole shape in the member, or the section of the dropped cleat where the rule says so.
    ''' </summary>
    Public HoleType As String = ""
    Public HolesIn_X As Integer
    Public HolesIn_Y As Integer
    Public HolesPitch_X As Double
    Public PointRefFactor As Double
    Public NumberOfBolts_X As Integer
    Public NumberOfBolts_Y As Integer
    Public BoltDiameter As Double
    Public BoltCSRotation As Double
    Public SagBarPositionFac As Double
    Public RidgeCleatSectionName As String = ""
    Public RidgeCleatClassName As String = ""
    Public DroppedCleatSectionName As String = ""
    Public DroppedCleatClassName As String = ""
    Public Cleat As New StrutCleat
End Class

''' <summary>
''' The cleat at the end of a strut or diagonal brace.
''' </summary>
Public Class StrutCleat
    Public SectionName As String = ""
    Public ClassName As String = ""
    Public Offset As Double
    Public Rotation As Double
    Public Lenght As Double
    Public CSRotation As Double
    Public RefAxis As a.eProfRefAxis
End Class

''' <summary>
''' A diagonal brace between purlins or rails; the rules fill it from UK_SPT_CR_Accessories_DiagBrace.
''' </summary>
Public Class DiagonalBrace
    Public SectionName As String = ""
    Public ClassName As String = ""
    Public DoubleSectionName As String = ""
    Public DoubleClassName As String = ""
    Public OffsetZ As Double
    Public ShortenAtStart As Double
    Public ShortenAtEnd As Double
    Public HolesPitchX As Double
    Public HolesPitchY As Double
    Public SupportOffsetX As Double
    Public SupportOffsetY As Double
    Public BoltsDiameter As Double
    Public Cleat As New StrutCleat
End Class

''' <summary>
''' The eaves brace (eaves tie) at an eaves or ridge beam: the data of the beam, set by the rule,
''' and the tie, its cleats, bolts and stiffener, read by RoofAntiSagBase1.GetEavesBraceData.
''' </summary>
Public Class EavesBrace
    Public KEY As String = ""
    Public EavesBeamHeight As Double
    Public EavesBeamThickness As Double
    Public EavesBeamGaugeLines As Integer
    Public EavesBeamGaugeLine1 As Double
    Public EavesBeamGaugeLine2 As Double
    Public EavesBeamGaugeLine3 As Double

    Public TieSectionName As String = ""
    Public TieClassName As String = ""
    Public TieOffset As Double
    Public SetoutDistance As Double
    Public WebBoltsDiameter As Double
    Public WebBendDistance As Double
    Public FlangeBoltsDiameter As Double
    Public FlangeHolePitch As Double
    Public FlangeHoleDist As Double
    Public BottomCleatSectionName As String = ""
    Public BottomCleatClassName As String = ""
    Public BottomCleatThickness As Double
    Public BottomCleatLength As Double
    Public BottomHolesPitch As Double
    Public BottomBoltsDiameter As Double
    Public BottomEndDistance As Double
    Public BottomPointOffset As Double
    Public TopCleatSectoinName As String = ""
    Public TopCleatClassName As String = ""
    Public TopCleatThickness As Double
    Public TopCleatLength As Double
    Public TopBoltsDiameter As Double
    Public TopEndDistance As Double
    Public TopPointOffset As Double
    Public StiffenerSectionName As String = ""
    Public StiffenerClassName As String = ""
    Public StiffenerLength As Double
    Public StiffenerBottomGap As Double
    Public PpSectionName As String = ""
    Public PpClassName As String = ""
    Public PackingPlateEndDist As Double
    Public PackingPlateHoleDia As Double

    ''' <summary>
    ''' Takes the height, thickness and gauge lines of the beam the brace is fixed to, and the key of
    ''' its standard.
    ''' </summary>
    Friend Sub SetBeamData(ByVal Data As ColdRolledSectionData)
        KEY = Data.StandardKEY
        EavesBeamHeight = Data.Height
        EavesBeamThickness = Data.Thickness
        EavesBeamGaugeLines = Data.GaugeLines
        EavesBeamGaugeLine1 = Data.GaugeLine1
        EavesBeamGaugeLine2 = Data.GaugeLine2
        EavesBeamGaugeLine3 = Data.FlangeGauge
    End Sub
End Class
