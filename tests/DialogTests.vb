''' <summary>
''' Opens the library's dialogs for real (a display is needed) and acts on them once shown.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Act runs from the Shown event, inside ShowDialog's modal loop, so it sees the dialog filled
    ''' in; it has to close the dialog, for example by clicking OK, or ShowDialog doesn't return.
    ''' </summary>
    Private Shared Function ShowAndAct(Dialog As Form, Act As Action) As DialogResult
        AddHandler Dialog.Shown, Sub() Act()
        Return Dialog.ShowDialog()
    End Function

    <Fact>
    Public Sub EllipsoidDialogReturnsTheEntryChosenFromTheList()
        Dim Dialog As New frmEllipsoid(New Ellipsoid(7030))
        Dim Shown As String = Nothing
        Dim Result = ShowAndAct(Dialog, Sub()
                                            ' The list opens on the entry for the ellipsoid passed
                                            ' in, read here before anything is changed.
                                            Shown = Dialog.cbEllipsList.Text
                                            Dialog.cbEllipsList.SelectedIndex = Dialog.cbEllipsList.FindStringExact("[7022] International 1924")
                                            Dialog.OK_Button.PerformClick()
                                        End Sub)
        Assert.Equal(DialogResult.OK, Result)
        Assert.Equal("[7030] WGS 84", Shown)
        Assert.Equal(7022, Dialog.SelectedEllipsoid.ID)
    End Sub

    <Fact>
    Public Sub EllipsoidDialogStaysOpenUntilItsEntryCanBeUsed()
        Dim Dialog As New frmEllipsoid(New Ellipsoid(9999, "Local", 6378000, 298))
        Dim Rejected As New List(Of DialogResult)
        Dim Result = ShowAndAct(Dialog, Sub()
                                            ' An empty axis leaves the custom entry unusable, so
                                            ' OK keeps DialogResult at None and the dialog stays
                                            ' open.
                                            Dialog.TbAxis.Text = ""
                                            Dialog.OK_Button.PerformClick()
                                            Rejected.Add(Dialog.DialogResult)
                                            ' Switching to the standard list alone still leaves OK
                                            ' refused.
                                            Dialog.rbStandard.Checked = True
                                            Dialog.OK_Button.PerformClick()
                                            Rejected.Add(Dialog.DialogResult)
                                            ' Once a listed ellipsoid is picked, OK closes the
                                            ' dialog with that entry.
                                            Dialog.cbEllipsList.SelectedIndex = Dialog.cbEllipsList.FindStringExact("[7022] International 1924")
                                            Dialog.OK_Button.PerformClick()
                                        End Sub)
        Assert.Equal(New DialogResult() {DialogResult.None, DialogResult.None}, Rejected.ToArray())
        Assert.Equal(DialogResult.OK, Result)
        Assert.Equal(7022, Dialog.SelectedEllipsoid.ID)
    End Sub

    <Fact>
    Public Sub ProjectionDialogReturnsTheOtherHemisphere()
        Dim Dialog As New frmProjection(Projection.SetUTM(33, True))
        Dim Result = ShowAndAct(Dialog, Sub()
                                            ' btParam7 on a northern UTM zone gives the same zone
                                            ' in the south.
                                            Dialog.btParam7.PerformClick()
                                            Dialog.OK_Button.PerformClick()
                                        End Sub)
        Assert.Equal(DialogResult.OK, Result)
        Assert.Equal("U.T.M. Zone 33 South", Dialog.SelectedProjection.Name)
        Assert.False(Dialog.SelectedProjection.IsNorthHemisphere)
    End Sub

    <Fact>
    Public Sub ShiftDialogKeepsPositionVectorValues()
        Dim OneSecond As Double = EMath.DegRad(1.0 / 3600.0)
        Dim Dialog As New frmConvParam(DatumShift.SetConversion(-87, -98, -121, OneSecond, 0, 0, 1.5, True, "ED50"))
        Dim Result = ShowAndAct(Dialog, Sub()
                                            ' Focus moves from box to box as a user tabbing
                                            ' through would, so each edit is entered and left
                                            ' before OK is pressed.
                                            Dialog.tbDX.Focus()
                                            Dialog.tbDX.Text = "abc"
                                            Dialog.TbDatumName.Focus()
                                            Dialog.TbDatumName.Text = "ED50 Europe"
                                            Dialog.OK_Button.Focus()
                                            Dialog.OK_Button.PerformClick()
                                        End Sub)
        Assert.Equal(DialogResult.OK, Result)
        Dim Shift As DatumShift = Dialog.SelectedToWgs84
        Assert.Equal("PV7p", Shift.ShortMethod)
        Assert.Equal("ED50 Europe", Shift.DatumName)
        ' DeltaX is still -87, so the unparsable text abc doesn't replace the value.
        Assert.Equal(-87.0, Shift.DeltaX)
        Assert.Equal(-98.0, Shift.DeltaY)
        ' The one-second X rotation comes back through the dialog to six decimal places.
        Assert.Equal(1.0, Shift.RotationXsec, 6)
        Assert.Equal(1.5, Shift.ScaleFactorPPM)
    End Sub

End Class
