''' <summary>
''' Describe a general ellipsoid
''' </summary>
''' <remarks>Create a representation of an ellipsoid by his EPSG Id, or by the three fundamental parameters</remarks>
Public Class Ellipsoid
    ''' <summary>
    ''' Units are always "metre"; every constructor sets them the same way.
    ''' </summary>
    Dim EName As String
    Dim ESemiMayorAxis As Double
    Dim EInvFlattening As Double
    Dim EID As Integer
    Dim EUnits As String

    ReadOnly Property Name As String
        Get
            Return EName
        End Get
    End Property
    ReadOnly Property ID As Integer
        Get
            Return EID
        End Get
    End Property
    ReadOnly Property SemiMayorAxis As Double

        Get
            Return ESemiMayorAxis
        End Get
    End Property
    ReadOnly Property InvFlattening As Double
        Get
            Return EInvFlattening
        End Get
    End Property
    ReadOnly Property Unit As String
        Get
            Return EUnits
        End Get
    End Property
    ''' <summary>
    ''' Initializes a standard ellipsoid "WGS 84" (EPSG:7030) with his fundamental parameters
    ''' </summary>
    Public Sub New()
        ' The flattening is 1/298.257223563, about 0.0033528.
        EID = 7030
        EInvFlattening = 298.257223563
        EName = "WGS 84"
        ESemiMayorAxis = 6378137.0
        EUnits = "metre"
    End Sub
    ''' <summary>
    ''' Initializes described ellipsoid by the EPSG id, if the EPSG is not present or if EPSG database is not loaded initialize "WGS 84" ellipsoid
    ''' </summary>
    ''' <param name="EpsgId">Integer, numeric code of the EPSG Id.</param>
    Public Sub New(EpsgId As Integer)
        Dim LastIndex, i As Integer
        Dim EllipsList(0) As Ellipsoid
        LastIndex = EPSGellipsoids.PopulateArray(EllipsList)
        ' 9999 marks "no match found"; a successful lookup overwrites it before the check below.
        Me.EID = 9999
        For i = 0 To LastIndex
            If EpsgId = EllipsList(i).ID Then
                EID = EllipsList(i).ID
                EInvFlattening = EllipsList(i).InvFlattening
                EName = EllipsList(i).Name
                ESemiMayorAxis = EllipsList(i).SemiMayorAxis
                EUnits = EllipsList(i).Unit
                Exit For
            End If
        Next
        ' If the code is not found, the same WGS 84 values as the parameterless constructor are
        ' used.
        If EID = 9999 Then
            EID = 7030
            EInvFlattening = 298.257223563
            EName = "WGS 84"
            ESemiMayorAxis = 6378137.0
            EUnits = "metre"
        End If
    End Sub
    ''' <summary>
    ''' Initializes a standard not specified ellipsoid by defining the 3 fundamental parameters
    ''' </summary>
    ''' <param name="ID">Integer, code of the Ellipsoid (could be the EPSG id but is not necessary EPSG code can be 1-32767)</param>
    ''' <param name="Name">String, name of the Ellipsoid</param>
    ''' <param name="SemiMayorAxis">Double, Semimajor axis (meter)</param>
    ''' <param name="InverseFlattening">Dobule, Inverse of flattening, flattening = 1/inverseflattening</param>
    ''' <remarks>Standard ellipsoid use metre as unit of semi-mayor axis</remarks>
    Public Sub New(ID As Integer, Name As String, SemiMayorAxis As Double, InverseFlattening As Double)
        ' Nothing here validates the values. An inverse flattening of zero leaves the flattening
        ' undefined, because flattening = 1/InverseFlattening.
        EID = ID
        EInvFlattening = InverseFlattening
        EName = Name
        ESemiMayorAxis = SemiMayorAxis
        EUnits = "metre"
    End Sub

End Class
