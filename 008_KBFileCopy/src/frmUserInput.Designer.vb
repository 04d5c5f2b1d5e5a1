Option Strict Off
Option Explicit On

Partial Class frmUserInput
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents dlgSourceFilePath As AxMSComDlg.AxCommonDialog
    Public WithEvents txtLevel As System.Windows.Forms.TextBox
    Public WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdSelectFolder As System.Windows.Forms.Button
    Public WithEvents txtDesFolder As System.Windows.Forms.TextBox
    Public WithEvents lblLevel As System.Windows.Forms.Label
    Public WithEvents lblDestinationFolder As System.Windows.Forms.Label
    Public WithEvents lblSourceFile As System.Windows.Forms.Label
    Public WithEvents fraUserInput As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUserInput))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip1.Active = True
        Me.dlgSourceFilePath = New AxMSComDlg.AxCommonDialog
        Me.fraUserInput = New System.Windows.Forms.Panel
        Me.txtLevel = New System.Windows.Forms.TextBox
        Me.txtSourceFile = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdSelectFolder = New System.Windows.Forms.Button
        Me.txtDesFolder = New System.Windows.Forms.TextBox
        Me.lblLevel = New System.Windows.Forms.Label
        Me.lblDestinationFolder = New System.Windows.Forms.Label
        Me.lblSourceFile = New System.Windows.Forms.Label
        CType(Me.dlgSourceFilePath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "User Input Screen"
        Me.ClientSize = New System.Drawing.Size(338, 280)
        Me.Location = New System.Drawing.Point(327, 240)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmUserInput"
        Me.dlgSourceFilePath.OcxState = CType(resources.GetObject("dlgSourceFilePath.OcxState"), System.Windows.Forms.AxHost.State)
        Me.dlgSourceFilePath.Location = New System.Drawing.Point(264, 240)
        Me.dlgSourceFilePath.Name = "dlgSourceFilePath"
        Me.fraUserInput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fraUserInput.Size = New System.Drawing.Size(353, 273)
        Me.fraUserInput.Location = New System.Drawing.Point(0, 8)
        Me.fraUserInput.TabIndex = 0
        Me.fraUserInput.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUserInput.BackColor = System.Drawing.SystemColors.Control
        Me.fraUserInput.Enabled = True
        Me.fraUserInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUserInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraUserInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraUserInput.Visible = True
        Me.fraUserInput.Name = "fraUserInput"
        Me.txtLevel.AutoSize = False
        Me.txtLevel.Size = New System.Drawing.Size(89, 25)
        Me.txtLevel.Location = New System.Drawing.Point(8, 200)
        Me.txtLevel.TabIndex = 5
        Me.txtLevel.Text = "0"
        Me.txtLevel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLevel.AcceptsReturn = True
        Me.txtLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLevel.CausesValidation = True
        Me.txtLevel.Enabled = True
        Me.txtLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLevel.HideSelection = True
        Me.txtLevel.ReadOnly = False
        Me.txtLevel.MaxLength = 0
        Me.txtLevel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLevel.MultiLine = False
        Me.txtLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLevel.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtLevel.TabStop = True
        Me.txtLevel.Visible = True
        Me.txtLevel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtLevel.Name = "txtLevel"
        Me.txtSourceFile.AutoSize = False
        Me.txtSourceFile.Size = New System.Drawing.Size(289, 25)
        Me.txtSourceFile.Location = New System.Drawing.Point(8, 56)
        Me.txtSourceFile.TabIndex = 1
        Me.txtSourceFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSourceFile.AcceptsReturn = True
        Me.txtSourceFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSourceFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtSourceFile.CausesValidation = True
        Me.txtSourceFile.Enabled = True
        Me.txtSourceFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSourceFile.HideSelection = True
        Me.txtSourceFile.ReadOnly = False
        Me.txtSourceFile.MaxLength = 0
        Me.txtSourceFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSourceFile.MultiLine = False
        Me.txtSourceFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSourceFile.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSourceFile.TabStop = True
        Me.txtSourceFile.Visible = True
        Me.txtSourceFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdBrowse.Text = "...."
        Me.cmdBrowse.Size = New System.Drawing.Size(33, 25)
        Me.cmdBrowse.Location = New System.Drawing.Point(296, 56)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.CausesValidation = True
        Me.cmdBrowse.Enabled = True
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.TabStop = True
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.Size = New System.Drawing.Size(81, 25)
        Me.cmdOk.Location = New System.Drawing.Point(120, 232)
        Me.cmdOk.TabIndex = 6
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.CausesValidation = True
        Me.cmdOk.Enabled = True
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.TabStop = True
        Me.cmdOk.Name = "cmdOk"
        Me.cmdSelectFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdSelectFolder.Text = "...."
        Me.cmdSelectFolder.Size = New System.Drawing.Size(33, 25)
        Me.cmdSelectFolder.Location = New System.Drawing.Point(296, 128)
        Me.cmdSelectFolder.TabIndex = 4
        Me.cmdSelectFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectFolder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectFolder.CausesValidation = True
        Me.cmdSelectFolder.Enabled = True
        Me.cmdSelectFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectFolder.TabStop = True
        Me.cmdSelectFolder.Name = "cmdSelectFolder"
        Me.txtDesFolder.AutoSize = False
        Me.txtDesFolder.Size = New System.Drawing.Size(289, 27)
        Me.txtDesFolder.Location = New System.Drawing.Point(8, 128)
        Me.txtDesFolder.TabIndex = 3
        Me.txtDesFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDesFolder.AcceptsReturn = True
        Me.txtDesFolder.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDesFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesFolder.CausesValidation = True
        Me.txtDesFolder.Enabled = True
        Me.txtDesFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDesFolder.HideSelection = True
        Me.txtDesFolder.ReadOnly = False
        Me.txtDesFolder.MaxLength = 0
        Me.txtDesFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDesFolder.MultiLine = False
        Me.txtDesFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDesFolder.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtDesFolder.TabStop = True
        Me.txtDesFolder.Visible = True
        Me.txtDesFolder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDesFolder.Name = "txtDesFolder"
        Me.lblLevel.Text = "Level"
        Me.lblLevel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLevel.Size = New System.Drawing.Size(81, 17)
        Me.lblLevel.Location = New System.Drawing.Point(8, 176)
        Me.lblLevel.TabIndex = 9
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblLevel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLevel.Enabled = True
        Me.lblLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLevel.UseMnemonic = True
        Me.lblLevel.Visible = True
        Me.lblLevel.AutoSize = False
        Me.lblLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLevel.Name = "lblLevel"
        Me.lblDestinationFolder.Text = "Select Destination Folder:"
        Me.lblDestinationFolder.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestinationFolder.Size = New System.Drawing.Size(148, 13)
        Me.lblDestinationFolder.Location = New System.Drawing.Point(8, 104)
        Me.lblDestinationFolder.TabIndex = 8
        Me.lblDestinationFolder.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDestinationFolder.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestinationFolder.Enabled = True
        Me.lblDestinationFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestinationFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestinationFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestinationFolder.UseMnemonic = True
        Me.lblDestinationFolder.Visible = True
        Me.lblDestinationFolder.AutoSize = True
        Me.lblDestinationFolder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDestinationFolder.Name = "lblDestinationFolder"
        Me.lblSourceFile.Text = "Select Source File:"
        Me.lblSourceFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceFile.Size = New System.Drawing.Size(109, 13)
        Me.lblSourceFile.Location = New System.Drawing.Point(8, 24)
        Me.lblSourceFile.TabIndex = 7
        Me.lblSourceFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSourceFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSourceFile.Enabled = True
        Me.lblSourceFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSourceFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSourceFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSourceFile.UseMnemonic = True
        Me.lblSourceFile.Visible = True
        Me.lblSourceFile.AutoSize = True
        Me.lblSourceFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSourceFile.Name = "lblSourceFile"
        Me.Controls.Add(dlgSourceFilePath)
        Me.Controls.Add(fraUserInput)
        Me.fraUserInput.Controls.Add(txtLevel)
        Me.fraUserInput.Controls.Add(txtSourceFile)
        Me.fraUserInput.Controls.Add(cmdBrowse)
        Me.fraUserInput.Controls.Add(cmdOk)
        Me.fraUserInput.Controls.Add(cmdSelectFolder)
        Me.fraUserInput.Controls.Add(txtDesFolder)
        Me.fraUserInput.Controls.Add(lblLevel)
        Me.fraUserInput.Controls.Add(lblDestinationFolder)
        Me.fraUserInput.Controls.Add(lblSourceFile)
        CType(Me.dlgSourceFilePath, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub
#End Region
End Class
