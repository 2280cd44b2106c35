' Extends the roof anti-sag joint class with string properties that read and write entries of the
' object's own string-keyed default indexer, so each property is only a named view onto a value
' held elsewhere in the class. It also overrides the host's rule hooks. Query, InField and
' OutField pass straight to the base class, and GetFeatureName reports a fixed feature name.
' GetUserPages picks which dialog pages to add before handing over to the base, and GetExportData
' registers prompt ids and list names before the base adds its own entries.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.String
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib.eASPropertyPageDataType
Imports AstSTEELAUTOMATIONLib.eASViewCameraType
Imports AstSTEELAUTOMATIONLib.eRulePageShowType

Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Addon strings"
    'Optional Material
    Public Property FixingBracketCleatOthers() As String
        Get
            ' The indexer key "FBCleatOthers" differs from the property name, so anything reading
            ' that key directly shares this value with the property.
            Return Me("FBCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me("FBCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Each getter and setter pair below uses the same literal key, so changing the key in only one
    ''' of them would make reads and writes go to different entries.
    ''' </summary>
    Public Property StrutEndCleatMaterial() As String
        Get
            Return Me("StrutEndCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatMaterial").Value = value
        End Set
    End Property
    Public Property StrutEndCleatCoating() As String
        Get
            Return Me("StrutEndCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatCoating").Value = value
        End Set
    End Property
    Public Property StrutEndCleatName() As String
        Get
            Return Me("StrutEndCleatName").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatName").Value = value
        End Set
    End Property
    Public Property StrutEndCleatCommodity() As String
        Get
            Return Me("StrutEndCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatCommodity").Value = value
        End Set
    End Property
    Public Property StrutEndCleatRoleName() As String
        Get
            ' Unlike the property name, the key carries "Model", as in
            ' "StrutEndCleatModelRoleName"; the setter must keep the same spelling.
            Return Me("StrutEndCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatModelRoleName").Value = value
        End Set
    End Property

    Public Property StrutEndCleatOthers() As String
        Get
            Return Me("StrutEndCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me("StrutEndCleatOthers").Value = value
        End Set
    End Property

    'Diagonal brace
    Public Property DiagonalBraceMaterial() As String
        Get
            ' The diagonal brace keys follow the property names, except for the role name, which
            ' uses a "ModelRoleName" key.
            Return Me("DiagonalBraceMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceMaterial").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCoating() As String
        Get
            Return Me("DiagonalBraceCoating").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceCoating").Value = value
        End Set
    End Property

    Public Property DiagonalBraceName() As String
        Get
            Return Me("DiagonalBraceName").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceName").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCommodity() As String
        Get
            Return Me("DiagonalBraceCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceCommodity").Value = value
        End Set
    End Property


    Public Property DiagonalBracePrefix() As String
        Get
            Return Me("DiagonalBracePrefix").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBracePrefix").Value = value
        End Set
    End Property

    Public Property DiagonalBraceRoleName() As String
        Get
            ' The key includes "Model" even though the property is named DiagonalBraceRoleName.
            Return Me("DiagonalBraceModelRoleName").Value

        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceModelRoleName").Value = value
        End Set
    End Property


    Public Property DiagonalBraceOthers() As String
        Get
            Return Me("DiagonalBraceOthers").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBraceOthers").Value = value
        End Set
    End Property


    'diagonal brace heavy

    Public Property DiagonalBraceHeaMaterial() As String
        Get
            ' The heavy brace keys spell the variant as "(Heavy)" in parentheses, while the
            ' property names use "Hea"; the keys are the literal strings shown.
            Return Me("DiagonalBrace(Heavy)Material").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Material").Value = value
        End Set
    End Property

    Public Property DiagonalBraceHeaCoating() As String
        Get
            Return Me("DiagonalBrace(Heavy)Coating").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Coating").Value = value
        End Set
    End Property

    Public Property DiagonalBraceHeaName() As String
        Get
            Return Me("DiagonalBrace(Heavy)Name").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Name").Value = value
        End Set
    End Property

    Public Property DiagonalBraceHeaCommodity() As String
        Get
            Return Me("DiagonalBrace(Heavy)Commodity").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Commodity").Value = value
        End Set
    End Property


    Public Property DiagonalBraceHeaPrefix() As String
        Get
            Return Me("DiagonalBrace(Heavy)Prefix").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Prefix").Value = value
        End Set
    End Property

    Public Property DiagonalBraceHeaRoleName() As String
        Get
            Return Me("DiagonalBrace(Heavy)ModelRoleName").Value

        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)ModelRoleName").Value = value
        End Set
    End Property


    Public Property DiagonalBraceHeaOthers() As String
        Get
            Return Me("DiagonalBrace(Heavy)Others").Value
        End Get
        Set(ByVal value As String)
            Me("DiagonalBrace(Heavy)Others").Value = value
        End Set
    End Property

#End Region

    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        ' Only delegates to the base, so any query behaviour comes from RoofAntiSagBase1.
        MyBase.Query(pAstUI)
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' The same name is returned whatever the joint's settings are, and the function always
        ' returns True.
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function


    Public Overrides Sub InField(ByVal pFiler As AstSTEELAUTOMATIONLib.IFiler)
        ' Reading is left entirely to the base class, so the persisted layout is whatever the base
        ' reads; OutField below must stay its mirror.
        MyBase.InField(pFiler)
    End Sub

    Public Overrides Sub OutField(ByVal pFiler As AstSTEELAUTOMATIONLib.IFiler)
        ' Writing is delegated the same way as InField, which keeps the write and read order in
        ' step.
        MyBase.OutField(pFiler)
    End Sub


    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)

        Try

            ' MainTitle is copied from ApplicationPrompt, so the prompt must be assigned before
            ' the title.
            ApplicationPrompt = 83943
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21036

            ' Exactly one system page is added, chosen by IsCantilever. For example, IsCantilever
            ' = True adds the cantilever page with id 83910 instead of the restraint page with id
            ' 83815.
            If IsCantilever = False Then
                Dialogs.Add(New ZenreNiaRestraintSystemPage, 83815)
            Else
                Dialogs.Add(New ZenreNiaCantileverSystemPage, 83910)
            End If

            ' The eaves tie page is added when either flag is True. If both are True it is still
            ' added only once, because OrElse yields a single test.
            If IsEavesBeam = True OrElse IsRidgeEavesBeam = True Then
                Dialogs.Add(New ZenreNiaEavesTiePage, 83909)
            End If


            ' The diagonal page is added on every path, after any conditional pages, so it always
            ' comes last among the pages added here.
            Dialogs.Add(New ZenreNiaRoofDiagonalPage, 83936)

            ' The base call runs only after this class's pages are in Dialogs, so it sees the full
            ' list built above.
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            ' Any exception from the page setup or the base call is shown in a message box and not
            ' rethrown. If the failure happens before the base call, that call is skipped.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, ApplicationTitle)
        Finally
        End Try

    End Sub

    Public Overrides Sub GetExportData(ByVal pExportFiler As AstSTEELAUTOMATIONLib.IRuleExportFiler)

        ' Numeric ids are exported with data type 1 and list names with data type 3. The integer
        ' is cast to eRuleExportDataType because the call expects that enum.
        pExportFiler.ExportData(83626, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83914, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83788, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83943, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))


        ' This group starts with the same 83815, 83909 and 83936 ids that GetUserPages uses for
        ' its restraint, eaves tie and diagonal pages.
        pExportFiler.ExportData(83815, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83909, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83936, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83523, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        ' Named entries such as this one are passed as strings rather than numeric ids, which is
        ' why they take type 3.
        pExportFiler.ExportData("UK_CMB_AntiSagStrutSysType_2", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))


        pExportFiler.ExportData(83775, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83776, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83777, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83932, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_RoofCondition_2", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83940, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_SagBarType", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83902, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_RestraintType_4", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        ' 83523 also appears in the earlier group. Every call here runs in the order written, so
        ' each repeated id is exported again at this point.
        pExportFiler.ExportData(83523, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_EavesTieType_2", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))


        pExportFiler.ExportData(83941, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83925, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83905, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83942, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_DiagonalBraceTypes", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        ' 83626, 83914 and 83788 were also exported at the start of the method, and they are sent
        ' again here between the list names.
        pExportFiler.ExportData(83626, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_Side_Types_2", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83914, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83788, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData("UK_CMB_RestraintType_6", CType(3, AstSTEELAUTOMATIONLib.eRuleExportDataType))


        ' The base class's export data is added last, after every entry from this class.
        MyBase.GetExportData(pExportFiler)
    End Sub

End Class
