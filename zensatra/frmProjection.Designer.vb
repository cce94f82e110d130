<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbProjMethod = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblParam1 = New System.Windows.Forms.Label()
        Me.lblParam2 = New System.Windows.Forms.Label()
        Me.lblParam3 = New System.Windows.Forms.Label()
        Me.lblParam4 = New System.Windows.Forms.Label()
        Me.lblParam5 = New System.Windows.Forms.Label()
        Me.lblParam6 = New System.Windows.Forms.Label()
        Me.lblParam7 = New System.Windows.Forms.Label()
        Me.tbParam1 = New System.Windows.Forms.TextBox()
        Me.tbParam2 = New System.Windows.Forms.TextBox()
        Me.tbParam3 = New System.Windows.Forms.TextBox()
        Me.tbParam4 = New System.Windows.Forms.TextBox()
        Me.tbParam5 = New System.Windows.Forms.TextBox()
        Me.tbParam6 = New System.Windows.Forms.TextBox()
        Me.btParam7 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TbProjName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 276)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Projection method:"
        '
        'cbProjMethod
        '
        Me.cbProjMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProjMethod.FormattingEnabled = True
        Me.cbProjMethod.Items.AddRange(New Object() {"Mercator", "Transverse Mercator", "U.T.M.", "Lambert Conic Conformal (1SP)", "Lambert Conic Conformal (2SP)"})
        Me.cbProjMethod.Location = New System.Drawing.Point(113, 6)
        Me.cbProjMethod.Name = "cbProjMethod"
        Me.cbProjMethod.Size = New System.Drawing.Size(310, 21)
        Me.cbProjMethod.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 207)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Projection Parameters"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam2, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam4, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam5, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam6, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.lblParam7, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam2, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam3, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam4, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam5, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.tbParam6, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.btParam7, 1, 6)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 8
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(405, 188)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lblParam1
        '
        Me.lblParam1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam1.AutoSize = True
        Me.lblParam1.Location = New System.Drawing.Point(160, 6)
        Me.lblParam1.Name = "lblParam1"
        Me.lblParam1.Size = New System.Drawing.Size(39, 13)
        Me.lblParam1.TabIndex = 0
        Me.lblParam1.Text = "Label2"
        '
        'lblParam2
        '
        Me.lblParam2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam2.AutoSize = True
        Me.lblParam2.Location = New System.Drawing.Point(160, 32)
        Me.lblParam2.Name = "lblParam2"
        Me.lblParam2.Size = New System.Drawing.Size(39, 13)
        Me.lblParam2.TabIndex = 1
        Me.lblParam2.Text = "Label3"
        '
        'lblParam3
        '
        Me.lblParam3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam3.AutoSize = True
        Me.lblParam3.Location = New System.Drawing.Point(160, 58)
        Me.lblParam3.Name = "lblParam3"
        Me.lblParam3.Size = New System.Drawing.Size(39, 13)
        Me.lblParam3.TabIndex = 2
        Me.lblParam3.Text = "Label4"
        '
        'lblParam4
        '
        Me.lblParam4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam4.AutoSize = True
        Me.lblParam4.Location = New System.Drawing.Point(160, 84)
        Me.lblParam4.Name = "lblParam4"
        Me.lblParam4.Size = New System.Drawing.Size(39, 13)
        Me.lblParam4.TabIndex = 3
        Me.lblParam4.Text = "Label5"
        '
        'lblParam5
        '
        Me.lblParam5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam5.AutoSize = True
        Me.lblParam5.Location = New System.Drawing.Point(160, 110)
        Me.lblParam5.Name = "lblParam5"
        Me.lblParam5.Size = New System.Drawing.Size(39, 13)
        Me.lblParam5.TabIndex = 4
        Me.lblParam5.Text = "Label6"
        '
        'lblParam6
        '
        Me.lblParam6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam6.AutoSize = True
        Me.lblParam6.Location = New System.Drawing.Point(160, 136)
        Me.lblParam6.Name = "lblParam6"
        Me.lblParam6.Size = New System.Drawing.Size(39, 13)
        Me.lblParam6.TabIndex = 5
        Me.lblParam6.Text = "Label7"
        '
        'lblParam7
        '
        Me.lblParam7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParam7.AutoSize = True
        Me.lblParam7.Location = New System.Drawing.Point(160, 162)
        Me.lblParam7.Name = "lblParam7"
        Me.lblParam7.Size = New System.Drawing.Size(39, 13)
        Me.lblParam7.TabIndex = 6
        Me.lblParam7.Text = "Label8"
        '
        'tbParam1
        '
        Me.tbParam1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam1.Location = New System.Drawing.Point(205, 3)
        Me.tbParam1.Name = "tbParam1"
        Me.tbParam1.Size = New System.Drawing.Size(197, 20)
        Me.tbParam1.TabIndex = 7
        '
        'tbParam2
        '
        Me.tbParam2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam2.Location = New System.Drawing.Point(205, 29)
        Me.tbParam2.Name = "tbParam2"
        Me.tbParam2.Size = New System.Drawing.Size(197, 20)
        Me.tbParam2.TabIndex = 8
        '
        'tbParam3
        '
        Me.tbParam3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam3.Location = New System.Drawing.Point(205, 55)
        Me.tbParam3.Name = "tbParam3"
        Me.tbParam3.Size = New System.Drawing.Size(197, 20)
        Me.tbParam3.TabIndex = 9
        '
        'tbParam4
        '
        Me.tbParam4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam4.Location = New System.Drawing.Point(205, 81)
        Me.tbParam4.Name = "tbParam4"
        Me.tbParam4.Size = New System.Drawing.Size(197, 20)
        Me.tbParam4.TabIndex = 10
        '
        'tbParam5
        '
        Me.tbParam5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam5.Location = New System.Drawing.Point(205, 107)
        Me.tbParam5.Name = "tbParam5"
        Me.tbParam5.Size = New System.Drawing.Size(197, 20)
        Me.tbParam5.TabIndex = 11
        '
        'tbParam6
        '
        Me.tbParam6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbParam6.Location = New System.Drawing.Point(205, 133)
        Me.tbParam6.Name = "tbParam6"
        Me.tbParam6.Size = New System.Drawing.Size(197, 20)
        Me.tbParam6.TabIndex = 12
        '
        'btParam7
        '
        Me.btParam7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btParam7.Location = New System.Drawing.Point(202, 156)
        Me.btParam7.Margin = New System.Windows.Forms.Padding(0)
        Me.btParam7.Name = "btParam7"
        Me.btParam7.Size = New System.Drawing.Size(203, 26)
        Me.btParam7.TabIndex = 13
        Me.btParam7.Text = "Northern Hemisphere"
        Me.btParam7.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Projection Name:"
        '
        'TbProjName
        '
        Me.TbProjName.Location = New System.Drawing.Point(113, 33)
        Me.TbProjName.Name = "TbProjName"
        Me.TbProjName.Size = New System.Drawing.Size(310, 20)
        Me.TbProjName.TabIndex = 5
        '
        'frmProjection
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 317)
        Me.Controls.Add(Me.TbProjName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbProjMethod)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProjection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Define Projection"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbProjMethod As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents lblParam2 As System.Windows.Forms.Label
    Friend WithEvents lblParam3 As System.Windows.Forms.Label
    Friend WithEvents lblParam4 As System.Windows.Forms.Label
    Friend WithEvents lblParam5 As System.Windows.Forms.Label
    Friend WithEvents lblParam6 As System.Windows.Forms.Label
    Friend WithEvents lblParam7 As System.Windows.Forms.Label
    Friend WithEvents tbParam1 As System.Windows.Forms.TextBox
    Friend WithEvents tbParam2 As System.Windows.Forms.TextBox
    Friend WithEvents tbParam3 As System.Windows.Forms.TextBox
    Friend WithEvents tbParam4 As System.Windows.Forms.TextBox
    Friend WithEvents tbParam5 As System.Windows.Forms.TextBox
    Friend WithEvents tbParam6 As System.Windows.Forms.TextBox
    Friend WithEvents btParam7 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TbProjName As System.Windows.Forms.TextBox

End Class
