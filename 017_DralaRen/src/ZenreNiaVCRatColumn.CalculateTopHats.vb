' Works out the lengths of the top hat pieces laid along the left side of the column, measured
' along the system Y axis from just below the first left rail up to the last rail or the eaves
' beam. CalculateTopHats casts a line parallel to system Y through the left rails, uses
' GetFlangeWidth for each rail's depth along that line, and stores each rail's offset from the
' start in m_RelativeRailDistances. It then splits the run into pieces of nominally 4000, moving
' joints so they stay at least 210 below a rail, and writes them to m_TopHatLengths. Any failed
' intersection throws CancelRuleException.
Option Explicit On

Imports ASBaseLibrary
Imports System.Math
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' Reads m_LeftSideRails, NumberOfLeftRails, m_RailData and m_SystemCS without checks, and also
    ''' m_LeftEavesBeam and m_EavesBraceData when IsEavesBeam is set.
    ''' </summary>
    Private Sub CalculateTopHats()

        Dim ncr As StraightBeam
        Dim RelativeTopHatPosition As Double

        Dim i As Integer
        Dim StartRefPoint As Point3d
        Dim TempPoint3d As Point3d
        Dim vAxis As Axis
        Dim rVector As Vector3d
        Dim CRMemberObjectsArr As AstObjectsArr
        Dim numCRmembers As Integer
        Dim FlngWidth As Double
        Dim IntersectionSuccess As Boolean
        Dim LeastTophatLength As Double
        Dim TopHatDistInterval As Double
        Dim NumberOftopHats As Integer
        Dim NumberOfRails As Integer
        Dim UpperBoundBeam As StraightBeam

        ' Initialize
        UpperBoundBeam = m_LeftEavesBeam

        'Assign the StartRefPoint variable
        CRMemberObjectsArr = ThisJoint.CreateObjectsArray
        CRMemberObjectsArr = m_LeftSideRails
        numCRmembers = NumberOfLeftRails
        StartRefPoint = New Point3d
        ' The point starts far along negative system Y so that a line along +Y from it reaches the
        ' rails. It is built in system coordinates and then moved to world coordinates.
        StartRefPoint.Create(0, -99999, (m_RailData.Height / 2.0) - 3)
        StartRefPoint.TransformBy(m_SystemCS.Matrix3d)
        'Intersect vAxis with the boundary beam
        vAxis = New Axis
        vAxis.Direction.setFrom(m_SystemCS.YAxis)
        vAxis.Origin.setFrom(StartRefPoint)
        IntersectionSuccess = False
        TempPoint3d = New Point3d
        ' Rail 0 is the reference rail, and its hit point becomes the origin of every later
        ' distance, which is why the loop below starts at index 1.
        IntersectionSuccess = vAxis.IntersectWithBeam(CRMemberObjectsArr(0), _
                                           TempPoint3d, eBodyContext.ebcPHYSICALDOMAIN, True, False)
        If IntersectionSuccess = False Then
            Throw New CancelRuleException
        End If
        StartRefPoint.setFrom(TempPoint3d)

        'Extend starting point down by the amount of lower projection
        rVector = New Vector3d
        rVector.setFrom(m_SystemCS.YAxis)
        rVector.Normalize()
        ' Moving the start down by TopHatLowerProjection makes the first piece project below the
        ' reference rail, and every stored distance includes this amount.
        rVector.Multiply(-TopHatLowerProjection)
        StartRefPoint.Add(rVector)
        vAxis.Origin.setFrom(StartRefPoint)
        'Initialize rail position vAxis direction
        rVector.setFrom(m_SystemCS.YAxis)

        ' Get the relative position distances for Rail members in an array
        Dim RefPointCopy As Point3d
        RefPointCopy = New Point3d
        RefPointCopy.setFrom(StartRefPoint)
        ' This system-coordinate copy lets each distance be taken as a plain y difference.
        RefPointCopy.TransformBy(m_SystemCS.Matrix3d.Inverse)
        For i = 1 To numCRmembers - 1
            ncr = CType(CRMemberObjectsArr(i), StraightBeam)
            'Intersect vAxis with the CRMember
            IntersectionSuccess = vAxis.IntersectWithBeam(ncr, _
                                            TempPoint3d, eBodyContext.ebcPHYSICALDOMAIN, True, False)
            If IntersectionSuccess = False Then
                Throw New CancelRuleException
            End If
            FlngWidth = GetFlangeWidth(ncr, StartRefPoint)
            ' Normalizing again on each pass keeps the half-flange offset from compounding across
            ' rails.
            rVector.Normalize()
            rVector.Multiply(FlngWidth / 2)
            'Offset the rail distance to get out from the CRMember WebField face
            TempPoint3d.Add(rVector)
            TempPoint3d.TransformBy(m_SystemCS.Matrix3d.Inverse)
            ' Entry i-1 holds rail i, so the array has one entry fewer than the rail count until
            ' the eaves beam slot is added.
            ReDim Preserve m_RelativeRailDistances(i - 1)
            m_RelativeRailDistances(i - 1) = TempPoint3d.y - RefPointCopy.y
        Next i

        'Repeat for eaves beam.
        If IsEavesBeam Then
            ' After the loop i equals numCRmembers, so the eaves beam takes the next slot. Its hit
            ' point gets no flange offset; instead the eaves beam height plus
            ' TopHatUpperProjection is added so the run reaches above the beam.
            ncr = UpperBoundBeam
            IntersectionSuccess = vAxis.IntersectWithBeam(ncr, _
                                            TempPoint3d, eBodyContext.ebcPHYSICALDOMAIN, True, False)
            If IntersectionSuccess = False Then
                Throw New CancelRuleException
            End If
            TempPoint3d.TransformBy(m_SystemCS.Matrix3d.Inverse)
            ReDim Preserve m_RelativeRailDistances(i - 1)
            m_RelativeRailDistances(i - 1) = TempPoint3d.y - RefPointCopy.y
            m_RelativeRailDistances(i - 1) = m_RelativeRailDistances(i - 1) + _
                        (m_EavesBraceData.EavesBeamHeight + TopHatUpperProjection)
        Else
            ' FlngWidth still holds the last rail's value from the final loop pass, so the last
            ' entry is extended to half that width plus TopHatUpperProjection and becomes the full
            ' run length.
            m_RelativeRailDistances(i - 2) = m_RelativeRailDistances(i - 2) + _
                        ((FlngWidth / 2) + TopHatUpperProjection)
        End If

        'Calculate the tophat sizes

        'Least Tophat length chosen for consideration based
        'on gap between weza and angle and max shim length
        LeastTophatLength = 4000

        'Calculate the top hat arrangement style
        If m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0)) <= LeastTophatLength Then
            ReDim m_TopHatLengths(0)
            ' For example, a last distance of 3500 gives one piece of 3500, and nothing further is
            ' done.
            m_TopHatLengths(0) = m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0))
            Exit Sub
        End If
        Dim RelativeTopHatLength As Double
        Dim UpperBoundRefPos As Double
        TopHatDistInterval = LeastTophatLength
        RelativeTopHatLength = 0
        RelativeTopHatPosition = TopHatDistInterval
        NumberOftopHats = 0
        NumberOfRails = 0
        ' RelativeTopHatPosition is the next planned joint, 4000 above the previous one. A rail
        ' beyond that joint may fix one piece, and no more than one piece is added per rail.
        For i = m_RelativeRailDistances.GetLowerBound(0) To m_RelativeRailDistances.GetUpperBound(0)
            RelativeTopHatLength = m_RelativeRailDistances(i)
            'If relative tophat position is in between rail position
            If RelativeTopHatLength > RelativeTopHatPosition Then
                'Introducing a tolerance check
                If RelativeTopHatLength - 210 >= RelativeTopHatPosition Then
                    'Check additional tophats have to be introduced?
                    If i = m_RelativeRailDistances.GetLowerBound(0) OrElse m_RelativeRailDistances(i - 1) + 210 <= RelativeTopHatPosition Then
                        ReDim Preserve m_TopHatLengths(NumberOftopHats)
                        m_TopHatLengths(NumberOftopHats) = (LeastTophatLength)
                        RelativeTopHatPosition = RelativeTopHatPosition + LeastTophatLength
                        NumberOftopHats = NumberOftopHats + 1
                    Else
                        ReDim Preserve m_TopHatLengths(NumberOftopHats)
                        ' The joint is pulled back to 210 below the previous rail. The newly added
                        ' slot is still 0, so the sum removes only the pieces already placed, and
                        ' the next joint is planned 4000 beyond the new total.
                        RelativeTopHatLength = m_RelativeRailDistances(i - 1)
                        For LoopCounter As Integer = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
                            RelativeTopHatLength -= m_TopHatLengths(LoopCounter)
                        Next
                        m_TopHatLengths(NumberOftopHats) = RelativeTopHatLength - 210
                        RelativeTopHatPosition = 0
                        For LoopCounter As Integer = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
                            RelativeTopHatPosition += m_TopHatLengths(LoopCounter)
                        Next
                        RelativeTopHatPosition += LeastTophatLength
                        NumberOftopHats = NumberOftopHats + 1
                    End If
                Else
                    ' When the joint falls within 210 below this rail, the piece ends 210 below
                    ' the rail instead. For example, with distances 2500, 4100 and 6000, the rail
                    ' at 4100 gives 3890 < 4000, so the piece is 4100-0-210=3890 and the next
                    ' joint is 7890, beyond the last rail.
                    ReDim Preserve m_TopHatLengths(NumberOftopHats)
                    For LoopCounter As Integer = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
                        RelativeTopHatLength -= m_TopHatLengths(LoopCounter)
                    Next
                    m_TopHatLengths(NumberOftopHats) = RelativeTopHatLength - 210
                    RelativeTopHatPosition = 0
                    For LoopCounter As Integer = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
                        RelativeTopHatPosition += m_TopHatLengths(LoopCounter)
                    Next
                    RelativeTopHatPosition += LeastTophatLength
                    NumberOftopHats = NumberOftopHats + 1
                End If
            End If
        Next

        UpperBoundRefPos = 0
        If IsEavesBeam Then
            UpperBoundRefPos = m_EavesBraceData.EavesBeamHeight + TopHatUpperProjection
        Else
            ' After the loop, i is one past the last distance index, and without an eaves beam
            ' that is the last rail's index in CRMemberObjectsArr.
            UpperBoundRefPos = (GetFlangeWidth(CType(CRMemberObjectsArr(i), StraightBeam), StartRefPoint) / 2) + TopHatUpperProjection
        End If
        ' The added slot takes whatever remains of the run above the pieces already placed.
        ReDim Preserve m_TopHatLengths(NumberOftopHats)
        RelativeTopHatLength = m_RelativeRailDistances(m_RelativeRailDistances.GetUpperBound(0))
        RelativeTopHatPosition = 0
        For LoopCounter As Integer = m_TopHatLengths.GetLowerBound(0) To m_TopHatLengths.GetUpperBound(0)
            RelativeTopHatPosition += m_TopHatLengths(LoopCounter)
        Next
        Dim AdjustForGussetspace As Double
        AdjustForGussetspace = 0
        ' If the last joint lies less than UpperBoundRefPos+210 below the top, the joint moves
        ' down: the previous piece shrinks by the overlap and the last piece grows by the same
        ' amount, so the total still equals the run. Continuing the example with UpperBoundRefPos
        ' 100, 5690 >= 3890, so the last piece is 6000-3890=2110.
        If RelativeTopHatLength - UpperBoundRefPos - 210 < RelativeTopHatPosition Then
            AdjustForGussetspace = RelativeTopHatPosition - (RelativeTopHatLength - UpperBoundRefPos - 210)
            m_TopHatLengths(NumberOftopHats - 1) = m_TopHatLengths(NumberOftopHats - 1) - AdjustForGussetspace
            m_TopHatLengths(NumberOftopHats) = RelativeTopHatLength - RelativeTopHatPosition + AdjustForGussetspace
        Else
            m_TopHatLengths(NumberOftopHats) = RelativeTopHatLength - RelativeTopHatPosition
        End If

    End Sub

    ''' <summary>
    ''' Measures the member's extent along system Y on the line through BtmRefPoint. The first hit
    ''' is taken going +Y from that point and the second going -Y from 999 beyond it, and the result
    ''' is their y difference in system coordinates.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, _
                                    ByVal BtmRefPoint As Point3d) As Double

        Dim vAxis As Axis
        Dim IntersectionSuccess As Boolean
        Dim TempPoint3d As Point3d
        Dim StartPoint As Point3d
        Dim rVector As Vector3d

        'Intersect it with a vAxis and get the web centre point coordinate
        vAxis = New Axis
        vAxis.Direction.setFrom(m_SystemCS.YAxis)
        vAxis.Origin.setFrom(BtmRefPoint)
        IntersectionSuccess = False
        TempPoint3d = New Point3d
        IntersectionSuccess = vAxis.IntersectWithBeam(CRmember, TempPoint3d, _
                                    eBodyContext.ebcPHYSICALDOMAIN, True, False)
        If IntersectionSuccess = False Then Throw New CancelRuleException

        'Get the flange width
        StartPoint = New Point3d
        StartPoint.setFrom(TempPoint3d)
        rVector = New Vector3d
        rVector.setFrom(m_SystemCS.YAxis)
        rVector.Normalize()
        ' The return cast starts 999 beyond the first hit, so it measures the full depth only when
        ' the member is less than 999 deep along Y.
        rVector.Multiply(999)
        TempPoint3d.Add(rVector)
        rVector.Multiply(-1)
        vAxis.Direction.setFrom(rVector)
        vAxis.Origin.setFrom(TempPoint3d)
        IntersectionSuccess = vAxis.IntersectWithBeam(CRmember, _
                        TempPoint3d, eBodyContext.ebcPHYSICALDOMAIN, True, False)
        If IntersectionSuccess = False Then Throw New CancelRuleException
        StartPoint.TransformBy(m_SystemCS.Matrix3d.Inverse)
        TempPoint3d.TransformBy(m_SystemCS.Matrix3d.Inverse)
        GetFlangeWidth = TempPoint3d.y - StartPoint.y

    End Function

End Class
