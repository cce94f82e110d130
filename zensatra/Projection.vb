''' <summary>
''' Class for set of projection/transformation parameters
''' </summary>
Public Class Projection

    ''' <summary>
    ''' Only the constructor and the shared Set factories assign these fields, and every property is
    ''' read-only. A Projection therefore keeps its values once returned.
    ''' </summary>
    Private iMethod As String
    Private iName As String
    Private iLatF As Double
    Private iLat1 As Double
    Private iLat2 As Double
    Private iLonF As Double
    Private iK0 As Double
    Private iXf As Double
    Private iYf As Double
    Private iUTMZone As Integer
    Private iHemisphere As Boolean

    '''<summary>Kind of projection/transformation method (UTM/TMerc/Merc/LCC1/LCC2)</summary>
    Public ReadOnly Property Method() As String
        Get
            Return iMethod
        End Get
    End Property

    '''<summary>LatOrigin in Radians</summary>
    Public ReadOnly Property LatOrigin() As Double
        Get
            Return iLatF
        End Get
    End Property

    '''<summary>LongOrigin in Radians</summary>
    Public ReadOnly Property LongOrigin() As Double
        Get
            Return iLonF
        End Get
    End Property

    '''<summary>First Parallel for LCC2 <BR/>Latitude in Radians</summary>
    Public ReadOnly Property FirstParallel() As Double
        Get
            Return iLat1
        End Get
    End Property

    '''<summary>Second Parallel for LCC2 <BR/>Latitude in Radians</summary>
    Public ReadOnly Property SecondParallel() As Double
        Get
            Return iLat2
        End Get
    End Property

    '''<summary>Scale factor at OriginLon</summary>
    Public ReadOnly Property OriginScale() As Double
        Get
            Return iK0
        End Get
    End Property

    '''<summary>FalseEasting in meters</summary>
    Public ReadOnly Property FalseEasting() As Double
        Get
            Return iXf
        End Get
    End Property

    '''<summary>FalseNorthing in meters</summary>
    Public ReadOnly Property FalseNorthing() As Double
        Get
            Return iYf
        End Get
    End Property

    '''<summary>For a UTM method : the related zone (1-60)</summary>
    Public ReadOnly Property UTMzone() As Integer
        Get
            Return iUTMZone
        End Get
    End Property

    '''<summary>For a UTM method : The hemisphere (TRUE for Northern part)</summary>
    Public ReadOnly Property IsNorthHemisphere() As Boolean
        Get
            Return iHemisphere
        End Get
    End Property

    '''<summary>Name of the projection/transformation method</summary>
    Public ReadOnly Property Name() As String
        Get
            Return iName
        End Get
    End Property

    ''' <summary>
    ''' The defaults describe UTM zone 31 North with scale 0.9996, false easting 500,000 m and false
    ''' northing 0. The Name is "nd".
    ''' </summary>
    Public Sub New()
        iMethod = "UTM"
        iUTMZone = 31
        iHemisphere = True
        iLonF = EMath.DegRad(3)
        iLatF = 0
        iLat1 = 0
        iLat2 = 0
        iK0 = 0.9996
        iXf = 500000
        iYf = 0
        iName = "nd"
    End Sub

    ''' <summary>
    ''' Create a Projection for UTM projection
    ''' </summary>
    ''' <param name="Zone">Zone number (1-60)</param>
    ''' <param name="IsNorthHemisphere">True for Northern part or False for Southern hemisphere</param>
    ''' <returns>Projection for UTM method</returns>
    Public Shared Function SetUTM(ByVal Zone As Integer, ByVal IsNorthHemisphere As Boolean) As Projection
        ' The constructor's defaults apply first. Each factory then assigns every field, so no
        ' default carries over.
        Dim EstUTM As New Projection
        With EstUTM
            .iMethod = "UTM"
            ' A zone outside 1-60 falls back to zone 31 without raising an error, so the meridian
            ' and the name both use 31.
            If Zone < 61 And Zone > 0 Then
                .iUTMZone = Zone
            Else
                .iUTMZone = 31
            End If
            .iHemisphere = IsNorthHemisphere
            ' Central meridian in degrees is 6 * zone - 183, then converted to radians. Zone 1
            ' gives -177, zone 31 gives 3 and zone 60 gives 177.
            .iLonF = EMath.DegRad((.iUTMZone - 1) * 6 - 180 + 3)
            .iLatF = 0
            .iLat1 = 0
            .iLat2 = 0
            .iK0 = 0.9996
            .iXf = 500000
            ' The southern default is set first and then overwritten for the north. South gives a
            ' false northing of 10,000,000 m and north gives 0.
            .iYf = 10000000   'Southern hemisphere
            If .iHemisphere Then .iYf = 0   'Northern hemisphere
            ' The name uses the zone after validation, for example "U.T.M. Zone 31 North".
            .iName = "U.T.M. Zone " & .iUTMZone & If(.iHemisphere, " North", " South")
        End With
        Return EstUTM
    End Function

    ''' <summary>
    ''' Create a Projection for a TransverseMercator projection (TMerc)
    ''' </summary>
    ''' <param name="LatOriginRad">Latitude of Origin (in Radians)</param>
    ''' <param name="LongOriginRad">Longitude of Origin (in Radians)</param>
    ''' <param name="OriginScale">Scale factor at OriginLon</param>
    ''' <param name="FalseEasting">False easting (in meters)</param>
    ''' <param name="FalseNorthing">False northing (in meters)</param>
    ''' <param name="Name">Name for Projection</param>
    ''' <returns>Projection for TMerc method</returns>
    Public Shared Function SetTMerc(ByVal LatOriginRad As Double, ByVal LongOriginRad As Double, ByVal OriginScale As Double, ByVal FalseEasting As Double, ByVal FalseNorthing As Double, ByVal Name As String) As Projection
        Dim EstTMerc As New Projection
        With EstTMerc
            .iMethod = "TMerc"
            ' The UTM zone containing the origin longitude comes from floor((degrees + 180) / 6) +
            ' 1. For 3 degrees, 183 / 6 = 30.5, which floors to 30, giving zone 31. A longitude of
            ' exactly 180 degrees gives 61.
            .iUTMZone = CInt(Int((EMath.RadDeg(LongOriginRad) + 180) / 6) + 1)
            ' For non-UTM methods the hemisphere is always True. Any southern offset must come
            ' from the caller's FalseNorthing.
            .iHemisphere = True
            .iLonF = LongOriginRad
            .iLatF = LatOriginRad
            ' With no standard parallels of its own, TMerc stores the origin latitude in both
            ' parallel fields so they are never left at the defaults.
            .iLat1 = .iLatF
            .iLat2 = .iLatF
            .iK0 = OriginScale
            .iXf = FalseEasting
            .iYf = FalseNorthing
            .iName = Name
        End With
        Return EstTMerc
    End Function

    ''' <summary>
    ''' Create a Projection for a Mercator projection (Merc)
    ''' </summary>
    ''' <param name="LongOriginRad">Longitude of Origin (in Radians)</param>
    ''' <param name="OriginScale">Scale factor at OriginLon</param>
    ''' <param name="FalseEasting">False easting (in meters)</param>
    ''' <param name="FalseNorthing">False northing (in meters)</param>
    ''' <param name="Name">Name for Projection</param>
    ''' <returns>Projection for Merc method</returns>
    Public Shared Function SetMerc(ByVal LongOriginRad As Double, ByVal OriginScale As Double, ByVal FalseEasting As Double, ByVal FalseNorthing As Double, ByVal Name As String) As Projection
        Dim EstMerc As New Projection
        With EstMerc
            .iMethod = "Merc"
            .iUTMZone = CInt(Int((EMath.RadDeg(LongOriginRad) + 180) / 6) + 1)
            .iHemisphere = True
            .iLonF = LongOriginRad
            ' Mercator takes no origin latitude, so the latitude and both parallels are always 0.
            .iLatF = 0
            .iLat1 = 0
            .iLat2 = 0
            .iK0 = OriginScale
            .iXf = FalseEasting
            .iYf = FalseNorthing
            .iName = Name
        End With
        Return EstMerc
    End Function

    ''' <summary>
    ''' Create a Projection for a Lambert conformal conic projection with 1 parallel (LCC1)
    ''' </summary>
    ''' <param name="LatOriginRad">Latitude of Origin (in Radians)</param>
    ''' <param name="LongOriginRad">Longitude of Origin (in Radians)</param>
    ''' <param name="OriginScale">Scale factor at OriginLon</param>
    ''' <param name="FalseEasting">False easting (in meters)</param>
    ''' <param name="FalseNorthing">False northing (in meters)</param>
    ''' <param name="Name">Name for Projection</param>
    ''' <returns>Projection for LCC1 method</returns>
    Public Shared Function SetLambertConical1parallel(ByVal LatOriginRad As Double, ByVal LongOriginRad As Double, ByVal OriginScale As Double, ByVal FalseEasting As Double, ByVal FalseNorthing As Double, ByVal Name As String) As Projection
        Dim EstLCC1 As New Projection
        With EstLCC1
            .iMethod = "LCC1"
            .iUTMZone = CInt(Int((EMath.RadDeg(LongOriginRad) + 180) / 6) + 1)
            .iHemisphere = True
            .iLonF = LongOriginRad
            .iLatF = LatOriginRad
            ' In the one-parallel form the standard parallel is the origin latitude, so both
            ' parallel fields repeat it.
            .iLat1 = .iLatF
            .iLat2 = .iLatF
            .iK0 = OriginScale
            .iXf = FalseEasting
            .iYf = FalseNorthing
            .iName = Name
        End With
        Return EstLCC1
    End Function

    ''' <summary>
    ''' Create a Projection for a Lambert conformal conic projection with 2 parallels (LCC2)
    ''' </summary>
    ''' <param name="LatOriginRad">Latitude of Origin (in Radians)</param>
    ''' <param name="LongOriginRad">Longitude of Origin (in Radians)</param>
    ''' <param name="FirstParallelRad">Latitude of the first standard parallel (in Radians)</param>
    ''' <param name="SecondParallelRad">Latitude of the second standard parallel (in Radians)</param>
    ''' <param name="FalseEasting">False easting (in meters)</param>
    ''' <param name="FalseNorthing">False northing (in meters)</param>
    ''' <param name="Name">Name for Projection</param>
    ''' <returns>Projection for LCC2 method</returns>
    Public Shared Function SetLambertConical2parallels(ByVal LatOriginRad As Double, ByVal LongOriginRad As Double, ByVal FirstParallelRad As Double, ByVal SecondParallelRad As Double, ByVal FalseEasting As Double, ByVal FalseNorthing As Double, ByVal Name As String) As Projection
        Dim EstLCC2 As New Projection
        With EstLCC2
            .iMethod = "LCC2"
            .iUTMZone = CInt(Int((EMath.RadDeg(LongOriginRad) + 180) / 6) + 1)
            .iHemisphere = True
            .iLonF = LongOriginRad
            .iLatF = LatOriginRad
            .iLat1 = FirstParallelRad
            .iLat2 = SecondParallelRad
            ' Two standard parallels fix the scale, so the origin scale is always 1 and is not a
            ' parameter.
            .iK0 = 1
            .iXf = FalseEasting
            .iYf = FalseNorthing
            .iName = Name
        End With
        Return EstLCC2
    End Function
End Class
