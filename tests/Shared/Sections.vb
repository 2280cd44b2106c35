''' <summary>
''' Where a point lies against a beam's body (this file is linked into the test projects that check a
''' bolt against the parts it joins).
''' </summary>
Friend Module Sections

    ''' <summary>Whether the point lies in the beam's section outline, between its physical ends.</summary>
    Friend Function InSection(ByVal Member As StraightBeamClass, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Boolean
        Dim Axes As CS3d = Member.getSysCSStart(), O As Point3d = Member.PhysicalCSStart.Origin
        Dim Along As Double = (x - O.x) * Axes.XAxis.x + (y - O.y) * Axes.XAxis.y + (z - O.z) * Axes.XAxis.z
        Dim Across As Double = (x - O.x) * Axes.YAxis.x + (y - O.y) * Axes.YAxis.y + (z - O.z) * Axes.YAxis.z
        Dim Up As Double = (x - O.x) * Axes.ZAxis.x + (y - O.y) * Axes.ZAxis.y + (z - O.z) * Axes.ZAxis.z
        If Member.CrossSectionMirrored Then Across = -Across
        If Along < 0 OrElse Along > Member.SysLength + Member.StartLengthOffset + Member.EndLengthOffset Then Return False
        Dim Outline As Point3dArray = Member.getProfType().getOuterAugPolygon(False).Vertices, Inside As Boolean = False
        For I As Integer = 0 To Outline.Count - 1
            Dim A As Point3d = Outline(I), B As Point3d = Outline((I + 1) Mod Outline.Count)
            If (A.y > Up) <> (B.y > Up) AndAlso Across < A.x + (Up - A.y) * (B.x - A.x) / (B.y - A.y) Then Inside = Not Inside
        Next
        Return Inside
    End Function

End Module
