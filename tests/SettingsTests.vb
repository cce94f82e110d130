''' <summary>
''' Round-trips PlotSettings through an XML file and checks that a missing file gives False. It
''' steps the busy animation through its twelve positions, checked by reading pixel colours. It also
''' loads a colour table while another handle has the file open for reading.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub PlotSettingsRoundTripThroughXml()
        Dim FileName As String = NewTempPath(".xml")
        Dim Settings As New PlotSettings
        Settings.TrackSize = 7.5
        Settings.TrackFont.Align = PlotSettings.TextAlignement.CenterBottom
        Settings.LabelsStep = 3
        Settings.LabelsTimeEnabled = True
        Settings.SimbolsType = PlotSettings.PlotStyle.Cross
        Settings.AngleUseManual = True
        Settings.ColorTable(17) = Color.FromArgb(1, 2, 3)
        Assert.True(Settings.SaveConfigXml(FileName))

        Dim Loaded As New PlotSettings
        Assert.True(Loaded.LoadConfigXml(FileName))
        Assert.Equal(7.5, Loaded.TrackSize)
        Assert.Equal(PlotSettings.TextAlignement.CenterBottom, Loaded.TrackFont.Align)
        Assert.Equal(3, Loaded.LabelsStep)
        Assert.True(Loaded.LabelsTimeEnabled)
        Assert.Equal(PlotSettings.PlotStyle.Cross, Loaded.SimbolsType)
        Assert.True(Loaded.AngleUseManual)
        Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb(), Loaded.ColorTable(17).ToArgb())
        File.Delete(FileName)

        ' The file was deleted just above, so this load fails.
        Assert.False(Loaded.LoadConfigXml(FileName))
    End Sub

    ''' <summary>
    ''' On a ring of radius 40 about (50,50), each step's white dot is followed by a grey one, each dot
    ''' centred on its ring point.
    ''' </summary>
    <Fact>
    Public Sub BusyAnimationGoesRoundTheRingAndBackToTheFirstStep()
        Dim Anim As New Class_BgwAnim(100)
        ' AnimStep counts up by one per NextStep from 0; the twelfth call wraps it back to 0.
        For i As Integer = 1 To 11
            Anim.NextStep()
            If i = 4 Then
                Assert.Equal(230, CInt(Anim.AnimBitmap.GetPixel(85, 30).R))
                Assert.Equal(204, CInt(Anim.AnimBitmap.GetPixel(70, 15).R))
            ElseIf i = 10 Then
                Assert.Equal(230, CInt(Anim.AnimBitmap.GetPixel(15, 70).R))
                Assert.Equal(204, CInt(Anim.AnimBitmap.GetPixel(30, 85).R))
            End If
        Next
        Assert.Equal(11, Anim.AnimStep)
        Anim.NextStep()
        Assert.Equal(0, Anim.AnimStep)
    End Sub

    <Fact>
    Public Sub ColorTableLoadsFromAFileOpenElsewhere()
        Dim FileName As String = NewTempPath(".tbl")
        Dim Bytes(767) As Byte
        ' 768 bytes make 256 three-byte entries; the asserts find the first entry's first byte in
        ' slot 255, and byte 33, the first of the twelfth entry, in slot 10.
        Bytes(0) = 9 : Bytes(33) = 200
        File.WriteAllBytes(FileName, Bytes)
        Dim Colors() As Color = Nothing
        DgnFunctions.DefaultColorTable(Colors)
        ' LoadColorTable has to open the file while this reader holds it with FileShare.Read, so
        ' it can ask only for read access.
        Using Reader As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.True(DgnFunctions.LoadColorTable(FileName, Colors))
        End Using
        Assert.Equal(9, Colors(255).R)
        Assert.Equal(200, Colors(10).R)
        File.Delete(FileName)
    End Sub

End Class
