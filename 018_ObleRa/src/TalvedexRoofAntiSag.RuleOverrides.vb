' Customises a roof anti-sag rule by overriding base-class hooks. It builds the property sheet
' with a cantilever or restraint page, depending on IsCantilever, plus a diagonals page, and then
' defers to the base. It exports its own properties, text strings and dialog titles after the base
' export, and reports a fixed feature name. It also measures a cleat's position along the system X
' axis from its web bolt.
Imports asbaselibrary
Imports System.Math
Imports System.Windows.Forms.Control
Imports asbaselibrary.DialogsHelpers
Imports asbaselibrary.GeneralHelpers
Imports dsc3dHelpers
Imports aststeelautomationlib
Imports DSCGEOMCOMLib
Imports dsccollectionscomlib
Imports DSCODBCCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

    Public Overrides Sub GetUserPages(ByVal pagesRet As aststeelautomationlib.RulePageArray, ByVal pPropSheetData As aststeelautomationlib.PropertySheetData)
        Try
            ApplicationPrompt = 83945
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21025
            If IsCantilever Then
                Dialogs.Add(New TalvedexCantileverSystemPage, 83910)
            Else
                Dialogs.Add(New TalvedexRestraintSystemPage, 83815)
            End If

            Dialogs.Add(New TalvedexRoofDiagonalsPage, 83936)

            ' The custom pages are added to Dialogs before the base call runs.
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            ' The exception is shown and swallowed, so the caller carries on with whatever pages
            ' were already added.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Public Overrides Sub GetExportData(ByVal pExportFiler As aststeelautomationlib.IRuleExportFiler)

        ' Base export data goes first, and this rule's entries are appended after it.
        MyBase.GetExportData(pExportFiler)

        'RuleSetup Variables 
        pExportFiler.ExportData("UK_CMB_AntiSagStrutSysType_3", eRuleExportDataType.eRulePropertyCenterExportData)
        pExportFiler.ExportData("UK_CMB_SagBarType_2", eRuleExportDataType.eRulePropertyCenterExportData)
        pExportFiler.ExportData("UK2_DFT_TalvedexCRAccessories", eRuleExportDataType.eRulePropertyCenterExportData)
        pExportFiler.ExportData("UK2_TPT_TalvedexRoofAntiSag", eRuleExportDataType.eRulePropertyCenterExportData)
        pExportFiler.ExportData(83581, eRuleExportDataType.eRuleExportTextStringResource)
        pExportFiler.ExportData(83582, eRuleExportDataType.eRuleExportTextStringResource)
        pExportFiler.ExportData(83945, eRuleExportDataType.eRuleExportDialogTitle)
        pExportFiler.ExportData(83946, eRuleExportDataType.eRuleExportDialogTitle)
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    ''' <summary>
    ''' Aborts the rule through CancelRuleException when the cleat has no web bolt.
    ''' </summary>
    Private Function GetCleatDistToSysCS(ByVal cleat As StraightBeam) As Double
        Dim pt As DSCGEOMCOMLib.Point3d
        Dim cleatwebbolt As Bolt = Nothing
        cleatwebbolt = GetCleatWebBolt(cleat)
        If cleatwebbolt Is Nothing Then
            MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            Throw New CancelRuleException
        End If
        pt = New DSCGEOMCOMLib.Point3d
        pt = cleatwebbolt.cs.Origin
        ' The inverse matrix maps the world point into SystemCS-local coordinates. For example,
        ' with an axis-aligned SystemCS at (1000,0,0), a bolt at (1500,200,0) gives x = 500.
        pt.TransformBy(SystemCS.Matrix3d.Inverse)

        Return pt.x
    End Function

End Class
