Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Shared helpers: the host's prompt texts, the command-line message, and the selection of input
''' objects through the host's user interface.
''' </summary>
Public Class GeneralHelpers

    Private Shared m_DatabaseUtilities As DSCODBCCOMLib.OdbcUtils

    ''' <summary>
    ''' The host's prompt texts: GetGUIString for dialog texts, GetUPSString for prompts and captions.
    ''' </summary>
    Public Shared ReadOnly Property DatabaseUtilities() As DSCODBCCOMLib.OdbcUtils
        Get
            If m_DatabaseUtilities Is Nothing Then
                m_DatabaseUtilities = New DSCODBCCOMLib.OdbcUtils
            End If
            Return m_DatabaseUtilities
        End Get
    End Property

    ''' <summary>
    ''' Writes a message on the CAD command line, which is the host program's console here.
    ''' </summary>
    Public Shared Sub AsBaseAcadCommandPrompt(ByVal Message As String)
        Console.WriteLine(Message)
    End Sub

    ''' <summary>
    ''' Asks the user to pick one object of the class. A cancelled or wrong pick raises the
    ''' COMException of the host (see ASErrorCodes). The last argument asks the host to take a
    ''' preselected object; the host here keeps no preselection.
    ''' </summary>
    Public Shared Function SelectSingleObject(ByVal pAstUI As a.AstUI, ByVal ClassType As a.eClassType, ByRef SelectedObject As Object, _
                                              ByVal PromptId As Integer, ByVal UsePreselection As Boolean) As a.eUIErrorCodes
        Dim ErrorCode As a.eUIErrorCodes = a.eUIErrorCodes.kUIOk
        SelectedObject = pAstUI.AcquireSingleObject(ClassType, PromptId, ErrorCode)
        Return ErrorCode
    End Function

    ''' <summary>
    ''' Asks the user to pick a beam near one of its ends; PickedEnd gives that end.
    ''' </summary>
    Public Shared Function SelectSingleBeamWihtEnd(ByVal pAstUI As a.AstUI, ByVal ClassType As a.eClassType, ByRef SelectedBeam As Object, ByRef PickedEnd As a.eBeamEnd, _
                                                   ByVal PromptId As Integer, ByVal UsePreselection As Boolean) As a.eUIErrorCodes
        Dim ErrorCode As a.eUIErrorCodes = a.eUIErrorCodes.kUIOk
        SelectedBeam = pAstUI.AcquireBeamWithEnd(PromptId, PickedEnd, ErrorCode)
        Return ErrorCode
    End Function

    ''' <summary>
    ''' Asks the user to pick any number of objects of the class.
    ''' </summary>
    Public Shared Function SelectMultipleObjects(ByVal pAstUI As a.AstUI, ByVal ClassType As a.eClassType, ByRef SelectedObjects As a.AstObjectsArr, _
                                                 ByVal PromptId As Integer, ByVal UsePreselection As Boolean) As a.eUIErrorCodes
        Dim ErrorCode As a.eUIErrorCodes = a.eUIErrorCodes.kUIOk
        SelectedObjects = pAstUI.AcquireMultipleObjects(ClassType, PromptId, ErrorCode)
        Return ErrorCode
    End Function

End Class
