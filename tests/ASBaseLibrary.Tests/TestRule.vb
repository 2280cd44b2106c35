' The rules database connection of the library is made on first use by whichever test comes first,
' so the tests run one after the other, as the host runs its rules.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A rule of the test: a few properties of each kind, the mezzanine floor's defaults table and the
''' single trimmer connection's template table. The rules database is found as the host installs it.
''' </summary>
Friend Class TestRule
    Inherits ASRuleBase

    Shared Sub New()
        RegisterInstallation()
    End Sub

    ''' <summary>
    ''' Installs the host's settings, through which the library finds the rules database.
    ''' </summary>
    Friend Shared Sub RegisterInstallation()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    Public Sub New(ByVal RuleVersion As Integer)
        MyBase.New()
        Version = RuleVersion
        DefaultsTableName = "UK2_DFT_MezzanineFloor"
        TemplateTableName = "UK2_TPT_TrimmerConnection_Single"
        JointProperties.Add("StartGap", 50.0, ePersistency.Persistent, 1, New NonNegativeValidation)
        JointProperties.Add("VerticalOffset", 0.0, ePersistency.Persistent, 1, New NumericValidation)
        JointProperties.Add("BeamMaterial", "-", ePersistency.Dynamic, 1, Nothing, True, False)
        JointProperties.Add("TieCoating", "-", ePersistency.Persistent, 1, Nothing, True, False)
        JointProperties.Add("AddedInVersion2", 7, ePersistency.Persistent, 2)
        JointProperties.Add("MainMember", "", ePersistency.Local, 1, Nothing, False, True, eTemplateMatching.AsTemplateTable)
        JointProperties.Add("SecondaryMember", "", ePersistency.Local, 1, Nothing, False, True, eTemplateMatching.AsTemplateTable)
        JointProperties.Add("Clearance", 0, ePersistency.Local, 1, Nothing, True, True)
        JointProperties.Add("StandardCleat", False, ePersistency.Local, 2, Nothing, True, True)
        JointProperties.Add("TrimmerCleatSize", "", ePersistency.Local, 4, Nothing, True, True)
        JointProperties.Add("OffsetCleat", 5.0, ePersistency.Local, 3, Nothing, True, False)
    End Sub
End Class

''' <summary>
''' A page that counts how often the rule asks it to show its values.
''' </summary>
Friend Class CountingPage
    Inherits ASPropertyPageBase

    Public Updates As Integer

    Public Overrides Sub UpdateDisplay()
        Updates += 1
    End Sub
End Class
