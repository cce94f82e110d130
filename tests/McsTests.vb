''' <summary>
''' Checks ParseMcs on comma lines of date, time, KP, origin X, Y and Z, heading, a point count and
''' then X,Y pairs. It also checks CountFileLines on an empty file, and the range-and-heading step
''' that places a point relative to the origin.
''' </summary>
Public Class McsTests

    <Fact>
    Public Sub ParseMcsReadsAGoodLine()
        Dim iDate As String = "", iTime As String = "", KP, Heading As Double
        Dim Origin As Point3D, NoPoints As Integer, Points() As Point3D = Nothing
        Assert.True(Functions.ParseMcs("2024-05-01,12:30:00,1.25,1000.5,2000.5,-3,45,2,1,2,3,4",
                                       iDate, iTime, KP, Origin, Heading, NoPoints, Points))
        Assert.Equal("2024-05-01", iDate)
        Assert.Equal("12:30:00", iTime)
        Assert.Equal(1.25, KP)
        Assert.Equal(2000.5, Origin.Y)
        Assert.Equal(-3.0, Origin.Z)
        Assert.Equal(45.0, Heading)
        Assert.Equal(2, NoPoints)
        ' A count of 2 reads the pairs 1,2 and 3,4, so the second point is (3, 4).
        Assert.Equal(3.0, Points(1).X)
        Assert.Equal(4.0, Points(1).Y)
    End Sub

    <Fact>
    Public Sub ParseMcsRejectsABadEastingAndSkipsABadPair()
        Dim iDate As String = "", iTime As String = "", KP, Heading As Double
        Dim Origin As Point3D, NoPoints As Integer, Points() As Point3D = Nothing
        Assert.False(Functions.ParseMcs("d,t,0,east,2000,0,0,1,1,2", iDate, iTime, KP, Origin, Heading, NoPoints, Points))
        ' The pair x,1 doesn't parse, so it is dropped and NoPoints falls from 2 to 1, with 5,6
        ' becoming the first point.
        Assert.True(Functions.ParseMcs("d,t,0,1000,2000,0,0,2,x,1,5,6", iDate, iTime, KP, Origin, Heading, NoPoints, Points))
        Assert.Equal(1, NoPoints)
        Assert.Equal(5.0, Points(0).X)
        Assert.Equal(6.0, Points(0).Y)
        Assert.False(Functions.ParseMcs("", iDate, iTime, KP, Origin, Heading, NoPoints, Points))
    End Sub

    <Fact>
    Public Sub CountFileLinesOfAnEmptyFileFails()
        Dim FileName As String = NewTempPath(".csv")
        File.WriteAllText(FileName, "")
        Dim Count As Integer = 5
        Assert.False(Functions.CountFileLines(FileName, Count))
        ' Count is set to 0 even though the call fails.
        Assert.Equal(0, Count)
        File.Delete(FileName)
    End Sub

    ''' <summary>
    ''' The conversion step as both DoWork handlers of MainWindow join it.
    ''' </summary>
    Private Shared Function ConvertStep(Origin As Point3D, Heading As Double, Range As Double) As Point3D
        ' The heading plus 90° is a bearing to starboard, which BearingToAngle turns into an angle
        ' from the X axis: heading 0 gives bearing 90° and angle 0, so a range of 5 from (1000,
        ' 2000) lands at (1005, 2000); heading 90 gives angle 3π/2 and (1000, 1995).
        Return EMath.RangeBearing(Origin.X, Origin.Y, Range, EMath.BearingToAngle(EMath.DegRad(Heading + 90)), True)
    End Function

    <Fact>
    Public Sub ConversionPutsThePointToStarboard()
        Dim Origin As Point3D
        Origin.X = 1000 : Origin.Y = 2000
        Dim North As Point3D = ConvertStep(Origin, 0, 5)
        Assert.Equal(1005.0, North.X, 9)
        Assert.Equal(2000.0, North.Y, 9)
        Dim East As Point3D = ConvertStep(Origin, 90, 5)
        Assert.Equal(1000.0, East.X, 9)
        Assert.Equal(1995.0, East.Y, 9)
    End Sub

End Class
