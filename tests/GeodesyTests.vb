''' <summary>
''' Checks the ellipsoid table lookup with its WGS 84 fallback, UTM zone set-up, and the
''' seven-parameter shift's rotations and their inversion against fixed numbers.
''' </summary>
Public Class GeodesyTests

    <Fact>
    Public Sub EpsgEllipsoidComesFromTheTableAndUnknownCodesGiveWgs84()
        Dim Hayford As New Ellipsoid(7022)
        Assert.Equal("International 1924", Hayford.Name)
        Assert.Equal(6378388.0, Hayford.SemiMayorAxis)
        Assert.Equal(297.0, Hayford.InvFlattening)
        ' 1234 is not in the table, so the constructor falls back to 7030, WGS 84.
        Dim Unknown As New Ellipsoid(1234)
        Assert.Equal(7030, Unknown.ID)
        Assert.Equal("WGS 84", Unknown.Name)
    End Sub

    <Fact>
    Public Sub UtmProjectionTakesZoneAndHemisphere()
        Dim Utm33S As Projection = Projection.SetUTM(33, False)
        Assert.Equal("U.T.M. Zone 33 South", Utm33S.Name)
        Assert.Equal(10000000.0, Utm33S.FalseNorthing)
        ' Zone 33's central meridian is 33·6 − 183 = 15°; zone 0 becomes 31, whose meridian 31·6 −
        ' 183 = 3° is also what a new Projection has.
        Assert.Equal(15.0, EMath.RadDeg(Utm33S.LongOrigin), 9)
        Assert.Equal(31, Projection.SetUTM(0, True).UTMzone)
        Assert.Equal(3.0, EMath.RadDeg(New Projection().LongOrigin), 9)
    End Sub

    <Fact>
    Public Sub SevenParameterShiftReadsRotationsInSecondsAndInverts()
        Dim OneSecond As Double = EMath.DegRad(1.0 / 3600.0)
        Dim Shift = DatumShift.SetConversion(-87, -98, -121, OneSecond, -2 * OneSecond, 0, 1.5, True, "ED50")
        Assert.Equal("PV7p", Shift.ShortMethod)
        Assert.Equal(1.0, Shift.RotationXsec, 9)
        Assert.Equal(-2.0, Shift.RotationYsec, 9)
        Dim Inverted = DatumShift.InvertRotations(Shift)
        ' InvertRotations turns the sign of each rotation and leaves translations, scale, method
        ' and datum name as they were.
        Assert.Equal(-OneSecond, Inverted.RotationXrad)
        Assert.Equal(2 * OneSecond, Inverted.RotationYrad)
        Assert.Equal(-87.0, Inverted.DeltaX)
        Assert.Equal(1.5, Inverted.ScaleFactorPPM)
        Assert.Equal("PV7p", Inverted.ShortMethod)
        Assert.Equal("ED50", Inverted.DatumName)
    End Sub

End Class
