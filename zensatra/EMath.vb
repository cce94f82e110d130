''' <summary>
''' Plane geometry helpers. Angles are in radians; an angle is counter-clockwise from the X (east)
''' axis, a bearing clockwise from north.
''' </summary>
Public Module EMath

    Public Function DegRad(ByVal Degrees As Double) As Double
        Return Degrees * Math.PI / 180.0R
    End Function

    Public Function RadDeg(ByVal Radians As Double) As Double
        Return Radians * 180.0R / Math.PI
    End Function

    Public Function ASin(ByVal Value As Double) As Double
        Return Math.Asin(Value)
    End Function

    ''' <summary>
    ''' Brings an angle into [0, 2π) when ZeroTo2pi is True, into (−π, π] when it is False.
    ''' </summary>
    Public Function AngleFit2pi(ByVal Angle As Double, ByVal ZeroTo2pi As Boolean) As Double
        Dim Fit As Double = Math.IEEERemainder(Angle, 2.0R * Math.PI)
        If ZeroTo2pi And Fit < 0.0R Then Fit += 2.0R * Math.PI
        If Not ZeroTo2pi And Fit <= -Math.PI Then Fit += 2.0R * Math.PI
        Return Fit
    End Function

    ''' <summary>
    ''' Turns a bearing, clockwise from north, into an angle counter-clockwise from the X axis.
    ''' </summary>
    Public Function BearingToAngle(ByVal Bearing As Double) As Double
        Return AngleFit2pi(Math.PI / 2.0R - Bearing, True)
    End Function

    ''' <summary>
    ''' Direction from point 1 to point 2, counter-clockwise from the X axis, in [0, 2π).
    ''' </summary>
    Public Function CalcHeading(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return AngleFit2pi(Math.Atan2(Y2 - Y1, X2 - X1), True)
    End Function

    ''' <summary>
    ''' The point at Range from (X, Y) in the direction Angle, in radians when IsRadians is True,
    ''' in degrees otherwise.
    ''' </summary>
    Public Function RangeBearing(ByVal X As Double, ByVal Y As Double, ByVal Range As Double, ByVal Angle As Double, ByVal IsRadians As Boolean) As Point3D
        If Not IsRadians Then Angle = DegRad(Angle)
        Dim Result As Point3D
        Result.X = X + Range * Math.Cos(Angle)
        Result.Y = Y + Range * Math.Sin(Angle)
        Return Result
    End Function

    Public Function Distance(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
    End Function

    ''' <summary>
    ''' Plan distance, or the distance in space when With3D is True.
    ''' </summary>
    Public Function Distance(ByVal P1 As Point3D, ByVal P2 As Point3D, ByVal With3D As Boolean) As Double
        Dim PlanDist As Double = Distance(P1.X, P1.Y, P2.X, P2.Y)
        If Not With3D Then Return PlanDist
        Return Math.Sqrt(PlanDist ^ 2 + (P2.Z - P1.Z) ^ 2)
    End Function

End Module
