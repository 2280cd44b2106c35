' Looks up the cleat and optional packing plate for a trimmer connection from the secondary beam's
' section name and a long or short cleat choice. It runs a chain of ODBC searches: the secondary's
' profile row gives its class, which selects the cleat row, which names the cleat section, whose
' own profile and data rows supply the cleat geometry. Every result goes into shared fields, so
' each call overwrites the previous connection's values. Those fields hold meaningful values only
' after getCleat has run.
Imports AstSteelAutomationLib
Imports DSCODBCCOMLib


Public Class CleatMatch


    Public Shared SectionName As String
    Public Shared ClassName As String
    Public Shared GaugeLineWeb1 As Double
    Public Shared GaugeLineWeb2 As Double
    Public Shared EndDistTop As Double
    Public Shared EndDistBot As Double
    Public Shared SecMemThick As Double
    Public Shared WebHoleDia As Double
    Public Shared CleatHoleDiaWeb As Double
    Public Shared CleatHoleDiaFlange As Double
    Public Shared BoltExistOnMain As Boolean
    Public Shared BoltExistOnSecondary As Boolean
    Public Shared SecMemEndDist As Double
    Public Shared CltGuageLineWeb As Double
    Public Shared CltGuageLineFlang As Double
    Public Shared CskMainExist As Boolean
    Public Shared CskSecExist As Boolean
    Public Shared CleatHeight As Double


    Public Shared PlateName As String
    Public Shared PlateClassName As String
    Public Shared PPLength As Double
    Public Shared PPWebGaugeLine As Double
    Public Shared PPTopEndDist As Double
    Public Shared PPBotEndDist As Double
    Public Shared PPThickness As Double
    Public Shared PPHoledia As Double
    Public Shared BoltWebDia As Double
    Public Shared BoltFlangeDia As Double

    ''' <summary>
    ''' Fills all the shared fields by reading table rows in a fixed order. Each later search is
    ''' keyed by a value read earlier, so the order of the steps matters.
    ''' </summary>
    Public Shared Sub getCleat(ByVal MainMember As StraightBeam, ByVal SecondaryMember As StraightBeam, ByVal type As String)

        Dim SecMemSec As String = SecondaryMember.getProfType.getSectionName
        Dim ODBCTable As OdbcTable
        ODBCTable = New OdbcTable

        Dim Class1 As String
        Dim cleatData As String

        ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
        ODBCTable.AddSearchCriteria(2, SecMemSec)
        ODBCTable.Search()

        ' Column 7 holds the class key. It is reused below as the search key into the cleat,
        ' profile-data and standard tables.
        Class1 = ODBCTable.GetAt(7)

        SecMemThick = ODBCTable.GetAt(4)

        ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Cleats")
        ODBCTable.AddSearchCriteria(1, Class1)

        ' The comparison is exact, so any value other than "long", such as "Long", selects the
        ' Short cleat row.
        If type = "long" Then
            ODBCTable.AddSearchCriteria(2, "Long")
        Else
            ODBCTable.AddSearchCriteria(2, "Short")
        End If

        ODBCTable.Search()

        ' Column 3 is the cleat's section name. It becomes SectionName and is used as a search key
        ' again below.
        cleatData = ODBCTable.GetAt(3)

        BoltWebDia = ODBCTable.GetAt(6)
        BoltFlangeDia = ODBCTable.GetAt(7)

        ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
        ODBCTable.AddSearchCriteria(2, cleatData)
        ODBCTable.Search()

        Dim CleatClass As String

        CleatClass = ODBCTable.GetAt(1)

        SectionName = cleatData
        ClassName = CleatClass

        ' These gauge lines and this hole diameter belong to the secondary member's class row, not
        ' to the cleat.
        ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles_Data")
        ODBCTable.AddSearchCriteria(0, Class1)
        ODBCTable.Search()

        GaugeLineWeb1 = ODBCTable.GetAt(4)
        GaugeLineWeb2 = ODBCTable.GetAt(5)
        WebHoleDia = ODBCTable.GetAt(13)

        ' The cleat table is searched again, this time by cleat section, to read end distances,
        ' hole sizes and the bolt flags.
        ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Cleats")
        ODBCTable.AddSearchCriteria(3, cleatData)
        ODBCTable.Search()

        EndDistTop = ODBCTable.GetAt(4)
        EndDistBot = ODBCTable.GetAt(5)

        CleatHoleDiaFlange = ODBCTable.GetAt(7)
        CleatHoleDiaWeb = ODBCTable.GetAt(6)

        ' The cell values are converted implicitly to Boolean, so a non-Boolean cell raises a
        ' conversion error here.
        BoltExistOnMain = ODBCTable.GetAt(8)
        BoltExistOnSecondary = ODBCTable.GetAt(9)

        ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Standard")
        ODBCTable.AddSearchCriteria(0, Class1)
        ODBCTable.Search()

        SecMemEndDist = ODBCTable.GetAt(7)
        CskMainExist = ODBCTable.GetAt(1)
        CskSecExist = ODBCTable.GetAt(2)

        Dim CleatSection As String

        ' The cleat's own class key is needed to reach its dimension row in the data table.
        ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
        ODBCTable.AddSearchCriteria(2, SectionName)
        ODBCTable.Search()

        CleatSection = ODBCTable.GetAt(7)

        ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles_Data")
        ODBCTable.AddSearchCriteria(0, CleatSection)
        ODBCTable.Search()

        CltGuageLineWeb = ODBCTable.GetAt(5)

        CltGuageLineFlang = ODBCTable.GetAt(10)

        CleatHeight = ODBCTable.GetAt(1)

        ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Standard")
        ODBCTable.AddSearchCriteria(0, Class1)
        ODBCTable.Search()

        ' The value "none" in column 3 means the connection has no packing plate.
        PlateName = ODBCTable.GetAt(3)

        If PlateName <> "none" Then

            ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
            ODBCTable.AddSearchCriteria(2, PlateName)
            ODBCTable.Search()

            PlateClassName = ODBCTable.GetAt(1)

            Dim PlateSection As String = ODBCTable.GetAt(7)

            ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Standard")
            ODBCTable.AddSearchCriteria(3, PlateName)
            ODBCTable.Search()

            PPThickness = ODBCTable.GetAt(4)
            PPTopEndDist = ODBCTable.GetAt(8)
            PPBotEndDist = ODBCTable.GetAt(9)

            ODBCTable.SetCurrent("UK_SPT_ColdRolled_Profiles_Data")
            ODBCTable.AddSearchCriteria(0, PlateSection)
            ODBCTable.Search()

            PPLength = ODBCTable.GetAt(1)
            PPWebGaugeLine = ODBCTable.GetAt(4)
            PPHoledia = ODBCTable.GetAt(13)

        Else

            ' Only the thickness and end distances are refreshed here. PlateClassName, PPLength,
            ' PPWebGaugeLine and PPHoledia keep their values from any earlier call.
            ODBCTable.SetCurrent("UK_SPT_TrimmerConn_Standard")
            ODBCTable.AddSearchCriteria(0, Class1)
            ODBCTable.Search()
            PPThickness = ODBCTable.GetAt(4)
            PPTopEndDist = ODBCTable.GetAt(8)
            PPBotEndDist = ODBCTable.GetAt(9)

        End If

    End Sub

End Class
