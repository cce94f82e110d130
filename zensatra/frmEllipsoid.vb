''' <summary>
''' A Windows Forms dialog for choosing an ellipsoid, either from the list that
''' EPSGellipsoids.PopulateArray fills or as custom semi-major axis and inverse flattening values.
''' The constructors set ActEll and IsCustom, and Load shows that state through the radio buttons,
''' combo box and text boxes. Afterwards the radio button keeps IsCustom current, and OK either
''' takes the chosen list entry or builds a new custom one. Callers read the result through
''' SelectedEllipsoid.
''' </summary>
Public Class frmEllipsoid
    Private EllipsList() As Ellipsoid
    Private ActEll As Ellipsoid
    Private IsCustom As Boolean

    Public Sub New()
        InitializeComponent()
        ' The returned value is the last index to scan. The default selection is the entry whose
        ' ID is 7030.
        Dim idx As Integer = EPSGellipsoids.PopulateArray(EllipsList)
        For i = 0 To idx
            If EllipsList(i).ID = 7030 Then
                ActEll = EllipsList(i)
            End If

        Next
    End Sub
    Public Sub New(ByVal ActiveEllipsoid As Ellipsoid)
        InitializeComponent()
        Dim idx As Integer = EPSGellipsoids.PopulateArray(EllipsList)
        ' ID 9999 marks a custom ellipsoid, the same ID that OK gives entries typed in by the
        ' user. An ID not found in the list is also treated as custom.
        If ActiveEllipsoid.ID = 9999 Then
            IsCustom = True
            ActEll = ActiveEllipsoid
        Else
            IsCustom = True
            For i = 0 To idx
                If EllipsList(i).ID = ActiveEllipsoid.ID Then
                    ActEll = EllipsList(i)
                    IsCustom = False
                    Exit For
                End If
            Next
            If IsCustom Then
                ActEll = ActiveEllipsoid
            End If
        End If
    End Sub

    Public ReadOnly Property SelectedEllipsoid As Ellipsoid
        Get
            Return ActEll
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An axis or flattening that will not parse, or no entry chosen from the list, keeps the
        ' dialog open.
        If IsCustom Then
            If Not (IsNumeric(TbAxis.Text) And IsNumeric(tbInvFlat.Text)) Then Exit Sub
            ' Every custom entry gets ID 9999, so passing it back to the second constructor
            ' reopens the dialog in custom mode.
            ActEll = New Ellipsoid(9999, TbName.Text, CDbl(TbAxis.Text), CDbl(tbInvFlat.Text))
        Else
            If cbEllipsList.SelectedIndex < 0 Then Exit Sub
            ' Combo indexes match array indexes because Load adds the items in array order.
            ActEll = EllipsList(cbEllipsList.SelectedIndex)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmEllipsoid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each Ell In EllipsList
            cbEllipsList.Items.Add("[" & CStr(Ell.ID) & "] " & Ell.Name)
        Next
        ' The text boxes start disabled, and only rbCustom_CheckedChanged enables them.
        tbInvFlat.Enabled = False
        TbAxis.Enabled = False
        TbName.Enabled = False
        rbStandard.Checked = True
        rbCustom.Checked = False
        If IsCustom Then
            rbStandard.Checked = False
            rbCustom.Checked = True
            tbInvFlat.Text = Format(ActEll.InvFlattening, "0.000000000")
            TbAxis.Text = Format(ActEll.SemiMayorAxis, "0.000000")
            TbName.Text = ActEll.Name
        Else
            rbStandard.Checked = True
            rbCustom.Checked = False
            For i = 0 To EllipsList.GetUpperBound(0)
                If EllipsList(i).ID = ActEll.ID Then
                    ' Setting SelectedIndex raises SelectedIndexChanged, which refills the text
                    ' boxes from that entry. No Exit For is used, so the last matching ID wins.
                    cbEllipsList.SelectedIndex = i
                End If
            Next

        End If
    End Sub

    Private Sub rbCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustom.CheckedChanged
        tbInvFlat.Enabled = rbCustom.Checked
        TbAxis.Enabled = rbCustom.Checked
        TbName.Enabled = rbCustom.Checked
        cbEllipsList.Enabled = Not rbCustom.Checked
        ' IsCustom follows the radio button, and OK reads it to choose its branch.
        IsCustom = rbCustom.Checked
    End Sub

    Private Sub cbEllipsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEllipsList.SelectedIndexChanged
        ActEll = EllipsList(cbEllipsList.SelectedIndex)
        ' Copying the entry into the text boxes makes a later switch to custom start from these
        ' values.
        tbInvFlat.Text = Format(ActEll.InvFlattening, "0.000000000")
        TbAxis.Text = Format(ActEll.SemiMayorAxis, "0.000000")
        TbName.Text = ActEll.Name
    End Sub
End Class
