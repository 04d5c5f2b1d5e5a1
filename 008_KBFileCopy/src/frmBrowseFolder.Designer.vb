Option Strict Off
Option Explicit On
Partial Class frmBrowseFolder
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtSelectPath As System.Windows.Forms.TextBox
	Public WithEvents cmdNewFolder As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents drivelbSelect As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Public WithEvents dirlbSelect As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents lblSelectPath As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBrowseFolder))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.txtSelectPath = New System.Windows.Forms.TextBox
		Me.cmdNewFolder = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.drivelbSelect = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
		Me.dirlbSelect = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
		Me.lblSelectPath = New System.Windows.Forms.Label
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Browse For Folder"
		Me.ClientSize = New System.Drawing.Size(294, 246)
		Me.Location = New System.Drawing.Point(353, 252)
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
		Me.Name = "frmBrowseFolder"
		Me.txtSelectPath.AutoSize = False
		Me.txtSelectPath.Size = New System.Drawing.Size(169, 27)
		Me.txtSelectPath.Location = New System.Drawing.Point(8, 16)
		Me.txtSelectPath.TabIndex = 5
		Me.txtSelectPath.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSelectPath.AcceptsReturn = True
		Me.txtSelectPath.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtSelectPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtSelectPath.CausesValidation = True
		Me.txtSelectPath.Enabled = True
		Me.txtSelectPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSelectPath.HideSelection = True
		Me.txtSelectPath.ReadOnly = False
		Me.txtSelectPath.MaxLength = 0
		Me.txtSelectPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSelectPath.MultiLine = False
		Me.txtSelectPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSelectPath.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtSelectPath.TabStop = True
		Me.txtSelectPath.Visible = True
		Me.txtSelectPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtSelectPath.Name = "txtSelectPath"
		Me.cmdNewFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdNewFolder.Text = "New..."
		Me.cmdNewFolder.Size = New System.Drawing.Size(89, 25)
		Me.cmdNewFolder.Location = New System.Drawing.Point(200, 80)
		Me.cmdNewFolder.TabIndex = 4
		Me.cmdNewFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNewFolder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNewFolder.CausesValidation = True
		Me.cmdNewFolder.Enabled = True
		Me.cmdNewFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNewFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNewFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNewFolder.TabStop = True
		Me.cmdNewFolder.Name = "cmdNewFolder"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(89, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(200, 48)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "Ok"
		Me.cmdOk.Size = New System.Drawing.Size(89, 25)
		Me.cmdOk.Location = New System.Drawing.Point(200, 16)
		Me.cmdOk.TabIndex = 2
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.drivelbSelect.Size = New System.Drawing.Size(169, 21)
		Me.drivelbSelect.Location = New System.Drawing.Point(8, 224)
		Me.drivelbSelect.TabIndex = 1
		Me.drivelbSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.drivelbSelect.BackColor = System.Drawing.SystemColors.Window
		Me.drivelbSelect.CausesValidation = True
		Me.drivelbSelect.Enabled = True
		Me.drivelbSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.drivelbSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.drivelbSelect.TabStop = True
		Me.drivelbSelect.Visible = True
		Me.drivelbSelect.Name = "drivelbSelect"
		Me.dirlbSelect.Size = New System.Drawing.Size(169, 171)
		Me.dirlbSelect.Location = New System.Drawing.Point(8, 48)
		Me.dirlbSelect.TabIndex = 0
		Me.dirlbSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dirlbSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dirlbSelect.BackColor = System.Drawing.SystemColors.Window
		Me.dirlbSelect.CausesValidation = True
		Me.dirlbSelect.Enabled = True
		Me.dirlbSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.dirlbSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.dirlbSelect.TabStop = True
		Me.dirlbSelect.Visible = True
		Me.dirlbSelect.Name = "dirlbSelect"
		Me.lblSelectPath.Text = "Select Path:"
		Me.lblSelectPath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSelectPath.Size = New System.Drawing.Size(145, 17)
		Me.lblSelectPath.Location = New System.Drawing.Point(8, 0)
		Me.lblSelectPath.TabIndex = 6
		Me.lblSelectPath.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblSelectPath.BackColor = System.Drawing.SystemColors.Control
		Me.lblSelectPath.Enabled = True
		Me.lblSelectPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSelectPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSelectPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSelectPath.UseMnemonic = True
		Me.lblSelectPath.Visible = True
		Me.lblSelectPath.AutoSize = False
		Me.lblSelectPath.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblSelectPath.Name = "lblSelectPath"
		Me.Controls.Add(txtSelectPath)
		Me.Controls.Add(cmdNewFolder)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(drivelbSelect)
		Me.Controls.Add(dirlbSelect)
		Me.Controls.Add(lblSelectPath)
	End Sub
#End Region
End Class
