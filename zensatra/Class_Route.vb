''' <summary>
''' A route held as consecutive segments, each a line or a circular arc. Forward chainage (FKP)
''' accumulates from the first point, and reverse chainage (RKP) is measured back from the route
''' end.
''' </summary>
Public Class Class_Route
    ''' <summary>
    ''' Candidate projection of a data point onto one segment.
    ''' </summary>
    Private Structure ProjectionResults
        Dim X As Double
        Dim Y As Double
        Dim KP As Double
        Dim DCC As Double
        Dim OnSegment As PointPosition
    End Structure
    ''' <summary>
    ''' Where a foot falls relative to a segment. Before is 0, the default, so unset entries count
    ''' as Before.
    ''' </summary>
    Private Enum PointPosition
        Before = 0
        Between = 1
        After = 2
    End Enum
#Region "Private fields"
    ''' <summary>
    ''' Seg(k).EndPoint equals Seg(k+1).StartPoint, and FKP increases along the array.
    ''' </summary>
    Private Seg() As RouteSegment
    Private RoutePoints() As RoutePointInfo
    Private IsLoaded As Boolean
    Private MinX As Double
    Private MaxX As Double
    Private MinY As Double
    Private MaxY As Double
#End Region
#Region "Public Predefined Properties"
    '''<summary>
    '''Gets the count of segment in this route
    '''</summary>
    Public ReadOnly Property SegmentCount() As Integer
        Get
            Return Seg.Count
        End Get
    End Property
    '''<summary>
    '''Gets the length of the route
    '''</summary>
    Public ReadOnly Property Lenght() As Double
        Get
            ' Total length is the FKP of the last end point, since FKP starts at 0 at the first
            ' point.
            Return Seg(Seg.Count - 1).EndPoint.FKP
        End Get
    End Property
    '''<summary>
    '''gets a boolean value indicating whether a valid route is loaded or not
    '''</summary>
    Public ReadOnly Property IsRouteLoaded() As Boolean
        Get
            Return IsLoaded
        End Get
    End Property
    '''<summary>
    '''Gets the minimum value of X coordinate
    '''</summary>
    Public ReadOnly Property MinimumX() As Double
        Get
            Return MinX
        End Get
    End Property
    '''<summary>
    '''Gets the minimum value of Y coordinate
    '''</summary>
    Public ReadOnly Property MinimumY() As Double
        Get
            Return MinY
        End Get
    End Property
    '''<summary>
    '''Gets the maximum value of X coordinate
    '''</summary>
    Public ReadOnly Property MaximumX() As Double
        Get
            Return MaxX
        End Get
    End Property
    '''<summary>
    '''Gets the maximum value of Y coordinate
    '''</summary>
    Public ReadOnly Property MaximumY() As Double
        Get
            Return MaxY
        End Get
    End Property
    '''<summary>
    '''Gets the range of X coordinates
    '''</summary>
    Public ReadOnly Property RangeX() As Double
        Get
            Return MaxX - MinX
        End Get
    End Property
    '''<summary>
    '''Gets the range of Y coordinates
    '''</summary>
    Public ReadOnly Property RangeY() As Double
        Get
            Return MaxY - MinY
        End Get
    End Property

    ''' <summary>
    ''' Returns the array Seg itself, not a copy, so changes to its elements change the route.
    ''' </summary>
    Public ReadOnly Property Segments As RouteSegment()
        Get
            Return Seg
        End Get
    End Property

#End Region
#Region "Constructors"
    '''<summary>
    '''Default contructor for Class_Route class
    '''</summary>
    Public Sub New()
        ' One zero-length line at the origin, so SegmentCount is 1 and Lenght is 0 before any
        ' route is loaded.
        ReDim Seg(0)
        Seg(0).StartPoint.X = 0.0R
        Seg(0).StartPoint.Y = 0.0R
        Seg(0).StartPoint.FKP = 0.0R
        Seg(0).StartPoint.RKP = 0.0R
        Seg(0).EndPoint = Seg(0).StartPoint
        Seg(0).Length = 0.0R
        Seg(0).IsLine = True
        IsLoaded = False
        MinX = 0.0R : MinY = 0.0R : MaxX = 0.0R : MaxY = 0.0R
    End Sub
    '''<summary>
    '''Parametric constructor for Class_Route class
    '''</summary>
    '''<param name="RouteFile">Route File.</param>
    '''<remarks>
    '''<para>Loads a route stored in a comma delimited file as specified in 
    '''<see cref="ReadRouteArray">ReadRouteArray(ByVal String(,) , ByVal Integer)</see></para>
    '''</remarks>
    Public Sub New(ByVal RouteFile As String)
        Dim FStream As System.IO.FileStream
        Dim Buffer() As Byte
        Dim Record() As String
        Dim I As Integer
        Dim CurrLine As String
        Dim RouteArray(3, 0) As String
        Dim LastLine As String
        Dim MS As System.IO.MemoryStream
        Dim Str As System.IO.StreamReader
        Dim UTF8 As New System.Text.UTF8Encoding()
        I = -1
        FStream = New System.IO.FileStream(RouteFile, System.IO.FileMode.Open, IO.FileAccess.Read)
        Str = New System.IO.StreamReader(FStream)
        ' The whole file is read through the StreamReader's encoding detection and re-encoded as
        ' UTF-8 in memory, so the parse loop reads from memory.
        Buffer = UTF8.GetBytes(Str.ReadToEnd())
        Str.Close()
        MS = New System.IO.MemoryStream(Buffer.Length)
        MS.Write(Buffer, 0, Buffer.Length)
        MS.Position = 0
        'Check the route file is valid
        Using CheckReader As New System.IO.StreamReader(RouteFile)
            CurrLine = CheckReader.ReadLine
            ' The first line must start with "P," and have exactly three comma fields. Otherwise
            ' the route stays unloaded and Seg stays Nothing, so IsRouteLoaded must be checked
            ' before SegmentCount or Lenght.
            If Left(CurrLine, 2) = "P," Then
                Record = Split(CurrLine, ",")
                If Record.Count = 3 Then
                Else
                    IsLoaded = False
                    Exit Sub
                End If
            Else
                IsLoaded = False
                Exit Sub
            End If
        End Using
        CurrLine = "P,X,Y,"
        LastLine = CurrLine
        Using StReader As New System.IO.StreamReader(MS)
            ' Reading stops at end of stream or once the last line read is empty.
            Do While CurrLine <> "" And Not StReader.EndOfStream
                CurrLine = StReader.ReadLine
                ' A line equal to the one before is dropped. The nested checks drop up to five
                ' repeats in a row; a sixth identical line is kept.
                If CurrLine = LastLine Then
                    CurrLine = StReader.ReadLine
                    If CurrLine = LastLine Then
                        CurrLine = StReader.ReadLine
                        If CurrLine = LastLine Then
                            CurrLine = StReader.ReadLine
                            If CurrLine = LastLine Then
                                CurrLine = StReader.ReadLine
                                If CurrLine = LastLine Then
                                    CurrLine = StReader.ReadLine
                                    LastLine = CurrLine
                                Else
                                    LastLine = CurrLine
                                End If
                            Else
                                LastLine = CurrLine
                            End If
                        Else
                            LastLine = CurrLine
                        End If
                    Else
                        LastLine = CurrLine
                    End If
                Else
                    LastLine = CurrLine
                End If
                ' A blank line, or the end of the file reached while dropping repeats, ends the
                ' route.
                If CurrLine = "" Then Exit Do
                I += 1
                ' ReDim Preserve can only resize the last dimension, so rows grow along the second
                ' index and fields sit in the first.
                ReDim Preserve RouteArray(3, I)
                Record = Split(CurrLine, ",")
                RouteArray(0, I) = Record(0)
                RouteArray(1, I) = Record(1)
                RouteArray(2, I) = Record(2)
                If Record.Count > 3 Then RouteArray(3, I) = Record(3) Else RouteArray(3, I) = ""
            Loop
        End Using
        ' FillRevKP needs the final FKP of the last segment and CalculateRanges needs the finished
        ' geometry, so both run only after a successful parse.
        If Me.ReadRouteArray(RouteArray, I) Then
            Me.FillRevKP()
            Me.CalculateRanges()
            IsLoaded = True
        Else
            IsLoaded = False
            Exit Sub
        End If
    End Sub
    Public Sub New(ByVal RouteStream As IO.MemoryStream)
        Dim LineCount As Integer
        Dim CurLine As String
        Dim RouteArray(3, 0) As String
        Dim ArrayLine(3) As String
        LineCount = -1
        ' A first line reading exactly P,X,Y matches this seed and is dropped as if it were a
        ' repeat.
        Dim LastLine As String = "P,X,Y"
        CurLine = LastLine
        ' Disposing the reader also closes RouteStream, so the caller cannot reuse it afterwards.
        Using StReader As New System.IO.StreamReader(RouteStream)
            Do Until CurLine = "" Or StReader.EndOfStream
                CurLine = StReader.ReadLine
                If CurLine = LastLine Then
                    CurLine = StReader.ReadLine
                    If CurLine = LastLine Then
                        CurLine = StReader.ReadLine
                        If CurLine = LastLine Then
                            CurLine = StReader.ReadLine
                            If CurLine = LastLine Then
                                CurLine = StReader.ReadLine
                                If CurLine = LastLine Then
                                    CurLine = StReader.ReadLine
                                    LastLine = CurLine
                                Else
                                    LastLine = CurLine
                                End If
                            Else
                                LastLine = CurLine
                            End If
                        Else
                            LastLine = CurLine
                        End If
                    Else
                        LastLine = CurLine
                    End If
                Else
                    LastLine = CurLine
                End If
                If CurLine = "" Then Exit Do
                LineCount += 1
                ReDim Preserve RouteArray(3, LineCount)
                ArrayLine = Split(CurLine, ",")
                RouteArray(0, LineCount) = ArrayLine(0)
                RouteArray(1, LineCount) = ArrayLine(1)
                RouteArray(2, LineCount) = ArrayLine(2)
                If ArrayLine.Length > 3 Then RouteArray(3, LineCount) = ArrayLine(3) Else RouteArray(3, LineCount) = ""
            Loop
        End Using
        If Me.ReadRouteArray(RouteArray, LineCount) Then
            Me.FillRevKP()
            Me.CalculateRanges()
            IsLoaded = True
        Else
            IsLoaded = False
            Exit Sub
        End If
    End Sub
