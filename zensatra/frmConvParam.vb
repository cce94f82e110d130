''' <summary>
''' Lets the user view and edit one datum shift to WGS 84, kept in ActiveParam, whose value
''' SelectedToWgs84 hands back whichever button closed the form. On load, the method combo is set
''' from ShortMethod, and UpdateParamFields fills the text boxes. When any box loses focus,
''' ConvParam_Changed parses every box and builds a new ActiveParam through the SetConversion
''' overload that the method combo picks, then redisplays it. The rotation-unit combo sets how
''' rotations are both shown and parsed, so display and parsing always use the same unit branch.
''' </summary>
Public Class frmConvParam
    ''' <summary>
    ''' The only parameter state on the form. Edits replace it with a new SetConversion result and
    ''' never write into fields, and the boxes are always refilled from it.
    ''' </summary>
    Private ActiveParam As DatumShift

    ''' <summary>
    ''' Starts from a zero translation named WGS_1984, which Load maps to method index 0 unless its
    ''' ShortMethod matches another code.
    ''' </summary>
    Public Sub New()

        ' Dette kallet er påkrevd av designeren.
        InitializeComponent()

        ' Legg til alle initialiseringer etter InitializeComponent().
        ActiveParam = DatumShift.SetConversion(0, 0, 0, "WGS_1984")

    End Sub

    ''' <summary>
    ''' Edits assign new SetConversion results to ActiveParam and never write into ToWgs84.
    ''' </summary>
    Public Sub New(ToWgs84 As DatumShift)

        ' Dette kallet er påkrevd av designeren.
        InitializeComponent()

        ' Legg til alle initialiseringer etter InitializeComponent().
        ActiveParam = ToWgs84
    End Sub

    ''' <summary>
    ''' Returns the current working value, including edits made before Cancel was pressed.
    ''' </summary>
    Public ReadOnly Property SelectedToWgs84 As DatumShift
        Get
            Return ActiveParam
        End Get
    End Property


    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting each combo's index here fires its SelectedIndexChanged handler. Rot unit 1 fills the
    ''' boxes first, and the method index then runs cbMethod_Changed, which reparses those boxes.
    ''' ActiveParam is therefore rebuilt at load, keeping only the displayed decimals.
    ''' </summary>
    Private Sub frmConvParam_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Update all  controls
        cbRotUnit.SelectedIndex = 1
        Select Case ActiveParam.ShortMethod
            Case "GC3p"
                cbConvMethod.SelectedIndex = 0
            Case "PV7p"
                cbConvMethod.SelectedIndex = 1
            Case "CF7p"
                cbConvMethod.SelectedIndex = 2
            Case "MB10p"
                cbConvMethod.SelectedIndex = 3
            ' An unknown ShortMethod falls back to index 0, so the load-time rebuild uses the
            ' translation-only overload and passes no rotation or scale values.
            Case Else
                cbConvMethod.SelectedIndex = 0
        End Select
        UpdateParamFields(ActiveParam)
    End Sub

    ''' <summary>
    ''' Fills the boxes from ActiveParam and always returns True.
    ''' </summary>
    Public Function UpdateParamFields(Param As DatumShift) As Boolean
        TbDatumName.Text = ActiveParam.DatumName
        tbDX.Text = Format(ActiveParam.DeltaX, "0.0000")
        tbDY.Text = Format(ActiveParam.DeltaY, "0.0000")
        tbDZ.Text = Format(ActiveParam.DeltaZ, "0.0000")

        ' Index 1 multiplies the EMath.RadDeg result by 3600, and ConvParam_Changed divides by
        ' 3600 before calling EMath.DegRad, so each unit branch parses back what it shows. Radians
        ' get 12 decimals because small angles would vanish at 9.
        Select Case cbRotUnit.SelectedIndex
            Case 0
                tbRX.Text = Format(EMath.RadDeg(ActiveParam.RotationXrad), "0.000000000")
                tbRY.Text = Format(EMath.RadDeg(ActiveParam.RotationYrad), "0.000000000")
                tbRZ.Text = Format(EMath.RadDeg(ActiveParam.RotationZrad), "0.000000000")
            Case 1
                tbRX.Text = Format(EMath.RadDeg(ActiveParam.RotationXrad) * 3600.0R, "0.000000000")
                tbRY.Text = Format(EMath.RadDeg(ActiveParam.RotationYrad) * 3600.0R, "0.000000000")
                tbRZ.Text = Format(EMath.RadDeg(ActiveParam.RotationZrad) * 3600.0R, "0.000000000")
            Case Else
                tbRX.Text = Format(ActiveParam.RotationXrad, "0.000000000000")
                tbRY.Text = Format(ActiveParam.RotationYrad, "0.000000000000")
                tbRZ.Text = Format(ActiveParam.RotationZrad, "0.000000000000")
        End Select

        tbDS.Text = Format(ActiveParam.ScaleFactorPPM, "0.000000000")
        tbXP.Text = Format(ActiveParam.RotationPointX, "0.000")
        tbYP.Text = Format(ActiveParam.RotationPointY, "0.000")
        tbZP.Text = Format(ActiveParam.RotationPointZ, "0.000")
        Return True
    End Function

    ''' <summary>
    ''' Each rebuild reads the displayed text, so stored values keep only the shown decimals, e.g. a
    ''' DeltaX of 0.123456 becomes 0.1235. CDbl follows the current culture; empty or non-numeric
    ''' text in any box leaves the parameters as they were.
    ''' </summary>
    Private Sub ConvParam_Changed() Handles tbDX.LostFocus, tbDY.LostFocus, tbDZ.LostFocus, tbRX.LostFocus, tbRY.LostFocus, tbRZ.LostFocus, tbDS.LostFocus, tbXP.LostFocus, tbYP.LostFocus, tbZP.LostFocus, TbDatumName.LostFocus
        Dim dx, dy, dz, rx, ry, rz, ds, xp, yp, zp As Double
        Try
            dx = CDbl(tbDX.Text)
            dy = CDbl(tbDY.Text)
            dz = CDbl(tbDZ.Text)

            ' Must mirror the unit branches in UpdateParamFields, or a shown value would be read
            ' back in a different unit.
            Select Case cbRotUnit.SelectedIndex
                Case 0
                    rx = EMath.DegRad(CDbl(tbRX.Text))
                    ry = EMath.DegRad(CDbl(tbRY.Text))
                    rz = EMath.DegRad(CDbl(tbRZ.Text))
                Case 1
                    rx = EMath.DegRad(CDbl(tbRX.Text) / 3600.0R)
                    ry = EMath.DegRad(CDbl(tbRY.Text) / 3600.0R)
                    rz = EMath.DegRad(CDbl(tbRZ.Text) / 3600.0R)
                Case Else
                    rx = CDbl(tbRX.Text)
                    ry = CDbl(tbRY.Text)
                    rz = CDbl(tbRZ.Text)
            End Select

            ds = CDbl(tbDS.Text)
            xp = CDbl(tbXP.Text)
            yp = CDbl(tbYP.Text)
            zp = CDbl(tbZP.Text)
        Catch ex As Exception
            ' The entry is rejected, and the boxes show the last valid parameters again.
            UpdateParamFields(ActiveParam)
            Exit Sub
        End Try

        ' Index 1 (PV7p at load) passes True and index 2 (CF7p) passes False to the same
        ' seven-parameter overload. Index 3 also passes the XP/YP/ZP point. With no case matching,
        ' such as index -1, ActiveParam is kept.
        Select Case cbConvMethod.SelectedIndex
            Case 0
                ActiveParam = DatumShift.SetConversion(dx, dy, dz, TbDatumName.Text)
            Case 1
                ActiveParam = DatumShift.SetConversion(dx, dy, dz, rx, ry, rz, ds, True, TbDatumName.Text)
            Case 2
                ActiveParam = DatumShift.SetConversion(dx, dy, dz, rx, ry, rz, ds, False, TbDatumName.Text)
            Case 3
                ActiveParam = DatumShift.SetConversion(dx, dy, dz, rx, ry, rz, ds, xp, yp, zp, TbDatumName.Text)
        End Select

        ' Shows the rebuilt values, so the boxes also reflect the rounding that the last parse
        ' applied.
        UpdateParamFields(ActiveParam)
    End Sub

    ''' <summary>
    ''' Only redisplays. ActiveParam is unchanged, so switching units alone loses no precision.
    ''' </summary>
    Private Sub cbRotUnit_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbRotUnit.SelectedIndexChanged
        UpdateParamFields(ActiveParam)
    End Sub

    Private Sub cbMethod_Changed() Handles cbConvMethod.SelectedIndexChanged
        ' Disabled boxes still hold text and are still parsed by ConvParam_Changed. They are only
        ' kept from being edited.
        Select Case cbConvMethod.SelectedIndex
            Case 0 ' Geocentric Translation
                tbDX.Enabled = True
                tbDY.Enabled = True
                tbDZ.Enabled = True
                cbRotUnit.Enabled = False
                tbRX.Enabled = False
                tbRY.Enabled = False
                tbRZ.Enabled = False
                tbDS.Enabled = False
                tbXP.Enabled = False
                tbYP.Enabled = False
                tbZP.Enabled = False
            Case 1, 2 ' 7-param
                tbDX.Enabled = True
                tbDY.Enabled = True
                tbDZ.Enabled = True
                cbRotUnit.Enabled = True
                tbRX.Enabled = True
                tbRY.Enabled = True
                tbRZ.Enabled = True
                tbDS.Enabled = True
                tbXP.Enabled = False
                tbYP.Enabled = False
                tbZP.Enabled = False
            Case 3 ' Molodensky-Badekas
                tbDX.Enabled = True
                tbDY.Enabled = True
                tbDZ.Enabled = True
                cbRotUnit.Enabled = True
                tbRX.Enabled = True
                tbRY.Enabled = True
                tbRZ.Enabled = True
                tbDS.Enabled = True
                tbXP.Enabled = True
                tbYP.Enabled = True
                tbZP.Enabled = True
            Case Else
                tbDX.Enabled = True
                tbDY.Enabled = True
                tbDZ.Enabled = True
                cbRotUnit.Enabled = False
                tbRX.Enabled = False
                tbRY.Enabled = False
                tbRZ.Enabled = False
                tbDS.Enabled = False
                tbXP.Enabled = False
                tbYP.Enabled = False
                tbZP.Enabled = False
        End Select
        ' Rebuilds at once, so a method switch takes effect without leaving a box. Switching to
        ' index 0 uses the overload that takes no rotations, scale or point.
        ConvParam_Changed()
    End Sub

End Class
