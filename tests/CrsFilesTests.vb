''' <summary>
''' Saves one ellipsoid, projection and datum shift in each of three file formats (label text, XML
''' and ESRI .prj), loads them back into variables reset to Nothing, and checks the fields that must
''' survive. Rotations go in as radians through OneSecond and come out in arc seconds through the
''' Rotation...sec properties. Each test ends by overwriting its file with content the loader must
''' refuse and checking that the load returns False.
''' </summary>
Public Class CrsFilesTests

    ''' <summary>
    ''' One arc second in radians, so a rotation of OneSecond reads back as 1.0 from RotationXsec.
    ''' </summary>
    Private Shared ReadOnly OneSecond As Double = EMath.DegRad(1.0 / 3600.0)

    <Fact>
    Public Sub TextFileKeepsUtmAndMolodenskyShift()
        Dim FileName As String = NewTempPath(".txt")
        ' The overload with three more values after the scale, plus a name, gives method MB10p;
        ' its second extra value is what RotationPointY returns.
        Dim Shift = DatumShift.SetConversion(1, 2, 3, OneSecond, 0, 0, 4, 100, 200, 300, "nd")
        Assert.True(CrsFiles.SaveDatum(FileName, New Ellipsoid(7022), Projection.SetUTM(33, False), Shift))
        Dim Ell As Ellipsoid = Nothing, Proj As Projection = Nothing, Conv As DatumShift = Nothing
        Assert.True(CrsFiles.LoadDatum(FileName, Ell, Proj, Conv))
        ' SetUTM with False gives the southern zone, and the name survives the text file.
        Assert.Equal("U.T.M. Zone 33 South", Proj.Name)
        Assert.Equal(6378388.0, Ell.SemiMayorAxis)
        Assert.Equal("MB10p", Conv.ShortMethod)
        Assert.Equal(1.0, Conv.RotationXsec, 9)
        Assert.Equal(200.0, Conv.RotationPointY)

        ' A line whose label the text loader doesn't know makes the whole load fail.
        File.WriteAllText(FileName, "Unknown Label: 1")
        Assert.False(CrsFiles.LoadDatum(FileName, Ell, Proj, Conv))
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub XmlFileKeepsTransverseMercatorAndPositionVectorShift()
        Dim FileName As String = NewTempPath(".xml")
        Dim TMerc = Projection.SetTMerc(EMath.DegRad(45), EMath.DegRad(9), 0.9996, 1500000, 100, "Monte Mario")
        ' The overload ending in True and a name gives method PV7p.
        Dim Shift = DatumShift.SetConversion(-87, -98, -121, OneSecond, -2 * OneSecond, 0, 1.5, True, "ED50")
        Assert.True(CrsFiles.SaveDatumX(FileName, New Ellipsoid(7022), TMerc, Shift))
        Dim Ell As Ellipsoid = Nothing, Proj As Projection = Nothing, Conv As DatumShift = Nothing
        Assert.True(CrsFiles.LoadDatumX(FileName, Ell, Proj, Conv))
        Assert.Equal("TMerc", Proj.Method)
        Assert.Equal("Monte Mario", Proj.Name)
        Assert.Equal(45.0, EMath.RadDeg(Proj.LatOrigin), 9)
        Assert.Equal(9.0, EMath.RadDeg(Proj.LongOrigin), 9)
        Assert.Equal(0.9996, Proj.OriginScale)
        Assert.Equal(1500000.0, Proj.FalseEasting)
        Assert.Equal(100.0, Proj.FalseNorthing)
        Assert.Equal("PV7p", Conv.ShortMethod)
        Assert.Equal("ED50", Conv.DatumName)
        Assert.Equal(-121.0, Conv.DeltaZ)
        Assert.Equal(-2.0, Conv.RotationYsec, 9)
        Assert.Equal(1.5, Conv.ScaleFactorPPM)

        ' An XML file holding only an ellipsoid code is refused.
        File.WriteAllText(FileName, "<CRS><ellipsoid><code>7030</code></ellipsoid></CRS>")
        Assert.False(CrsFiles.LoadDatumX(FileName, Ell, Proj, Conv))
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub EsriPrjKeepsLambertTwoParallelsAndTowgs84()
        Dim FileName As String = NewTempPath(".prj")
        Dim Lcc2 = Projection.SetLambertConical2parallels(EMath.DegRad(40), EMath.DegRad(-96), EMath.DegRad(33), EMath.DegRad(45), 1000000, 0, "USA_Lambert")
        Dim Shift = DatumShift.SetConversion(10, 20, 30, OneSecond, 0, 3 * OneSecond, 0.5, True, "D_Test")
        Assert.True(CrsFiles.SaveEsriPrj(FileName, New Ellipsoid(7019), Lcc2, Shift))
        Dim Ell As Ellipsoid = Nothing, Proj As Projection = Nothing, Conv As DatumShift = Nothing
        ' Loading under German culture, where the decimal separator is a comma, checks that the
        ' .prj numbers don't depend on the thread's culture.
        WithCulture("de-DE", Sub() Assert.True(CrsFiles.LoadEsriPrj(FileName, Ell, Proj, Conv)))
        Assert.Equal("LCC2", Proj.Method)
        Assert.Equal("USA_Lambert", Proj.Name)
        Assert.Equal(33.0, EMath.RadDeg(Proj.FirstParallel), 9)
        Assert.Equal(45.0, EMath.RadDeg(Proj.SecondParallel), 9)
        Assert.Equal(1000000.0, Proj.FalseEasting)
        Assert.Equal(20.0, Conv.DeltaY)
        Assert.Equal(3.0, Conv.RotationZsec, 9)
        Assert.Equal(0.5, Conv.ScaleFactorPPM)
        Assert.Equal("D_Test", Conv.DatumName)
        Assert.Equal(298.257222101, Ell.InvFlattening)

        ' With False instead of True, the X rotation of one second comes back from the .prj as -1,
        ' while the translation keeps its sign.
        Dim Frame = DatumShift.SetConversion(10, 20, 30, OneSecond, 0, 0, 0.5, False, "D_Frame")
        Assert.True(CrsFiles.SaveEsriPrj(FileName, New Ellipsoid(7019), Lcc2, Frame))
        Assert.True(CrsFiles.LoadEsriPrj(FileName, Ell, Proj, Conv))
        Assert.Equal(-1.0, Conv.RotationXsec, 9)
        Assert.Equal(10.0, Conv.DeltaX)

        ' The MBD shift is written without a TOWGS84 clause, so the loaded shift has zero
        ' translation yet still carries the datum name.
        Dim Badekas = DatumShift.SetConversion(1, 2, 3, 4 * OneSecond, 0, 0, 5, 4000000, 500000, 4900000, "MBD")
        Assert.True(CrsFiles.SaveEsriPrj(FileName, New Ellipsoid(7022), Projection.SetUTM(33, True), Badekas))
        Assert.DoesNotContain("TOWGS84", File.ReadAllText(FileName))
        Assert.True(CrsFiles.LoadEsriPrj(FileName, Ell, Proj, Conv))
        Assert.Equal(0.0, Conv.DeltaX)
        Assert.Equal("MBD", Conv.DatumName)

        ' A PROJCS whose projection is Albers_Conic_Equal_Area doesn't load.
        File.WriteAllText(FileName, "PROJCS[""Albers"",PROJECTION[""Albers_Conic_Equal_Area""]]")
        Assert.False(CrsFiles.LoadEsriPrj(FileName, Ell, Proj, Conv))
        File.Delete(FileName)
    End Sub

End Class
