''' <summary>
''' A dialog that lets the user view and edit one Projection, kept in ProjParam and handed back
''' through SelectedProjection. UpdateParam copies ProjParam into the method combo, the labels, the
''' text boxes and the hemisphere button, and shows only the fields the current method uses.
''' tbParam_LostFocus works the other way: it parses the boxes, rebuilds ProjParam through the
''' Projection.Set* method for the selected combo index, and then calls UpdateParam. Because each
''' edit round-trips through the text, stored values end up rounded to the precision shown. Both
''' methods use the same index order (Merc, TMerc, UTM, LCC1, LCC2 as 0 to 4) and must agree with
''' each other.
''' </summary>
Public Class frmProjection

    ''' <summary>
    ''' Starts from UTM zone 32 with True, which is the value this form passes to SetUTM for the
    ''' northern hemisphere.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ProjParam = Projection.SetUTM(32, True)
    End Sub

    ''' <summary>
    ''' Edits later reassign ProjParam with Set* results and never set members of the passed object
    ''' here.
    ''' </summary>
    Public Sub New(ByVal Projection As Projection)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ProjParam = Projection
    End Sub

    ''' <summary>
    ''' Holds the current projection; UpdateParam reads it, and the LostFocus and hemisphere
    ''' handlers overwrite it.
    ''' </summary>
    Private ProjParam As Projection

    ''' <summary>
    ''' This is not reset when the dialog is cancelled, so callers should check DialogResult before
    ''' using the value.
    ''' </summary>
    Public ReadOnly Property SelectedProjection() As Projection
        Get
            Return ProjParam
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the controls before the first display; setting the combo index inside UpdateParam may
    ''' also raise SelectedIndexChanged and so run tbParam_LostFocus once.
    ''' </summary>
    Private Sub frmProjection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UpdateParam()
    End Sub

    ''' <summary>
    ''' Rebuilds ProjParam from the text boxes whenever one of them loses focus or the method
    ''' changes. After a method change the boxes still hold the old method's values and are read by
    ''' position. For example, switching from UTM zone 32 to TMerc gives a latitude of origin of 32,
    ''' and the empty boxes give a longitude, scale factor and false offsets of 0.
    ''' </summary>
    Private Sub tbParam_LostFocus(sender As Object, e As EventArgs) Handles tbParam1.LostFocus, tbParam2.LostFocus, tbParam3.LostFocus, tbParam4.LostFocus, tbParam5.LostFocus, tbParam6.LostFocus, TbProjName.LostFocus, cbProjMethod.SelectedIndexChanged
        Dim ParamVal1 As Double
        ' CDbl follows the current culture; empty or unparsable text becomes 0 instead of raising
        ' an error, and all six boxes use the same fallback.
        Try
            ParamVal1 = CDbl(tbParam1.Text)
        Catch ex As Exception
            ParamVal1 = 0
        End Try
        Dim ParamVal2 As Double
        Try
            ParamVal2 = CDbl(tbParam2.Text)
        Catch ex As Exception
            ParamVal2 = 0
        End Try
        Dim ParamVal3 As Double
        Try
            ParamVal3 = CDbl(tbParam3.Text)
        Catch ex As Exception
            ParamVal3 = 0
        End Try
        Dim ParamVal4 As Double
        Try
            ParamVal4 = CDbl(tbParam4.Text)
        Catch ex As Exception
            ParamVal4 = 0
        End Try
        Dim ParamVal5 As Double
        Try
            ParamVal5 = CDbl(tbParam5.Text)
        Catch ex As Exception
            ParamVal5 = 0
        End Try
        Dim ParamVal6 As Double
        Try
            ParamVal6 = CDbl(tbParam6.Text)
        Catch ex As Exception
            ParamVal6 = 0
        End Try
        ' These indices must match UpdateParam's mapping. Angle boxes pass through EMath.DegRad,
        ' the counterpart of the RadDeg used for display, while scale and offsets pass
        ' unconverted. Any other index, such as -1, leaves ProjParam unchanged, and UpdateParam
        ' then overwrites whatever was typed.
        Select Case cbProjMethod.SelectedIndex
            Case 0
                ProjParam = Projection.SetMerc(EMath.DegRad(ParamVal1), ParamVal2, ParamVal3, ParamVal4, Me.TbProjName.Text)
            Case 1
                ProjParam = Projection.SetTMerc(EMath.DegRad(ParamVal1), EMath.DegRad(ParamVal2), ParamVal3, ParamVal4, ParamVal5, Me.TbProjName.Text)
            Case 2
                ' A zone of 0, which is also what unparsable text gives, is raised to 1, and so is
                ' one beyond the integer range.
                If ParamVal1 = 0 Or Math.Abs(ParamVal1) >= Integer.MaxValue Then
                    ParamVal1 = 1
                End If
                ' Only the caption "Northern Hemisphere" starts with N, so the button caption
                ' carries the hemisphere state. After a switch from another method the caption is
                ' empty, which gives the southern hemisphere.
                If Strings.Left(btParam7.Text, 1) = "N" Then
                    ' CInt rounds halves to even, so a zone text of 45.5 left over from a latitude
                    ' box becomes zone 46, and 44.5 becomes 44.
                    ProjParam = Projection.SetUTM(CInt(ParamVal1), True)
                Else
                    ProjParam = Projection.SetUTM(CInt(ParamVal1), False)
                End If
            Case 3
                ProjParam = Projection.SetLambertConical1parallel(EMath.DegRad(ParamVal1), EMath.DegRad(ParamVal2), ParamVal3, ParamVal4, ParamVal5, Me.TbProjName.Text)
            Case 4
                ProjParam = Projection.SetLambertConical2parallels(EMath.DegRad(ParamVal1), EMath.DegRad(ParamVal2), EMath.DegRad(ParamVal3), EMath.DegRad(ParamVal4), ParamVal5, ParamVal6, Me.TbProjName.Text)
        End Select
        ' Rewrites every box in its display format. If ProjParam.Method maps to the index just
        ' used, setting that index again raises no further SelectedIndexChanged.
        UpdateParam()
    End Sub

    ''' <summary>
    ''' Always returns True. Each case sets the text, visibility and enabled state for all seven
    ''' parameter slots, so no stale value from the previous method remains. The boxes are filled
    ''' before cbProjMethod.SelectedIndex is set because a changed index runs tbParam_LostFocus,
    ''' which reads those boxes back.
    ''' </summary>
    Public Function UpdateParam() As Boolean
        TbProjName.Text = ProjParam.Name
        Select Case ProjParam.Method
            Case "UTM"
                lblParam1.Text = "Zone:"
                lblParam2.Text = ""
                lblParam3.Text = ""
                lblParam4.Text = ""
                lblParam5.Text = ""
                lblParam6.Text = ""
                lblParam7.Text = "Hemisphere:"

                lblParam1.Visible = True
                lblParam2.Visible = False
                lblParam3.Visible = False
                lblParam4.Visible = False
                lblParam5.Visible = False
                lblParam6.Visible = False
                lblParam7.Visible = True

                ' Zone 7 is shown as 07, which CDbl reads back as 7.
                tbParam1.Text = Format(ProjParam.UTMzone, "00")
                tbParam2.Text = ""
                tbParam3.Text = ""
                tbParam4.Text = ""
                tbParam5.Text = ""
                tbParam6.Text = ""
                If ProjParam.IsNorthHemisphere Then btParam7.Text = "Northern Hemisphere" Else btParam7.Text = "Southern Hemisphere"

                tbParam1.Enabled = True
                tbParam2.Enabled = False
                tbParam3.Enabled = False
                tbParam4.Enabled = False
                tbParam5.Enabled = False
                tbParam6.Enabled = False
                btParam7.Enabled = True

                cbProjMethod.SelectedIndex = 2


            Case "TMerc"
                lblParam1.Text = "Latitude of Origin:"
                lblParam2.Text = "Longitude of Origin:"
                lblParam3.Text = "Scale Factor at Origin:"
                lblParam4.Text = "False Easting:"
                lblParam5.Text = "False Northing:"
                lblParam6.Text = ""
                lblParam7.Text = ""

                lblParam1.Visible = True
                lblParam2.Visible = True
                lblParam3.Visible = True
                lblParam4.Visible = True
                lblParam5.Visible = True
                lblParam6.Visible = False
                lblParam7.Visible = False

                ' Only the six decimals shown here survive the next rebuild from these boxes;
                ' false easting and northing keep three.
                tbParam1.Text = Format(EMath.RadDeg(ProjParam.LatOrigin), "00.000000")
                tbParam2.Text = Format(EMath.RadDeg(ProjParam.LongOrigin), "00.000000")
                tbParam3.Text = Format(ProjParam.OriginScale, "0.000000000")
                tbParam4.Text = Format(ProjParam.FalseEasting, "0.000")
                tbParam5.Text = Format(ProjParam.FalseNorthing, "0.000")
                tbParam6.Text = ""
                btParam7.Text = ""

                tbParam1.Enabled = True
                tbParam2.Enabled = True
                tbParam3.Enabled = True
                tbParam4.Enabled = True
                tbParam5.Enabled = True
                tbParam6.Enabled = False
                btParam7.Enabled = False

                cbProjMethod.SelectedIndex = 1


            Case "Merc"
                lblParam1.Text = "Longitude of Origin:"
                lblParam2.Text = "Scale Factor at Origin:"
                lblParam3.Text = "False Easting:"
                lblParam4.Text = "False Northing:"
                lblParam5.Text = ""
                lblParam6.Text = ""
                lblParam7.Text = ""

                lblParam1.Visible = True
                lblParam2.Visible = True
                lblParam3.Visible = True
                lblParam4.Visible = True
                lblParam5.Visible = False
                lblParam6.Visible = False
                lblParam7.Visible = False

                tbParam1.Text = Format(EMath.RadDeg(ProjParam.LongOrigin), "00.000000")
                tbParam2.Text = Format(ProjParam.OriginScale, "0.000000000")
                tbParam3.Text = Format(ProjParam.FalseEasting, "0.000")
                tbParam4.Text = Format(ProjParam.FalseNorthing, "0.000")
                tbParam5.Text = ""
                tbParam6.Text = ""
                btParam7.Text = ""

                tbParam1.Enabled = True
                tbParam2.Enabled = True
                tbParam3.Enabled = True
                tbParam4.Enabled = True
                tbParam5.Enabled = False
                tbParam6.Enabled = False
                btParam7.Enabled = False

                cbProjMethod.SelectedIndex = 0


            Case "LCC1"
                lblParam1.Text = "Latitude of Origin:"
                lblParam2.Text = "Longitude of Origin:"
                lblParam3.Text = "Scale Factor at Origin:"
                lblParam4.Text = "False Easting:"
                lblParam5.Text = "False Northing:"
                lblParam6.Text = ""
                lblParam7.Text = ""

                lblParam1.Visible = True
                lblParam2.Visible = True
                lblParam3.Visible = True
                lblParam4.Visible = True
                lblParam5.Visible = True
                lblParam6.Visible = False
                lblParam7.Visible = False

                tbParam1.Text = Format(EMath.RadDeg(ProjParam.LatOrigin), "00.000000")
                tbParam2.Text = Format(EMath.RadDeg(ProjParam.LongOrigin), "00.000000")
                tbParam3.Text = Format(ProjParam.OriginScale, "0.000000000")
                tbParam4.Text = Format(ProjParam.FalseEasting, "0.000")
                tbParam5.Text = Format(ProjParam.FalseNorthing, "0.000")
                tbParam6.Text = ""
                btParam7.Text = ""

                tbParam1.Enabled = True
                tbParam2.Enabled = True
                tbParam3.Enabled = True
                tbParam4.Enabled = True
                tbParam5.Enabled = True
                tbParam6.Enabled = False
                btParam7.Enabled = False

                cbProjMethod.SelectedIndex = 3


            Case "LCC2"
                lblParam1.Text = "Latitude of Origin:"
                lblParam2.Text = "Longitude of Origin:"
                lblParam3.Text = "Latitude of 1st parallel:"
                lblParam4.Text = "Latitude of 2nd parallel"
                lblParam5.Text = "False Easting:"
                lblParam6.Text = "False Northing:"
                lblParam7.Text = ""

                lblParam1.Visible = True
                lblParam2.Visible = True
                lblParam3.Visible = True
                lblParam4.Visible = True
                lblParam5.Visible = True
                lblParam6.Visible = True
                lblParam7.Visible = False

                tbParam1.Text = Format(EMath.RadDeg(ProjParam.LatOrigin), "00.000000")
                tbParam2.Text = Format(EMath.RadDeg(ProjParam.LongOrigin), "00.000000")
                tbParam3.Text = Format(EMath.RadDeg(ProjParam.FirstParallel), "00.000000")
                tbParam4.Text = Format(EMath.RadDeg(ProjParam.SecondParallel), "00.000000")
                tbParam5.Text = Format(ProjParam.FalseEasting, "0.000")
                tbParam6.Text = Format(ProjParam.FalseNorthing, "0.000")
                btParam7.Text = ""

                tbParam1.Enabled = True
                tbParam2.Enabled = True
                tbParam3.Enabled = True
                tbParam4.Enabled = True
                tbParam5.Enabled = True
                tbParam6.Enabled = True
                btParam7.Enabled = False

                cbProjMethod.SelectedIndex = 4


            ' An unrecognised method shows UTM zone 1 north without changing ProjParam. Only if
            ' index 2 differs from the current index does the handler rebuild ProjParam from these
            ' boxes.
            Case Else
                lblParam1.Text = "Zone:"
                lblParam2.Text = ""
                lblParam3.Text = ""
                lblParam4.Text = ""
                lblParam5.Text = ""
                lblParam6.Text = ""
                lblParam7.Text = ""

                lblParam1.Visible = True
                lblParam2.Visible = False
                lblParam3.Visible = False
                lblParam4.Visible = False
                lblParam5.Visible = False
                lblParam6.Visible = False
                lblParam7.Visible = True

                tbParam1.Text = "1"
                tbParam2.Text = ""
                tbParam3.Text = ""
                tbParam4.Text = ""
                tbParam5.Text = ""
                tbParam6.Text = ""
                btParam7.Text = "Northern Hemisphere"

                tbParam1.Enabled = True
                tbParam2.Enabled = False
                tbParam3.Enabled = False
                tbParam4.Enabled = False
                tbParam5.Enabled = False
                tbParam6.Enabled = False
                btParam7.Enabled = True

                cbProjMethod.SelectedIndex = 2

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Toggles the hemisphere and rebuilds the UTM projection from zone text that may not yet have
    ''' been committed. If that text will not parse as an integer, zone 1 is used.
    ''' </summary>
    Private Sub btParam7_Click(sender As Object, e As EventArgs) Handles btParam7.Click
        Dim ParamZone As Double
        Try
            ' CInt on text rounds halves to even, so 32.5 becomes 32. Any parse failure falls back
            ' to 1, but a parsed 0 is passed to SetUTM unchanged.
            ParamZone = CInt(tbParam1.Text)
        Catch ex As Exception
            ParamZone = 1
        End Try

        ' Flips the caption and rebuilds the projection for the opposite hemisphere; the text in
        ' the name box is not passed to SetUTM.
        If Strings.Left(btParam7.Text, 1) = "N" Then
            btParam7.Text = "Southern Hemisphere"
            ProjParam = Projection.SetUTM(CInt(ParamZone), False)
        Else
            btParam7.Text = "Northern Hemisphere"
            ProjParam = Projection.SetUTM(CInt(ParamZone), True)
        End If
        UpdateParam()
    End Sub
End Class
