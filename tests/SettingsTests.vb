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

        Assert.False(Loaded.LoadConfigXml(FileName))
    End Sub

    <Fact>
    Public Sub BusyAnimationComesBackToTheFirstStep()
        Dim Anim As New Class_BgwAnim(32)
        For i As Integer = 1 To 11
            Anim.NextStep()
        Next
        Assert.Equal(11, Anim.AnimStep)
        Anim.NextStep()
        Assert.Equal(0, Anim.AnimStep)
    End Sub

End Class
