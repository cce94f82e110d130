''' <summary>
''' Class that stores in a structure the coordinate transformation (datum change) parameters
''' </summary>
''' <remarks>
''' There are 3 methods defined ("GC", "PV7p" or "CF7p" and "MB10p")<br/>
''' "GC" means Geocentric coordinates and this is a simple translation<br/>
''' "PV7p" means Position Vector Transformation and this is a 7 parameters shift (3 translations, 3 rotations and scale factor) for user in UK<br/>
''' "CF7p" means Coordinate Frame Rotation and this is a 7 parameters shift (3 translations, 3 rotations and scale factor) for user in US<br/>
''' "MB10p" means Molodensky-Badekas Transformation this is 10 parameters shift (3 translations, 3 rotations, scale factor and rotation point)<br/>
''' The last parameter is the datum name this is intended to indicate the datum name from or where is sso this transformation
''' </remarks>
Public Class DatumShift
    ''' <summary>
    ''' Rotations are held in radians and the scale in ppm exactly as passed in; the rotation point
    ''' stays zero unless the 10-parameter overload sets it.
    ''' </summary>
    Dim dX, dY, dZ, dS, Xp, Yp, Zp, rX, rY, rZ As Double
    Dim ConvMethod As String
    Dim intName As String
    ReadOnly Property DeltaX As Double
        Get
            Return Me.dX
        End Get
    End Property
    ReadOnly Property DeltaY As Double
        Get
            Return Me.dY
        End Get
    End Property
    ReadOnly Property DeltaZ As Double
        Get
            Return Me.dZ
        End Get
    End Property
    ReadOnly Property RotationXrad As Double
        Get
            Return Me.rX
        End Get
    End Property
    ReadOnly Property RotationYrad As Double
        Get
            Return Me.rY
        End Get
    End Property
    ReadOnly Property RotationZrad As Double
        Get
            Return Me.rZ
        End Get
    End Property
    ReadOnly Property RotationXsec As Double
        Get
            ' The factor 3600 takes degrees to arc-seconds, so one degree reads back as 3600
            ' seconds.
            Return EMath.RadDeg(Me.rX) * 3600
        End Get
    End Property
    ReadOnly Property RotationYsec As Double
        Get
            Return EMath.RadDeg(Me.rY) * 3600
        End Get
    End Property
    ReadOnly Property RotationZsec As Double
        Get
            Return EMath.RadDeg(Me.rZ) * 3600
        End Get
    End Property
    ReadOnly Property ScaleFactorPPM As Double
        Get
            ' Returned as stored, in ppm and not as a ratio; a value of 2.5 means a scale of 1 +
            ' 2.5/1000000 = 1.0000025.
            Return Me.dS
        End Get
    End Property

    ReadOnly Property RotationPointX As Double
        Get
            Return Me.Xp
        End Get
    End Property
    ReadOnly Property RotationPointY As Double
        Get
            Return Me.Yp
        End Get
    End Property
    ReadOnly Property RotationPointZ As Double
        Get
            Return Me.Zp
        End Get
    End Property
    ReadOnly Property Method As String
        Get
            ' The stored code for the translation is "GC3p", not "GC". Any code not listed falls
            ' back to the translation text, so this never returns an empty string; ShortMethod
            ' gives the raw code.
            Select Case Me.ConvMethod
                Case "GC3p"
                    Return "Geocentric Translation (3 parameters)"
                Case "PV7p"
                    Return "Position Vector Transformation (7 parameters UK)"
                Case "CF7p"
                    Return "Coordinate Frame Rotation (7 parameters US)"
                Case "MB10p"
                    Return "Molodensky-Badekas Transformation (10 parameters)"
                Case Else
                    Return "Geocentric Translation (3 parameters)"
            End Select
        End Get
    End Property
    ReadOnly Property ShortMethod As String
        Get
            Return Me.ConvMethod
        End Get
    End Property
    ReadOnly Property DatumName As String
        Get
            Return Me.intName
        End Get
    End Property
    ''' <summary>
    ''' Initializes the shift parameters with null values and geocentric convertion methods (nothing is changed)
    ''' </summary>
    ''' 
    Public Sub New()
        ' With every parameter zero and the name "nd", a default instance applies no shift at all.
        Me.ConvMethod = "GC3p"
        Me.dX = 0
        Me.dY = 0
        Me.dZ = 0
        Me.rX = 0
        Me.rY = 0
        Me.rZ = 0
        Me.dS = 0
        Me.Xp = 0
        Me.Yp = 0
        Me.Zp = 0
        Me.intName = "nd"
    End Sub
    ''' <summary>
    ''' Initializes a shift with a geocentric translation (3 parameters)
    ''' </summary>
    ''' <param name="DeltaX">X translation parameter</param>
    ''' <param name="DeltaY">Y translation parameter</param>
    ''' <param name="DeltaZ">Z translation parameter</param>
    ''' <param name="DatumName">Name of the datum that describe this transformation</param>
    ''' <remarks>If the name of the datum is set to "nd" all the shift will be null, it can be used to describe a transformation<br/>
    ''' from different ellipsoids but with the same datum</remarks>
    Public Shared Function SetConversion(DeltaX As Double, DeltaY As Double, DeltaZ As Double, DatumName As String) As DatumShift
        Dim DshTmp As New DatumShift
        ' Rotations, scale and rotation point are zeroed so that only the three translations take
        ' part.
        DshTmp.ConvMethod = "GC3p"
        DshTmp.dX = DeltaX
        DshTmp.dY = DeltaY
        DshTmp.dZ = DeltaZ
        DshTmp.rX = 0
        DshTmp.rY = 0
        DshTmp.rZ = 0
        DshTmp.dS = 0
        DshTmp.Xp = 0
        DshTmp.Yp = 0
        DshTmp.Zp = 0
        DshTmp.intName = DatumName
        Return DshTmp
    End Function
    ''' <summary>
    ''' Initializes a shift with a full position vector or coordinate frame transformation (7 parameters)
    ''' </summary>
    ''' <param name="DeltaX">X translation parameter</param>
    ''' <param name="DeltaY">Y translation parameter</param>
    ''' <param name="DeltaZ">Z translation parameter</param>
    ''' <param name="RotX">X rotation parameter (in radiants)</param>
    ''' <param name="RotY">Y rotation parameter (in radiants)</param>
    ''' <param name="RotZ">Z rotation parameter (in radiants)</param>
    ''' <param name="ScalePPM">Scale factor (in ppm, 1ppm = 1/1 000 000)</param>
    ''' <param name="IsPositionVector">True if Position vector transformation (7p UK) it will be used sign as given, false if Coordinate frame rotation (7p US) sign will be changed</param>
    ''' <param name="DatumName">Name of the datum that describe this transformation</param>
    ''' <remarks>If the name of the datum is set to "nd" all the shift will be null, it can be used to describe a transformation<br/>
    ''' from different ellipsoids but with the same datum</remarks>
    Public Shared Function SetConversion(DeltaX As Double, DeltaY As Double, DeltaZ As Double, RotX As Double, RotY As Double, RotZ As Double, ScalePPM As Double, IsPositionVector As Boolean, DatumName As String) As DatumShift
        Dim DshTmp As New DatumShift
        ' The flag only selects the method code; the rotation values below are stored with the
        ' sign the caller gave.
        If IsPositionVector = True Then
            DshTmp.ConvMethod = "PV7p"
        Else
            DshTmp.ConvMethod = "CF7p"
        End If
        DshTmp.dX = DeltaX
        DshTmp.dY = DeltaY
        DshTmp.dZ = DeltaZ
        DshTmp.rX = RotX
        DshTmp.rY = RotY
        DshTmp.rZ = RotZ
        DshTmp.dS = ScalePPM
        DshTmp.Xp = 0
        DshTmp.Yp = 0
        DshTmp.Zp = 0
        DshTmp.intName = DatumName
        Return DshTmp
    End Function
    ''' <summary>
    ''' Initializes a shift with a Molodensky-Badekas transformation (10 parameters)
    ''' </summary>
    ''' <param name="DeltaX">X translation parameter</param>
    ''' <param name="DeltaY">Y translation parameter</param>
    ''' <param name="DeltaZ">Z translation parameter</param>
    ''' <param name="RotX">X rotation parameter (in radiants)</param>
    ''' <param name="RotY">Y rotation parameter (in radiants)</param>
    ''' <param name="RotZ">Z rotation parameter (in radiants)</param>
    ''' <param name="ScalePPM">Scale factor (in ppm, 1ppm = 1/1 000 000)</param>
    ''' <param name="RpointX">X coordinate of the rotation point</param>
    ''' <param name="RpointY">Y coordinate of the rotation point</param>
    ''' <param name="RpointZ">Z coordinate of the rotation point</param>
    ''' <param name="DatumName">Name of the datum that describe this transformation</param>
    ''' <remarks>If the name of the datum is set to "nd" all the shift will be null, it can be used to describe a transformation<br/>
    ''' from different ellipsoids but with the same datum</remarks>
    Public Shared Function SetConversion(DeltaX As Double, DeltaY As Double, DeltaZ As Double, RotX As Double, RotY As Double, RotZ As Double, ScalePPM As Double, RpointX As Double, RpointY As Double, RpointZ As Double, DatumName As String) As DatumShift
        Dim DshTmp As New DatumShift
        ' This is the only overload that fills the rotation point; the other ones leave it at
        ' zero.
        DshTmp.ConvMethod = "MB10p"
        DshTmp.dX = DeltaX
        DshTmp.dY = DeltaY
        DshTmp.dZ = DeltaZ
        DshTmp.rX = RotX
        DshTmp.rY = RotY
        DshTmp.rZ = RotZ
        DshTmp.dS = ScalePPM
        DshTmp.Xp = RpointX
        DshTmp.Yp = RpointY
        DshTmp.Zp = RpointZ
        DshTmp.intName = DatumName
        Return DshTmp
    End Function
    ''' <summary>
    ''' Change the sign of rotation parameters
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>It may be needed to change the sign of rotations if you are transforming from 
    ''' I version of International datum to a O version</remarks>
    Public Shared Function InvertRotations(Original As DatumShift) As DatumShift
        ' The result is a copy, so Original is not modified; only the rotations change sign, so a
        ' rotation of 2e-6 rad becomes -2e-6 rad.
        Dim DshTmp As DatumShift = CType(Original.MemberwiseClone(), DatumShift)
        DshTmp.rX = -Original.rX
        DshTmp.rY = -Original.rY
        DshTmp.rZ = -Original.rZ
        Return DshTmp
    End Function

End Class
