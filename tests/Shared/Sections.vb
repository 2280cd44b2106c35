''' <summary>
''' Where a point lies against a beam's body, and whether a bolt runs through the parts it joins (this
''' file is linked into the test projects that check a bolt against those parts).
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

    ''' <summary>Whether every bolt of the pattern runs through the parts one after another with no
    ''' gap: stepping 0.1 along its axis, 40 either way, each part's material (a beam's section
    ''' outline along its length, a plate's box) is met, and every step from the first such step to
    ''' the last lies in one of them.</summary>
    Friend Function Closed(ByVal Bolt As BoltClass, ByVal ParamArray Parts() As Object) As Boolean
        For Index As Integer = 0 To Bolt.MidPoints.Count - 1
            Dim M As Point3d = Bolt.MidPoints(Index), N As Vector3d = Bolt.Normal, Steps As New List(Of Integer)
            For Each Part As Object In Parts
                Dim Before As Integer = Steps.Count
                For T As Integer = -400 To 400
                    Dim D As Double = (T + 0.5) / 10.0
                    If Holds(Part, M.x + N.x * D, M.y + N.y * D, M.z + N.z * D) Then Steps.Add(T)
                Next
                If Steps.Count = Before Then Return False
            Next
            If Enumerable.Range(Steps.Min(), Steps.Max() - Steps.Min() + 1).Except(Steps).Any() Then Return False
        Next
        Return True
    End Function

    ''' <summary>An apex tie's purlin cleats: the joint's two bolt patterns of two bolts, each of whose
    ''' bolts runs through the web of the purlin (Z20216) the pattern joins.</summary>
    Friend Sub AssertPurlinCleatBoltsThroughTheWebs(ByVal Joint As JointClass)
        Dim IntoPurlins As List(Of BoltClass) = Joint.Construction.OfType(Of BoltClass).Where(Function(b) b.MidPoints.Count = 2).ToList()
        Assert.Equal(2, IntoPurlins.Count)
        Assert.All(IntoPurlins, Sub(b) Assert.True(Closed(b, b.ConnectedParts.OfType(Of StraightBeamClass).Single(Function(p) p.SectionName = "Z20216"))))
    End Sub

    Friend Function Holds(ByVal Part As Object, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Boolean
        Dim Member As StraightBeamClass = TryCast(Part, StraightBeamClass)
        If Member Is Nothing Then
            Dim Body As Extents = Part.getAstModeler().GeomExtens
            Return x > Body.MinPoint.x AndAlso x < Body.MaxPoint.x AndAlso y > Body.MinPoint.y AndAlso y < Body.MaxPoint.y AndAlso _
                   z > Body.MinPoint.z AndAlso z < Body.MaxPoint.z
        End If
        Return InSection(Member, x, y, z)
    End Function

End Module