#End Region
#Region "Private methods"
    Private Sub CalculateRanges()
        Dim I As Integer
        MinX = Seg(0).StartPoint.X
        MaxX = MinX
        MinY = Seg(0).StartPoint.Y
        MaxY = MinY
        For I = 0 To Seg.Count - 1
            If Seg(I).StartPoint.X < MinX Then MinX = Seg(I).StartPoint.X
            If Seg(I).StartPoint.Y < MinY Then MinY = Seg(I).StartPoint.Y
            If Seg(I).StartPoint.X > MaxX Then MaxX = Seg(I).StartPoint.X
            If Seg(I).StartPoint.Y > MaxY Then MaxY = Seg(I).StartPoint.Y

            If Seg(I).EndPoint.X < MinX Then MinX = Seg(I).EndPoint.X
            If Seg(I).EndPoint.Y < MinY Then MinY = Seg(I).EndPoint.Y
            If Seg(I).EndPoint.X > MaxX Then MaxX = Seg(I).EndPoint.X
            If Seg(I).EndPoint.Y > MaxY Then MaxY = Seg(I).EndPoint.Y

            ' Arc centres and intersection points count too, so the box can reach beyond the
            ' traced route, for an arc centre by up to the radius. For lines both are the midpoint
            ' and add nothing.
            If Seg(I).CenterPoint.X < MinX Then MinX = Seg(I).CenterPoint.X
            If Seg(I).CenterPoint.Y < MinY Then MinY = Seg(I).CenterPoint.Y
            If Seg(I).CenterPoint.X > MaxX Then MaxX = Seg(I).CenterPoint.X
            If Seg(I).CenterPoint.Y > MaxY Then MaxY = Seg(I).CenterPoint.Y

            If Seg(I).Ipoint.X < MinX Then MinX = Seg(I).Ipoint.X
            If Seg(I).Ipoint.Y < MinY Then MinY = Seg(I).Ipoint.Y
            If Seg(I).Ipoint.X > MaxX Then MaxX = Seg(I).Ipoint.X
            If Seg(I).Ipoint.Y > MaxY Then MaxY = Seg(I).Ipoint.Y
        Next
    End Sub
    ''' <summary>
    ''' RKP is the distance from a point to the route end: on a 1500 route, FKP 400 gives RKP 1100.
    ''' Only the copies in Seg are filled; RoutePoints keeps RKP at 0.
    ''' </summary>
    Private Sub FillRevKP()
        Dim J As Integer
        Dim RevKP As Double
        RevKP = Seg(Me.SegmentCount - 1).EndPoint.FKP
        For J = 0 To Seg.Count - 1
            Seg(J).EndPoint.RKP = RevKP - Seg(J).EndPoint.FKP
            Seg(J).StartPoint.RKP = RevKP - Seg(J).StartPoint.FKP
            Seg(J).Ipoint.RKP = RevKP - Seg(J).Ipoint.FKP
            Seg(J).CenterPoint.RKP = RevKP - Seg(J).CenterPoint.FKP
        Next
    End Sub
    '''<summary>
    '''Creates the point and segment arrays from a String(,) as parameter
    '''</summary>
    '''<param name="RouteArray">A String(3, n) array containing point data
    '''<list type="bullet">
    '''<item><term>0,n</term><description>type: P for Point, A for Arc or I for Intersection</description></item>
    '''<item><term>1,n</term><description>X coordinate (P), Radious (A) or X coordinate of I point (I)</description></item>
    '''<item><term>2,n</term><description>Y coordinate (P), L or R for bend to left or to right of the preceding point (A) or Y coordinate of I point (I) </description></item>
    '''<item><term>3,n</term><description>blank (P) or radious of the arc (I)</description></item>
    '''</list>
    '''</param>
    '''<param name="NumPoints">Count of RoutePoints</param>
    '''<remarks>
    '''<para>Each Arc and each Intersection point has to be followed by a point to complete the geometry sequence.
    '''The array has to start with a point and end with a point.</para>
    '''</remarks>
    Private Function ReadRouteArray(ByVal RouteArray(,) As String, ByVal NumPoints As Integer) As Boolean
        Dim I As Integer
        Dim J As Integer
        Dim Teta As Double
        Dim NewPoint As RoutePointInfo
        Dim OldPoint As RoutePointInfo
        Dim TSA As Double
        Dim TSI As Double
        Dim Distance As Double
        Dim BearingTheta As Double
        Dim BearingSubTheta As Double
        Dim PointBefore As RoutePointInfo
        Dim PointAfter As Point3D
        Dim HorizDist As Double
        Dim ArcRadius As Double
        Dim AzimuthHorizDist As Double
        Dim Direction As Boolean
        'Controllo l'integrita del primo e dell'ultimo punto e degli archi ( P - A - P)
        If UCase(RouteArray(0, 0)) = "P" Then
        Else
            ' On False, Seg and RoutePoints may be partly built; callers go by IsLoaded, not by
            ' the arrays.
            Return False
        End If
        ' NumPoints is the index of the last row, not the count of rows.
        If UCase(RouteArray(0, NumPoints)) = "P" Then
        Else
            Return False
        End If
        For I = 1 To NumPoints - 1
            If UCase(RouteArray(0, I)) = "A" Then
                If UCase(RouteArray(0, I + 1)) <> "P" Or UCase(RouteArray(0, I - 1)) <> "P" Then
                    Return False
                End If
            End If
        Next
        ' Numbers are parsed with '.' as decimal separator and an apostrophe as group separator,
        ' whatever the current culture.
        Dim Provider As New Globalization.NumberFormatInfo
        Provider.NumberDecimalSeparator = "."
        Provider.NumberGroupSeparator = "'"
        Dim NewElement As String
        Dim NumElement As Integer
        NumElement = 0
        OldPoint.X = Double.Parse(RouteArray(1, 0), Provider)
        OldPoint.Y = Double.Parse(RouteArray(2, 0), Provider)
        OldPoint.FKP = 0.0R
        ReDim Preserve RoutePoints(NumElement)
        RoutePoints(0).X = Double.Parse(RouteArray(1, 0), Provider)
        RoutePoints(0).Y = Double.Parse(RouteArray(2, 0), Provider)
        For J = 1 To NumPoints
            NewElement = UCase(RouteArray(0, J))
            Select Case NewElement
                Case "P"
                    NumElement += 1
                    ReDim Preserve RoutePoints(NumElement)
                    ' Seg always holds one entry fewer than RoutePoints. Seg(k) runs from
                    ' RoutePoints(k) to RoutePoints(k+1).
                    ReDim Preserve Seg(NumElement - 1)
                    RoutePoints(NumElement).X = Double.Parse(RouteArray(1, J), Provider)
                    RoutePoints(NumElement).Y = Double.Parse(RouteArray(2, J), Provider)
                    Seg(NumElement - 1).StartPoint = RoutePoints(NumElement - 1)
                    Seg(NumElement - 1).IsLine = True
                    Seg(NumElement - 1).Radious = 0.0R
                    Seg(NumElement - 1).IsBendLeft = True
                    OldPoint = RoutePoints(NumElement - 1)
                    ' Chainage grows by the line length. From (0,0) to (300,400) the length is 500
                    ' and the centre is (150,200) at FKP + 250.
                    Distance = Math.Sqrt((OldPoint.X - RoutePoints(NumElement).X) ^ 2 + (OldPoint.Y - RoutePoints(NumElement).Y) ^ 2)
                    RoutePoints(NumElement).FKP = RoutePoints(NumElement - 1).FKP + Distance
                    Seg(NumElement - 1).Length = Distance
                    Seg(NumElement - 1).EndPoint = RoutePoints(NumElement)
                    Seg(NumElement - 1).CenterPoint.X = Seg(NumElement - 1).StartPoint.X + (Seg(NumElement - 1).EndPoint.X - Seg(NumElement - 1).StartPoint.X) / 2.0R
                    Seg(NumElement - 1).CenterPoint.Y = Seg(NumElement - 1).StartPoint.Y + (Seg(NumElement - 1).EndPoint.Y - Seg(NumElement - 1).StartPoint.Y) / 2.0R
                    Seg(NumElement - 1).CenterPoint.FKP = OldPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    Seg(NumElement - 1).Ipoint = Seg(NumElement - 1).CenterPoint
                Case "A"
                    NumElement += 1
                    ReDim Preserve RoutePoints(NumElement)
                    ReDim Preserve Seg(NumElement - 1)
                    Seg(NumElement - 1).IsLine = False
                    Seg(NumElement - 1).Radious = Double.Parse(RouteArray(1, J), Provider)
                    ' Only an uppercase L as first character means a left bend. "l" or any other
                    ' text gives a right bend, and an empty field makes Substring throw.
                    If RouteArray(2, J).Substring(0, 1) = "L" Then
                        Seg(NumElement - 1).IsBendLeft = True
                    Else
                        Seg(NumElement - 1).IsBendLeft = False
                    End If
                    RoutePoints(NumElement).X = Double.Parse(RouteArray(1, J + 1), Provider)
                    RoutePoints(NumElement).Y = Double.Parse(RouteArray(2, J + 1), Provider)
                    Seg(NumElement - 1).StartPoint = RoutePoints(NumElement - 1)
                    OldPoint = RoutePoints(NumElement - 1)
                    NewPoint = RoutePoints(NumElement)
                    HorizDist = Math.Sqrt((OldPoint.X - NewPoint.X) ^ 2 + (OldPoint.Y - NewPoint.Y) ^ 2)
                    ' A chord longer than the diameter has no arc of this radius. This also
                    ' rejects a zero or negative radius when the two points differ.
                    If HorizDist > Seg(NumElement - 1).Radious * 2.0R Then
                        Return False
                    End If
                    ' TSA is the central angle of the arc, since chord = 2R·sin(TSA/2), and the
                    ' arc length is TSA·R. A chord of 100 with radius 100 gives TSA = π/3 and a
                    ' length of about 104.72. Only arcs up to a half circle can be described this
                    ' way.
                    TSA = 2.0R * EMath.ASin(HorizDist / 2.0R / Seg(NumElement - 1).Radious)
                    Distance = TSA * Seg(NumElement - 1).Radious
                    RoutePoints(NumElement).FKP = RoutePoints(NumElement - 1).FKP + Distance
                    Seg(NumElement - 1).Length = Distance
                    Seg(NumElement - 1).EndPoint = RoutePoints(NumElement)
                    ''''''''''''''''''Calcolo il centro a seconda che la serie sia Left o Right''''''''''''''''''''''''
                    AzimuthHorizDist = CSng(EMath.CalcHeading(OldPoint.X, OldPoint.Y, NewPoint.X, NewPoint.Y))
                    If Seg(NumElement - 1).IsBendLeft Then
                        ' (2π − TSA)/2 − π/2 reduces to π/2 − TSA/2, the base angle of the
                        ' isosceles triangle start–centre–end. Adding or subtracting it from the
                        ' chord heading points toward the centre on the bend's side. With TSA =
                        ' π/3 the offset is π/3.
                        BearingTheta = EMath.AngleFit2pi(AzimuthHorizDist + (2.0R * Math.PI - TSA) / 2.0R - Math.PI / 2.0R, True)
                    Else  'Right
                        BearingTheta = EMath.AngleFit2pi(AzimuthHorizDist - (2.0R * Math.PI - TSA) / 2.0R + Math.PI / 2.0R, True)
                    End If
                    PointAfter = EMath.RangeBearing(OldPoint.X, OldPoint.Y, Seg(NumElement - 1).Radious, BearingTheta, True)
                    Seg(NumElement - 1).CenterPoint.X = PointAfter.X
                    Seg(NumElement - 1).CenterPoint.Y = PointAfter.Y
                    Seg(NumElement - 1).CenterPoint.FKP = OldPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    ''''''''''''''''''Calcolo le coordinate del punto I''''''''''''''''''''''''
                    If Seg(NumElement - 1).IsBendLeft Then
                        ' The start tangent runs at a right angle to the start-to-centre bearing,
                        ' on the side given by the bend direction.
                        BearingSubTheta = EMath.AngleFit2pi(BearingTheta - Math.PI / 2.0R, True)
                    Else  'Right
                        BearingSubTheta = EMath.AngleFit2pi(BearingTheta + Math.PI / 2.0R, True)
                    End If
                    ' Distance from the arc start to the meeting point of the two end tangents is
                    ' R·tan(TSA/2). With R 100 and TSA π/3 this is about 57.74.
                    HorizDist = Seg(NumElement - 1).Radious * Math.Tan(TSA / 2.0R)
                    PointAfter = EMath.RangeBearing(OldPoint.X, OldPoint.Y, HorizDist, BearingSubTheta, True)
                    Seg(NumElement - 1).Ipoint.X = PointAfter.X
                    Seg(NumElement - 1).Ipoint.Y = PointAfter.Y
                    Seg(NumElement - 1).Ipoint.FKP = OldPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    ' The A row took the following P row as its end point. Skipping that row keeps
                    ' it from also being added as a line.
                    J += 1
                Case "I"
                    OldPoint = RoutePoints(NumElement)
                    PointBefore.X = Double.Parse(RouteArray(1, J), Provider)
                    PointBefore.Y = Double.Parse(RouteArray(2, J), Provider)
                    PointAfter.X = Double.Parse(RouteArray(1, J + 1), Provider)
                    PointAfter.Y = Double.Parse(RouteArray(2, J + 1), Provider)
                    ' The radius comes from column 3.
                    ArcRadius = Double.Parse(RouteArray(3, J), Provider)
                    ' TSA is the direction from the intersection point back to the previous point.
                    ' TSI is the direction from the next point to the intersection point. Both
                    ' come from Atan2, in radians.
                    TSA = Math.Atan2(OldPoint.Y - PointBefore.Y, OldPoint.X - PointBefore.X)
                    TSI = Math.Atan2(PointBefore.Y - PointAfter.Y, PointBefore.X - PointAfter.X)
                    ' Teta is used as the interior angle between the two legs at the intersection
                    ' point.
                    Teta = Math.PI - Math.Abs(EMath.AngleFit2pi(TSA - TSI, False))
                    ' The sign of the folded angle difference decides the bend: a negative
                    ' difference marks a left bend.
                    If EMath.AngleFit2pi(TSA - TSI, False) < 0.0R Then
                        Direction = True
                    Else
                        Direction = False
                    End If
                    Dim HorizDist2 As Double
                    Dim HorizDist1 As Double
                    ' Tangent length back along each leg is R·tan(π/2 − Teta/2). Legs at a right
                    ' angle (Teta = π/2) with radius 50 give 50.
                    HorizDist1 = Math.Tan(Math.PI / 2.0R - Teta / 2.0R) * ArcRadius
                    HorizDist2 = Math.Sqrt((PointBefore.X - OldPoint.X) ^ 2 + (PointBefore.Y - OldPoint.Y) ^ 2)
                    ' The entry tangent point must fall between the previous point and the
                    ' intersection point, otherwise the geometry cannot be built.
                    If HorizDist1 > HorizDist2 Then
                        Return False
                    End If
                    ' Entry tangent point, HorizDist1 from the intersection point toward the
                    ' previous point.
                    PointAfter = EMath.RangeBearing(PointBefore.X, PointBefore.Y, HorizDist1, EMath.AngleFit2pi(TSA, True), True)
                    NewPoint.X = PointAfter.X
                    NewPoint.Y = PointAfter.Y
                    ' Exit tangent point, HorizDist1 from the intersection point toward the next
                    ' point.
                    PointAfter = EMath.RangeBearing(PointBefore.X, PointBefore.Y, HorizDist1, EMath.AngleFit2pi(TSI - Math.PI, True), True)
                    OldPoint.X = PointAfter.X
                    OldPoint.Y = PointAfter.Y
                    NumElement += 1
                    ReDim Preserve RoutePoints(NumElement)
                    ReDim Preserve Seg(NumElement - 1)
                    RoutePoints(NumElement).X = NewPoint.X
                    RoutePoints(NumElement).Y = NewPoint.Y
                    Seg(NumElement - 1).StartPoint = RoutePoints(NumElement - 1)
                    Seg(NumElement - 1).IsLine = True
                    Seg(NumElement - 1).Radious = 0.0R
                    Seg(NumElement - 1).IsBendLeft = True
                    NewPoint = RoutePoints(NumElement - 1)
                    Distance = Math.Sqrt((NewPoint.X - RoutePoints(NumElement).X) ^ 2 + (NewPoint.Y - RoutePoints(NumElement).Y) ^ 2)
                    RoutePoints(NumElement).FKP = RoutePoints(NumElement - 1).FKP + Distance
                    Seg(NumElement - 1).Length = Distance
                    Seg(NumElement - 1).EndPoint = RoutePoints(NumElement)
                    Seg(NumElement - 1).CenterPoint.X = RoutePoints(NumElement - 1).X + (RoutePoints(NumElement).X - RoutePoints(NumElement - 1).X) / 2.0R
                    Seg(NumElement - 1).CenterPoint.Y = RoutePoints(NumElement - 1).Y + (RoutePoints(NumElement).Y - RoutePoints(NumElement - 1).Y) / 2.0R
                    Seg(NumElement - 1).CenterPoint.FKP = NewPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    Seg(NumElement - 1).Ipoint.X = Seg(NumElement - 1).CenterPoint.X
                    Seg(NumElement - 1).Ipoint.Y = Seg(NumElement - 1).CenterPoint.Y
                    Seg(NumElement - 1).Ipoint.FKP = NewPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    NumElement += 1
                    ReDim Preserve RoutePoints(NumElement)
                    ReDim Preserve Seg(NumElement - 1)
                    Seg(NumElement - 1).IsLine = False
                    Seg(NumElement - 1).Radious = ArcRadius
                    ' Bend direction comes from the leg angles; the arc is then built the same way
                    ' as for an A row.
                    Seg(NumElement - 1).IsBendLeft = Direction
                    RoutePoints(NumElement).X = OldPoint.X
                    RoutePoints(NumElement).Y = OldPoint.Y
                    Seg(NumElement - 1).StartPoint = RoutePoints(NumElement - 1)
                    NewPoint = RoutePoints(NumElement - 1)
                    OldPoint = RoutePoints(NumElement)
                    HorizDist = Math.Sqrt((NewPoint.X - OldPoint.X) ^ 2 + (NewPoint.Y - OldPoint.Y) ^ 2)
                    If HorizDist > Seg(NumElement - 1).Radious * 2.0R Then
                        Return False
                    End If
                    TSA = 2.0R * EMath.ASin(HorizDist / 2.0R / Seg(NumElement - 1).Radious)
                    Distance = TSA * Seg(NumElement - 1).Radious
                    RoutePoints(NumElement).FKP = RoutePoints(NumElement - 1).FKP + Distance
                    Seg(NumElement - 1).Length = Distance
                    Seg(NumElement - 1).EndPoint = RoutePoints(NumElement)
                    ' The arc keeps the given intersection point as its Ipoint, where an A row
                    ' computes it.
                    Seg(NumElement - 1).Ipoint = PointBefore
                    ''''''''''''''''''Calcolo il centro a seconda che la serie sia Left o Right''''''''''''''''''''''''
                    AzimuthHorizDist = CSng(EMath.CalcHeading(NewPoint.X, NewPoint.Y, OldPoint.X, OldPoint.Y))
                    If Seg(NumElement - 1).IsBendLeft Then
                        BearingTheta = EMath.AngleFit2pi(AzimuthHorizDist + (2.0R * Math.PI - TSA) / 2.0R - Math.PI / 2.0R, True)
                    Else  'Right
                        BearingTheta = EMath.AngleFit2pi(AzimuthHorizDist - (2.0R * Math.PI - TSA) / 2.0R + Math.PI / 2.0R, True)
                    End If
                    PointAfter = EMath.RangeBearing(NewPoint.X, NewPoint.Y, Seg(NumElement - 1).Radious, BearingTheta, True)
                    Seg(NumElement - 1).CenterPoint.X = PointAfter.X
                    Seg(NumElement - 1).CenterPoint.Y = PointAfter.Y
                    Seg(NumElement - 1).CenterPoint.FKP = NewPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                    Seg(NumElement - 1).Ipoint.FKP = NewPoint.FKP + Seg(NumElement - 1).Length / 2.0R
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function
#End Region

