''' <summary>
''' A route point with its forward (FKP) and reverse (RKP) chainage.
''' </summary>
Public Structure RoutePointInfo
    Dim X As Double
    Dim Y As Double
    Dim FKP As Double
    Dim RKP As Double
End Structure

''' <summary>
''' One segment of a route: a line, or an arc with its centre, radius and bend direction. Ipoint is
''' the meeting point of the end tangents of an arc, the midpoint of a line.
''' </summary>
Public Structure RouteSegment
    Dim StartPoint As RoutePointInfo
    Dim EndPoint As RoutePointInfo
    Dim CenterPoint As RoutePointInfo
    Dim Ipoint As RoutePointInfo
    Dim Length As Double
    Dim Radious As Double
    Dim IsLine As Boolean
    Dim IsBendLeft As Boolean
End Structure
