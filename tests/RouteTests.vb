''' <summary>
''' Builds routes from text rows read by Class_Route through a temporary file: P,x,y points,
''' A,radius,L or R arcs, and I,x,y,radius intersections. It then checks the segments built, their
''' KPs, reversal, a memory round trip and which files load. ProjectPointOnRoute gives the KP along
''' the route and a signed offset, negative to the left; before the start and past the end, it
''' carries on the first and last directions.
''' </summary>
Public Class RouteTests

    Private Shared Function LoadRoute(ParamArray Lines() As String) As Class_Route
        Dim FileName As String = NewTempPath(".txt")
        File.WriteAllLines(FileName, Lines)
        Dim Route As New Class_Route(FileName)
        File.Delete(FileName)
        Return Route
    End Function

    Private Shared Function BendRoute() As Class_Route
        Return LoadRoute("P,0,0", "P,100,0", "A,100,L", "P,200,100", "P,200,300")
    End Function

    Private Shared Sub AssertProjection(Route As Class_Route, X As Double, Y As Double, ExpectedKP As Double, ExpectedDCC As Double)
        Dim Foot As Point3D, Data As Point3D, KP, DCC As Double
        Data.X = X : Data.Y = Y
        Assert.True(Route.ProjectPointOnRoute(Data, Foot, KP, DCC))
        Assert.Equal(ExpectedKP, KP, 3)
        Assert.Equal(ExpectedDCC, DCC, 3)
    End Sub

    <Fact>
    Public Sub IntersectionRowBuildsLeftArcBetweenTangentPoints()
        ' The corner (100, 0) with radius 50 is cut at tangent points (50, 0) and (100, 50); a
        ' quarter arc of 25π joins two straight pieces of 50.
        Dim Route = LoadRoute("P,0,0", "I,100,0,50", "P,100,100")
        Assert.True(Route.IsRouteLoaded)
        Assert.Equal(3, Route.SegmentCount)
        Dim S() As RouteSegment = Route.Segments
        Assert.Equal(50, S(0).EndPoint.X, 3) : Assert.Equal(0, S(0).EndPoint.Y, 3)
        Assert.False(S(1).IsLine)
        Assert.True(S(1).IsBendLeft)
        Assert.Equal(50, S(1).CenterPoint.X, 3) : Assert.Equal(50, S(1).CenterPoint.Y, 3)
        Assert.Equal(100, S(1).EndPoint.X, 3) : Assert.Equal(50, S(1).EndPoint.Y, 3)
        Assert.Equal(100 + 25 * Math.PI, Route.Lenght, 3)
    End Sub

    <Fact>
    Public Sub ProjectionSignsLeftNegativeRightPositive()
        Dim Route = BendRoute()
        AssertProjection(Route, 50, 10, 50, -10)
        AssertProjection(Route, 50, -10, 50, 10)
        AssertProjection(Route, 210, 200, 357.08, 10)
        AssertProjection(Route, -20, 5, -20, -5)
        ' (150, 20) is 94.34 from the bend's centre (100, 100), so 5.66 inside the left bend; its
        ' direction is 32° past the arc start, 55.86 along the arc, plus the first 100.
        AssertProjection(Route, 150, 20, 155.86, -5.66)
    End Sub

    <Fact>
    Public Sub ArcProjectionAcrossTheSeamAndBeyondTheRouteEnds()
        Dim Seam = LoadRoute("P,0,0", "P,0,100", "A,100,R", "P,100,200", "P,300,200")
        ' The arc starts at direction π from its centre (100, 100), where atan2 wraps; (50, 150)
        ' is 45° round, giving 100 + 78.54, and lies 29.289 inside the right bend.
        AssertProjection(Seam, 50, 150, 178.54, 29.289)
        Dim SingleArc = LoadRoute("P,0,0", "A,120,L", "P,-150,-150")
        AssertProjection(SingleArc, -146, -65, 173.708, 1.327)
        Dim LeftArc = LoadRoute("P,0,0", "A,100,L", "P,100,100")
        AssertProjection(LeftArc, -20, 5, -20, -5)
        ' Past the end, the arc's final heading carries on: the arc ends heading north after 50π,
        ' so (105, 120) is 20 further along and 5 to the right.
        AssertProjection(LeftArc, 105, 120, 177.08, 5)
        Dim RightArc = LoadRoute("P,0,0", "A,100,R", "P,100,-100")
        AssertProjection(RightArc, -20, -5, -20, 5)
        AssertProjection(RightArc, 95, -120, 177.08, 5)
    End Sub

    <Fact>
    Public Sub ReverseRouteRunsFromTheEndWithBendsTurned()
        Dim Route = BendRoute()
        Assert.True(Route.ReverseRoute())
        Dim S() As RouteSegment = Route.Segments
        Assert.Equal(200.0, S(0).StartPoint.X)
        Assert.Equal(300.0, S(0).StartPoint.Y)
        Assert.False(S(1).IsBendLeft)
        Assert.Equal(0.0, S(2).EndPoint.X)
        Assert.Equal(0.0, S(0).StartPoint.FKP)
        Assert.Equal(200.0, S(0).EndPoint.FKP, 6)
        Assert.Equal(300 + 50 * Math.PI, Route.Lenght, 6)
        Assert.Equal(Route.Lenght, S(0).StartPoint.RKP, 6)
        ' On the reversed route the first leg runs south from (200, 300), so (210, 250) is 50
        ' along and on the left.
        AssertProjection(Route, 210, 250, 50, -10)
    End Sub

    <Fact>
    Public Sub RouteSavedToMemoryLoadsBackWithTheSameLength()
        Dim Route = LoadRoute("P,0.5,0", "P,100,0", "A,100,L", "P,200,100")
        Dim Memory As New MemoryStream()
        ' A fractional start coordinate saved under a comma-decimal culture has to load back to
        ' the same length; the P, P, A, P rows make a line and an arc, two segments.
        WithCulture("de-DE", Sub() Assert.True(Route.SaveToMemory(Memory)))
        Memory.Position = 0
        Dim Copy As New Class_Route(Memory)
        Assert.True(Copy.IsRouteLoaded)
        Assert.Equal(2, Copy.SegmentCount)
        Assert.Equal(Route.Lenght, Copy.Lenght, 6)
    End Sub

    <Fact>
    Public Sub RouteFileNotStartingWithAPointIsNotLoaded()
        Assert.False(LoadRoute("A,100,L", "P,200,100").IsRouteLoaded)
    End Sub

    <Fact>
    Public Sub RouteFileEndingInABlankOrRepeatedLineLoads()
        Dim Blank = LoadRoute("P,0,0", "P,100,0", "", "P,200,0")
        Assert.True(Blank.IsRouteLoaded)
        ' The length of 100 shows that the row after the blank line is not read into the route.
        Assert.Equal(100.0, Blank.Lenght)
        Assert.True(LoadRoute("P,0,0", "P,100,0", "P,100,0").IsRouteLoaded)
    End Sub

End Class