#Region "Public methods"
    '''<summary>
    '''Projects a point on the route and returns a Point3D object, a Kp value and a DCC value 
    '''</summary>
    '''<param name="DataPoint">DataPoint is a Point3D object representing the point being checked as to its distance and course to the route </param>
    '''<param name="ProjectedPoint">If the projection point of the data point lies on (Before or After) the given segment, the method returns the result, 
    '''otherwise it calculates the minimum distance between the given point and EndPoints of each segment of the route</param>
    '''<param name="KP">Is the given Kp value of the projected point</param>
    '''<param name="DCC">Is the traslation from the original point to the projected point. The sign is negative if the point lies on Left 
    '''to the route, positive on the right</param>
    '''<remarks>The Kp of the ProjectedPoint, which Is def as the point crossing a perpendicular line to the route.
    ''' A positive distance indicates that the point Is on the right side.
    ''' A negative distance indicates that the point Is on the left side.</remarks>
    Public Overloads Function ProjectPointOnRoute(ByVal DataPoint As Point3D, ByRef ProjectedPoint As Point3D, ByRef KP As Double, ByRef DCC As Double) As Boolean
        ' Delegates to the coordinate overload; ProjectedPoint receives the foot's X and Y.
        Return ProjectPointOnRoute(DataPoint.X, DataPoint.Y, ProjectedPoint.X, ProjectedPoint.Y, KP, DCC)
    End Function
    '''<summary>
    '''Projects a point on the route and returns two Double values, a KPValue and a DCC value 
    '''</summary>
    '''<param name="DataPointX">X coordinate of the data point</param>
    '''<param name="DataPointY">Y coordinate of the data point</param>
    '''<param name="ProjectedPointX">X coordinate of the Projected point</param>
    '''<param name="ProjectedPointY">Y coordinate of the Projected point</param>
    '''<param name="KP">Is the given Kp value of the projected point</param>
    '''<param name="DCC">Is the traslation from the original point to the projected point. The sign is negative if the point lies on Left 
    '''to the route, positive on the right</param>
    '''<remarks>The Kp of the ProjectedPoint, which Is def as the point crossing a perpendicular line to the route.
    ''' A positive distance indicates that the point Is on the right side.
    ''' A negative distance indicates that the point Is on the left side.</remarks>
    Public Overloads Function ProjectPointOnRoute(ByVal DataPointX As Double, ByVal DataPointY As Double, _
                                                  ByRef ProjectedPointX As Double, ByRef ProjectedPointY As Double, _
                                                  ByRef KP As Double, ByRef DCC As Double) As Boolean

        Dim CenterX As Double
        Dim CenterY As Double
        Dim StartX As Double
        Dim StartY As Double
        Dim LengthGap As Double
        Dim EndY As Double
        Dim EndX As Double
        Dim SBCST As Double
        Dim SBC As Double
        ' One candidate per segment. OnSegment defaults to Before (0), so a segment that no branch
        ' marks Between stays out of the search.
        Dim Results(SegmentCount - 1) As ProjectionResults
        Dim LengthTolerance As Double
        Dim AreaResult As Double
        Dim TsaCC As Double
        Dim ClosestDist As Double
        Dim ClosestSeg As Integer
        Dim SegDist As Double
        Dim ModDist As Double
        Dim Az1 As Double
        Dim Az2 As Double
        '-----------------------------------------------------
        Dim RightLeft As Double
        Dim CPC As Double
        Dim PBC As Double
        Dim TSC As Double
        Dim SBD As Double
        Dim PointCX As Double
        Dim PointSB As Double
        Dim SA As Double
        Dim oSB As Double
        Dim TsbTsa As Double
        Dim TangentPoint As Point3D

        ' Absolute tolerance, in radians, for the angle-sum test on arcs.
        Const AngleTolerance As Double = 0.000000001
        ' Tolerance, in coordinate units, for the distance-sum test on lines.
        LengthTolerance = 0.000001
        Dim I As Integer
        For I = 0 To Me.SegmentCount - 1
            If Seg(I).IsLine Then
                'This section runs only for Straight Line segments
                StartX = Seg(I).StartPoint.X
                StartY = Seg(I).StartPoint.Y
                EndX = Seg(I).EndPoint.X
                EndY = Seg(I).EndPoint.Y
                ' RightLeft is the signed offset of the data point across the line, divided by the
                ' squared length. Stepping it back along the normal gives the foot of the
                ' perpendicular. For segment (0,0)-(10,0) and point (4,3), RightLeft = -0.3 and
                ' the foot is (4,0).
                RightLeft = ((EndY - StartY) * (DataPointX - StartX) - (EndX - StartX) * (DataPointY - StartY)) / _
                    (((EndY - StartY) ^ 2) + ((EndX - StartX) ^ 2))
                Results(I).X = DataPointX - (RightLeft * (EndY - StartY))
                Results(I).Y = DataPointY + (RightLeft * (EndX - StartX))
                'Computes the chordal length from the start point to the projected point
                PBC = EMath.Distance(StartX, StartY, Results(I).X, Results(I).Y)
                'Computes the distance from the data point to the projected point
                TSC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)
                CPC = Seg(I).Length

                'Computes the distance from the projected point and the start point of the segment
                Az1 = EMath.Distance(Results(I).X, Results(I).Y, StartX, StartY)
                'Computes the distance from the projected point and the end point of the segment
                Az2 = EMath.Distance(Results(I).X, Results(I).Y, EndX, EndY)
                ' The foot lies on the segment when its distances to both ends add up to the
                ' segment length within LengthTolerance. Foot (4,0) gives 4 + 6 = 10, foot (12,0)
                ' gives 12 + 2 = 14.
                LengthGap = Math.Abs(CPC - (Az1 + Az2))
                'LengthGap is the differencence ((start to projected point) + (projected point to end) - the length of the segment
                If LengthGap < LengthTolerance Then
                    Results(I).OnSegment = PointPosition.Between
                    Results(I).KP = Seg(I).StartPoint.FKP + PBC
                Else
                    ' Being nearer the end than the start means the foot lies past the end.
                    If Az1 > Az2 Then
                        'Determine if it is after the END of the Cord line segment
                        If I = Me.SegmentCount - 1 Then
                            'This is the last Cord line segment, the projections of this 
                            'point falls within the segment
                            Results(I).OnSegment = PointPosition.Between
                            ' On the last segment a foot past the end is accepted, so chainage
                            ' continues beyond the route end.
                            Results(I).KP = Seg(I).StartPoint.FKP + PBC
                        Else
                            'After the END of this Cord line Segment
                            Results(I).OnSegment = PointPosition.After
                            ' Past the end of an inner segment, the candidate stays out of the
                            ' closest-segment search, which takes Between only.
                            Results(I).KP = Seg(I).StartPoint.FKP + PBC
                        End If
                    Else
                        'Determine if the projections point falls before the first cord line 
                        'segment
                        If I = 0 Then
                            'This Is the first cord line segment, the projections of this 
                            'point falls within the segment

                            Results(I).OnSegment = PointPosition.Between
                            ' On the first segment a foot before the start is accepted with
                            ' chainage below the start. A foot 3 before a start at FKP 0 gives KP
                            ' -3.
                            Results(I).KP = Seg(I).StartPoint.FKP - PBC
                        Else
                            'Before the START of this Cord line Segment
                            Results(I).OnSegment = PointPosition.Before
                            Results(I).KP = Seg(I).StartPoint.FKP - PBC
                        End If
                    End If
                End If
                ' DCC takes its sign from comparing the bearing end-to-start with the bearing
                ' data-point-to-foot. Negative means left, as documented above.
                Az1 = Math.Atan2(StartY - EndY, StartX - EndX)
                Az2 = Math.Atan2(Results(I).Y - DataPointY, Results(I).X - DataPointX)
                If EMath.AngleFit2pi(Az2 - Az1, False) > 0.0R Then
                    Results(I).DCC = -TSC
                Else
                    Results(I).DCC = TSC
                End If

            ElseIf Not Seg(I).IsLine Then

                StartX = Seg(I).StartPoint.X
                StartY = Seg(I).StartPoint.Y
                EndX = Seg(I).EndPoint.X
                EndY = Seg(I).EndPoint.Y
                CenterX = Seg(I).CenterPoint.X
                CenterY = Seg(I).CenterPoint.Y
                ' oSB, SA and PointSB are the directions from the arc centre to the start, the end
                ' and the data point.
                oSB = Math.Atan2(StartY - CenterY, StartX - CenterX)
                SA = Math.Atan2(EndY - CenterY, EndX - CenterX)
                PointSB = Math.Atan2(DataPointY - CenterY, DataPointX - CenterX)

                '' dimostrazioni di presenza dell'angolo sull'arco
                TsaCC = EMath.AngleFit2pi(SA - oSB, False)
                TsbTsa = EMath.AngleFit2pi(PointSB - oSB, False)
                SBD = EMath.AngleFit2pi(PointSB - SA, False)
                ' This is the additive test used for lines, applied to angles about the centre.
                ' The data point is within the sweep when its angles to start and end add up to
                ' the sweep: start 0, end 1.0 and point 0.4 give 0.4 + 0.6 = 1.0.
                SBCST = Math.Abs(Math.Abs(TsaCC) - (Math.Abs(TsbTsa) + Math.Abs(SBD)))
                ' Within the sweep, the foot lies on the circle along PointSB. Its chainage is
                ' start FKP plus R times the angle from the start, so radius 200 and 0.25 rad add
                ' 50.
                If SBCST < AngleTolerance Then
                    'point within the arc 
                    'raggio dal centro al punto BX
                    RightLeft = Seg(I).Radious

                    'Calcola le coordinate del BX
                    If Not Seg(I).IsBendLeft Then
                        Dim polarBX As Point3D
                        polarBX = EMath.RangeBearing(CenterX, CenterY, -RightLeft, PointSB + Math.PI, True)
                        Results(I).X = polarBX.X
                        Results(I).Y = polarBX.Y
                    Else
                        Dim polarBX As Point3D
                        polarBX = EMath.RangeBearing(CenterX, CenterY, RightLeft, PointSB, True)
                        Results(I).X = polarBX.X
                        Results(I).Y = polarBX.Y
                    End If
                    'fissare il KP del BX, Il KP del BX = KP first arc (StartX-BX) + KP dell'angolo
                    Results(I).KP = Seg(I).StartPoint.FKP + RightLeft * Math.Abs(TsbTsa)

                    'vedere se il punto è Right Or Left dell'arco 
                    Results(I).DCC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)
                    PointCX = EMath.Distance(CenterX, CenterY, DataPointX, DataPointY)
                    ' A left bend has its centre on the left, so a point closer to the centre than
                    ' R gets a negative DCC. For a right bend, a point farther than R does.
                    If Seg(I).IsBendLeft Then
                        If PointCX < RightLeft Then
                            Results(I).DCC = -Results(I).DCC
                        End If
                    Else
                        If PointCX > RightLeft Then
                            Results(I).DCC = -Results(I).DCC
                        End If
                    End If
                    Results(I).OnSegment = PointPosition.Between
                ElseIf TsbTsa <= 0 And SBD <= 0 Then

                    ' Outside the sweep, the bend direction decides which end the point lies
                    ' beyond. Only the first segment (before its start) and the last (after its
                    ' end) produce a candidate; other arcs leave the point to their neighbours.
                    If Seg(I).IsBendLeft Then
                        'Before the START of this Cord Arc Segment
                        Results(I).OnSegment = PointPosition.Before

                        ' A point before the start of the first segment is projected onto the
                        ' start tangent. The tangent is given by a second point 1000 away, a
                        ' distance that only fixes the line's direction.
                        If I = 0 Then

                            'The point is before the start of a Bend Left, because is the 
                            'first segment must find his 90 degree tangent Line
                            'Find the segments Az of the extrapolated line

                            TangentPoint = EMath.RangeBearing(StartX, StartY, 1000.0R, EMath.AngleFit2pi(oSB - Math.PI / 2.0R, True), True)
                            SBC = Math.Atan2(StartY - TangentPoint.Y, StartX - TangentPoint.X)
                            PointCX = Math.Atan2(DataPointY - TangentPoint.Y, DataPointX - TangentPoint.X)
                            SBD = EMath.AngleFit2pi(PointCX - SBC, False)
                            AreaResult = ((StartY - TangentPoint.Y) * (DataPointX - TangentPoint.X) - (StartX - TangentPoint.X) * (DataPointY - TangentPoint.Y)) / ((StartY - TangentPoint.Y) ^ 2 + (StartX - TangentPoint.X) ^ 2)
                            Results(I).X = DataPointX - AreaResult * (StartY - TangentPoint.Y)
                            Results(I).Y = DataPointY + AreaResult * (StartX - TangentPoint.X)
                            ' Chainage before the start is negative: minus the distance from the
                            ' start to the foot.
                            Results(I).KP = -EMath.Distance(StartX, StartY, Results(I).X, Results(I).Y)
                            Results(I).DCC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)
                            If SBD > 0 Then Results(I).DCC = -Results(I).DCC
                            Results(I).OnSegment = PointPosition.Between
                        End If

                    Else
                        'After the END of this Cord Arc Segment
                        Results(I).OnSegment = PointPosition.After
                        ' A point past the end of the last segment is projected onto the end
                        ' tangent, built the same way.
                        If I = Me.SegmentCount - 1 Then
                            'Point on the line perpendicular to the last point of a 
                            'RIGHT Bend, the projections of this point falls within this segment

                            TangentPoint = EMath.RangeBearing(EndX, EndY, 1000.0R, EMath.AngleFit2pi(SA - Math.PI / 2.0R, True), True)
                            SBC = Math.Atan2(TangentPoint.Y - EndY, TangentPoint.X - EndX)
                            PointCX = Math.Atan2(DataPointY - EndY, DataPointX - EndX)
                            SBD = EMath.AngleFit2pi(PointCX - SBC, False)
                            AreaResult = ((TangentPoint.Y - EndY) * (DataPointX - EndX) - (TangentPoint.X - EndX) * (DataPointY - EndY)) / ((TangentPoint.Y - EndY) ^ 2 + (TangentPoint.X - EndX) ^ 2)
                            Results(I).X = DataPointX - AreaResult * (TangentPoint.Y - EndY)
                            Results(I).Y = DataPointY + AreaResult * (TangentPoint.X - EndX)
                            Results(I).KP = Seg(I).EndPoint.FKP + EMath.Distance(EndX, EndY, Results(I).X, Results(I).Y)
                            Results(I).DCC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)
                            If SBD > 0 Then Results(I).DCC = -Results(I).DCC
                            Results(I).OnSegment = PointPosition.Between

                        End If
                    End If

                ElseIf TsbTsa >= 0 And SBD >= 0 Then
                    If Seg(I).IsBendLeft Then
                        'After the END of this Cord Arc Segment
                        Results(I).OnSegment = PointPosition.After
                        If I = Me.SegmentCount - 1 Then
                            'Point on the line perpendicular to the last point of a 
                            'LEFT Bend, the projections of this point falls within this segment
                            TangentPoint = EMath.RangeBearing(EndX, EndY, 1000.0R, EMath.AngleFit2pi(SA + Math.PI / 2.0R, True), True)
                            SBC = Math.Atan2(TangentPoint.Y - EndY, TangentPoint.X - EndX)
                            PointCX = Math.Atan2(DataPointY - EndY, DataPointX - EndX)
                            SBD = EMath.AngleFit2pi(PointCX - SBC, False)
                            AreaResult = ((TangentPoint.Y - EndY) * (DataPointX - EndX) - (TangentPoint.X - EndX) * (DataPointY - EndY)) / ((TangentPoint.Y - EndY) ^ 2 + (TangentPoint.X - EndX) ^ 2)
                            Results(I).X = DataPointX - AreaResult * (TangentPoint.Y - EndY)
                            Results(I).Y = DataPointY + AreaResult * (TangentPoint.X - EndX)
                            Results(I).KP = Seg(I).EndPoint.FKP + EMath.Distance(EndX, EndY, Results(I).X, Results(I).Y)
                            Results(I).DCC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)

                            If SBD > 0 Then Results(I).DCC = -Results(I).DCC
                            Results(I).OnSegment = PointPosition.Between
                        End If

                    Else
                        'Before the START of this Cord Arc Segment
                        Results(I).OnSegment = PointPosition.Before

                        If I = 0 Then

                            'The point is before the start of a Bend Right, because is the 
                            'first segment must find his 90 degree tangent Line
                            'Find the segments Az of the extrapolated line

                            TangentPoint = EMath.RangeBearing(StartX, StartY, 1000.0R, EMath.AngleFit2pi(oSB + Math.PI / 2.0R, True), True)
                            SBC = Math.Atan2(StartY - TangentPoint.Y, StartX - TangentPoint.X)
                            PointCX = Math.Atan2(DataPointY - TangentPoint.Y, DataPointX - TangentPoint.X)
                            SBD = EMath.AngleFit2pi(PointCX - SBC, False)
                            AreaResult = ((StartY - TangentPoint.Y) * (DataPointX - TangentPoint.X) - (StartX - TangentPoint.X) * (DataPointY - TangentPoint.Y)) / ((StartY - TangentPoint.Y) ^ 2 + (StartX - TangentPoint.X) ^ 2)
                            Results(I).X = DataPointX - AreaResult * (StartY - TangentPoint.Y)
                            Results(I).Y = DataPointY + AreaResult * (StartX - TangentPoint.X)
                            Results(I).KP = -EMath.Distance(StartX, StartY, Results(I).X, Results(I).Y)
                            Results(I).DCC = EMath.Distance(Results(I).X, Results(I).Y, DataPointX, DataPointY)
                            If SBD > 0 Then Results(I).DCC = -Results(I).DCC
                            Results(I).OnSegment = PointPosition.Between
                        End If

                    End If

                End If
            End If
        Next

        'Search the closest segment to the point
        ClosestDist = Double.PositiveInfinity
        ClosestSeg = -1
        For I = 0 To SegmentCount - 1
            ' Only Between candidates compete. The smallest absolute offset wins, and on a tie the
            ' lower segment index is kept.
            If Results(I).OnSegment = PointPosition.Between Then
                If ClosestDist > Math.Abs(Results(I).DCC) Then
                    ClosestDist = Math.Abs(Results(I).DCC)
                    ClosestSeg = I
                End If
            End If
        Next

        'Ritorna i valori del segmento a minima distanza
        If ClosestSeg > -1 Then

            ProjectedPointX = Results(ClosestSeg).X
            ProjectedPointY = Results(ClosestSeg).Y
            KP = Results(ClosestSeg).KP
            DCC = Results(ClosestSeg).DCC
        Else

            ' No segment gave a perpendicular foot, so the nearest vertex is used: the start of
            ' any segment or the end of the last one. DCC is then the plain distance, always zero
            ' or positive.
            ModDist = Double.PositiveInfinity
            For I = 0 To SegmentCount - 1
                SegDist = EMath.Distance(Seg(I).StartPoint.X, Seg(I).StartPoint.Y, DataPointX, DataPointY)
                If SegDist < ModDist Then
                    ModDist = SegDist
                    ClosestSeg = I
                End If
            Next
            SegDist = EMath.Distance(Seg(Me.SegmentCount - 1).EndPoint.X, Seg(Me.SegmentCount - 1).EndPoint.Y, DataPointX, DataPointY)
            If SegDist < ModDist Then
                ModDist = SegDist
                ' SegmentCount, one past the last index, marks the route end point.
                ClosestSeg = Me.SegmentCount
            End If
            If ClosestSeg = Me.SegmentCount Then
                ProjectedPointX = Seg(Me.SegmentCount - 1).EndPoint.X
                ProjectedPointY = Seg(Me.SegmentCount - 1).EndPoint.Y
                KP = Seg(Me.SegmentCount - 1).EndPoint.FKP
                DCC = ModDist
            Else
                ProjectedPointX = Seg(ClosestSeg).StartPoint.X
                ProjectedPointY = Seg(ClosestSeg).StartPoint.Y
                KP = Seg(ClosestSeg).StartPoint.FKP
                DCC = ModDist
            End If

        End If
        ' Always True, since the vertex search yields a result for any input point.
        Return True
    End Function
    ''' <summary>
    ''' Reverse the current loaded route
    ''' </summary>
    ''' <returns>True if successfull otherwise False</returns>
    Public Function ReverseRoute() As Boolean
        Dim I As Integer
        If IsLoaded Then
            Try
                ' The reversed segments are built in a separate array first, because copying in
                ' place would overwrite segments still to be read.
                Dim Reversed(SegmentCount - 1) As RouteSegment
                For I = 0 To SegmentCount - 1
                    ' Start and end swap, while centre and intersection points stay where they
                    ' are.
                    Reversed(I).StartPoint = Seg(SegmentCount - I - 1).EndPoint
                    Reversed(I).EndPoint = Seg(SegmentCount - I - 1).StartPoint
                    Reversed(I).CenterPoint = Seg(SegmentCount - I - 1).CenterPoint
                    Reversed(I).Ipoint = Seg(SegmentCount - I - 1).Ipoint
                    ' Chainage now runs from the old end, so each point's new FKP is its old RKP.
                    Reversed(I).StartPoint.FKP = Reversed(I).StartPoint.RKP
                    Reversed(I).EndPoint.FKP = Reversed(I).EndPoint.RKP
                    Reversed(I).CenterPoint.FKP = Reversed(I).CenterPoint.RKP
                    Reversed(I).Ipoint.FKP = Reversed(I).Ipoint.RKP
                    Reversed(I).Length = Seg(SegmentCount - I - 1).Length
                    Reversed(I).Radious = Seg(SegmentCount - I - 1).Radious
                    Reversed(I).IsLine = Seg(SegmentCount - I - 1).IsLine
                    ' Running an arc the other way turns a left bend into a right one. Lines carry
                    ' the flag too, but projection reads it only for arcs.
                    Reversed(I).IsBendLeft = Not Seg(SegmentCount - I - 1).IsBendLeft
                Next
                For I = 0 To SegmentCount - 1
                    Seg(I) = Reversed(I)
                Next
                Me.FillRevKP()
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function
    Public Function SaveToMemory(ByRef MemoryRoute As System.IO.MemoryStream) As Boolean
        Dim newline As String
        ' Numbers are written with '.' as decimal separator, as the constructors read them.
        Dim Provider As Globalization.NumberFormatInfo = Globalization.NumberFormatInfo.InvariantInfo
        ' The writer is flushed but not disposed, so MemoryRoute stays open, with its Position
        ' left after the last line written.
        Dim StWriter As New System.IO.StreamWriter(MemoryRoute)
        ' Returns False without writing when no route is loaded.
        If IsLoaded Then
            Dim IndexSeg As Integer
            Try
                ' The first point is written once, and each segment then adds its end point.
                newline = "P," & Seg(0).StartPoint.X.ToString("R", Provider) & "," & Seg(0).StartPoint.Y.ToString("R", Provider)
                StWriter.WriteLine(newline)
                For IndexSeg = 0 To Seg.Count - 1
                    If Seg(IndexSeg).IsLine Then
                        newline = "P," & Seg(IndexSeg).EndPoint.X.ToString("R", Provider) & "," & Seg(IndexSeg).EndPoint.Y.ToString("R", Provider)
                        StWriter.WriteLine(newline)
                    Else
                        newline = "A," & Seg(IndexSeg).Radious.ToString("R", Provider) & "," & If(Seg(IndexSeg).IsBendLeft, "LEFT", "RIGHT")
                        StWriter.WriteLine(newline)
                        newline = "P," & Seg(IndexSeg).EndPoint.X.ToString("R", Provider) & "," & Seg(IndexSeg).EndPoint.Y.ToString("R", Provider)
                        StWriter.WriteLine(newline)
                    End If
                Next
                StWriter.Flush()
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function
#End Region
End Class
