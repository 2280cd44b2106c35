''' <summary>
''' What the tests of the LorbeViaUltra rules add to the shared model (tests/Shared): the answers that
''' end a prompt, and the beams created with a section.
''' </summary>
Partial Friend Class Model

    Friend Shared ReadOnly Abort As Object = eUIErrorCodes.InputAbort
    Friend Shared ReadOnly Cancel As Object = eUIErrorCodes.SelectionCancel

    ''' <summary>
    ''' The straight beams the last build created with a section.
    ''' </summary>
    Friend Shared Function CreatedWithSection(ByVal Joint As JointClass, ByVal Section As String) As List(Of StraightBeamClass)
        Return Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.SectionName = Section).ToList()
    End Function
End Class
