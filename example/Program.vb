''' <summary>
''' Opens the library's three CRS dialogs in turn and, after OK on all three, writes the chosen CRS
''' to the XML file named by the first argument. An existing file is loaded first.
''' </summary>
Module Program

    <STAThread>
    Sub Main(ByVal Args() As String)
        If Args.Length = 0 Then
            Console.WriteLine("Usage: Example.exe <crs.xml>")
            Return
        End If
        Dim FileName As String = Args(0)
        Dim Ellipsoid As New Ellipsoid
        Dim Projection As New Projection
        Dim Shift As New DatumShift
        If File.Exists(FileName) Then CrsFiles.LoadDatumX(FileName, Ellipsoid, Projection, Shift)

        Using Dialog As New frmEllipsoid(Ellipsoid)
            If Dialog.ShowDialog() <> DialogResult.OK Then Return
            Ellipsoid = Dialog.SelectedEllipsoid
        End Using
        Using Dialog As New frmProjection(Projection)
            If Dialog.ShowDialog() <> DialogResult.OK Then Return
            Projection = Dialog.SelectedProjection
        End Using
        Using Dialog As New frmConvParam(Shift)
            If Dialog.ShowDialog() <> DialogResult.OK Then Return
            Shift = Dialog.SelectedToWgs84
        End Using

        CrsFiles.SaveDatumX(FileName, Ellipsoid, Projection, Shift)
        Console.WriteLine(File.ReadAllText(FileName))
    End Sub

End Module
