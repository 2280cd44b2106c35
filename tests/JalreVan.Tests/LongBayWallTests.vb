Imports JalreVan

''' <summary>
''' Walls of bays over 6100 and over 7500, whose strut rows the side-rail rule looks up with a row
''' limit of 2 and 3.
''' </summary>
Public Class LongBayWallTests

    <Fact>
    Public Sub SideRailAntiSagStrutsBaysOfTwoAndThreeRowLimits()
        For Each Span As Double In New Double() {7000, 8000}
            Using Box As New MessageAnswers
                Dim Joint As JointClass = RuleTests.PlaceWall(New UltraSideRailAntiSag, Span)
                ' Thirds of the bay: a strut in each of the two rail gaps on both strut lines.
                Assert.Equal(4, Model.CreatedWithSection(Joint, "C20216").Count)
            End Using
        Next
    End Sub

End Class
