Partial Class frmFileCopy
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFileCopy))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.fraStatus = New System.Windows.Forms.GroupBox
		Me.pbFileCopyStatus = New AxMSComctlLib.AxProgressBar
		Me.cmdClose = New System.Windows.Forms.Button
		Me.txtFilesCopied = New System.Windows.Forms.TextBox
		Me.lblDesPath = New System.Windows.Forms.Label
		Me.lblErrorInfo = New System.Windows.Forms.Label
		Me.lblStatus = New System.Windows.Forms.Label
		Me.lblStatusinfo = New System.Windows.Forms.Label
		Me.lblFilesCopied = New System.Windows.Forms.Label
		CType(Me.pbFileCopyStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "FileCopy"
		Me.ClientSize = New System.Drawing.Size(476, 413)
		Me.Location = New System.Drawing.Point(262, 188)
		Me.MaximizeBox = False
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmFileCopy"
		Me.fraStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraStatus.Size = New System.Drawing.Size(473, 409)
		Me.fraStatus.Location = New System.Drawing.Point(0, 0)
		Me.fraStatus.TabIndex = 0
		Me.fraStatus.BackColor = System.Drawing.SystemColors.Control
		Me.fraStatus.Enabled = True
		Me.fraStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStatus.Visible = True
		Me.fraStatus.Name = "fraStatus"
		pbFileCopyStatus.OcxState = CType(resources.GetObject("pbFileCopyStatus.OcxState"), System.Windows.Forms.AxHost.State)
		Me.pbFileCopyStatus.Size = New System.Drawing.Size(353, 25)
		Me.pbFileCopyStatus.Location = New System.Drawing.Point(56, 312)
		Me.pbFileCopyStatus.TabIndex = 5
		Me.pbFileCopyStatus.Name = "pbFileCopyStatus"
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClose.Text = "Close"
		Me.cmdClose.Enabled = False
		Me.cmdClose.Size = New System.Drawing.Size(89, 25)
		Me.cmdClose.Location = New System.Drawing.Point(184, 368)
		Me.cmdClose.TabIndex = 3
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.CausesValidation = True
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.TabStop = True
		Me.cmdClose.Name = "cmdClose"
		Me.txtFilesCopied.AutoSize = False
		Me.txtFilesCopied.Size = New System.Drawing.Size(433, 209)
		Me.txtFilesCopied.Location = New System.Drawing.Point(8, 80)
		Me.txtFilesCopied.Multiline = True
		Me.txtFilesCopied.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtFilesCopied.WordWrap = False
		Me.txtFilesCopied.TabIndex = 1
		Me.txtFilesCopied.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFilesCopied.AcceptsReturn = True
		Me.txtFilesCopied.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtFilesCopied.BackColor = System.Drawing.SystemColors.Window
		Me.txtFilesCopied.CausesValidation = True
		Me.txtFilesCopied.Enabled = True
		Me.txtFilesCopied.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFilesCopied.HideSelection = True
		Me.txtFilesCopied.ReadOnly = False
		Me.txtFilesCopied.MaxLength = 0
		Me.txtFilesCopied.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFilesCopied.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFilesCopied.TabStop = True
		Me.txtFilesCopied.Visible = True
		Me.txtFilesCopied.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtFilesCopied.Name = "txtFilesCopied"
		Me.lblDesPath.Text = "Destination Path:"
		Me.lblDesPath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDesPath.Size = New System.Drawing.Size(427, 49)
		Me.lblDesPath.Location = New System.Drawing.Point(16, 16)
		Me.lblDesPath.TabIndex = 8
		Me.lblDesPath.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblDesPath.BackColor = System.Drawing.SystemColors.Control
		Me.lblDesPath.Enabled = True
		Me.lblDesPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDesPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDesPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDesPath.UseMnemonic = True
		Me.lblDesPath.Visible = True
		Me.lblDesPath.AutoSize = False
		Me.lblDesPath.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblDesPath.Name = "lblDesPath"
		Me.lblErrorInfo.Text = "Error's are found ,please check log file for details"
		Me.lblErrorInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblErrorInfo.Size = New System.Drawing.Size(289, 25)
		Me.lblErrorInfo.Location = New System.Drawing.Point(56, 344)
		Me.lblErrorInfo.TabIndex = 7
		Me.lblErrorInfo.Visible = False
		Me.lblErrorInfo.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblErrorInfo.BackColor = System.Drawing.SystemColors.Control
		Me.lblErrorInfo.Enabled = True
		Me.lblErrorInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblErrorInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblErrorInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblErrorInfo.UseMnemonic = True
		Me.lblErrorInfo.AutoSize = False
		Me.lblErrorInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblErrorInfo.Name = "lblErrorInfo"
		Me.lblStatus.Text = "Status:"
		Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.Size = New System.Drawing.Size(57, 25)
		Me.lblStatus.Location = New System.Drawing.Point(56, 288)
		Me.lblStatus.TabIndex = 6
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus.Enabled = True
		Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.UseMnemonic = True
		Me.lblStatus.Visible = True
		Me.lblStatus.AutoSize = False
		Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatusinfo.Text = "File copy in progress...."
		Me.lblStatusinfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatusinfo.Size = New System.Drawing.Size(297, 41)
		Me.lblStatusinfo.Location = New System.Drawing.Point(120, 288)
		Me.lblStatusinfo.TabIndex = 4
		Me.lblStatusinfo.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblStatusinfo.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatusinfo.Enabled = True
		Me.lblStatusinfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatusinfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatusinfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatusinfo.UseMnemonic = True
		Me.lblStatusinfo.Visible = True
		Me.lblStatusinfo.AutoSize = False
		Me.lblStatusinfo.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblStatusinfo.Name = "lblStatusinfo"
		Me.lblFilesCopied.Text = "Files Copied:"
		Me.lblFilesCopied.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFilesCopied.Size = New System.Drawing.Size(145, 17)
		Me.lblFilesCopied.Location = New System.Drawing.Point(16, 64)
		Me.lblFilesCopied.TabIndex = 2
		Me.lblFilesCopied.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblFilesCopied.BackColor = System.Drawing.SystemColors.Control
		Me.lblFilesCopied.Enabled = True
		Me.lblFilesCopied.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilesCopied.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFilesCopied.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFilesCopied.UseMnemonic = True
		Me.lblFilesCopied.Visible = True
		Me.lblFilesCopied.AutoSize = False
		Me.lblFilesCopied.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblFilesCopied.Name = "lblFilesCopied"
		Me.Controls.Add(fraStatus)
		fraStatus.Controls.Add(pbFileCopyStatus)
		fraStatus.Controls.Add(cmdClose)
		fraStatus.Controls.Add(txtFilesCopied)
		fraStatus.Controls.Add(lblDesPath)
		fraStatus.Controls.Add(lblErrorInfo)
		fraStatus.Controls.Add(lblStatus)
		fraStatus.Controls.Add(lblStatusinfo)
		fraStatus.Controls.Add(lblFilesCopied)
		CType(Me.pbFileCopyStatus, System.ComponentModel.ISupportInitialize).EndInit()
	End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents pbFileCopyStatus As AxMSComctlLib.AxProgressBar
#End Region 
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents txtFilesCopied As System.Windows.Forms.TextBox
    Public WithEvents lblDesPath As System.Windows.Forms.Label
    Public WithEvents lblErrorInfo As System.Windows.Forms.Label
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents lblStatusinfo As System.Windows.Forms.Label
    Public WithEvents lblFilesCopied As System.Windows.Forms.Label
    Public WithEvents fraStatus As System.Windows.Forms.GroupBox
End Class
