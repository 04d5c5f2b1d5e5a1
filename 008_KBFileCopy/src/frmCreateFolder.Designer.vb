Option Strict Off
Option Explicit On
Partial Class frmCreateFolder
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents txtDirName As System.Windows.Forms.TextBox
	Public WithEvents lblFolderName As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCreateFolder))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.txtDirName = New System.Windows.Forms.TextBox
		Me.lblFolderName = New System.Windows.Forms.Label
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Create Folder"
		Me.ClientSize = New System.Drawing.Size(246, 83)
		Me.Location = New System.Drawing.Point(392, 316)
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
		Me.Name = "frmCreateFolder"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(168, 48)
		Me.cmdCancel.TabIndex = 2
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
		Me.cmdOk.Size = New System.Drawing.Size(73, 25)
		Me.cmdOk.Location = New System.Drawing.Point(168, 8)
		Me.cmdOk.TabIndex = 1
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.txtDirName.AutoSize = False
		Me.txtDirName.Size = New System.Drawing.Size(137, 25)
		Me.txtDirName.Location = New System.Drawing.Point(8, 40)
		Me.txtDirName.TabIndex = 0
		Me.txtDirName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDirName.AcceptsReturn = True
		Me.txtDirName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtDirName.BackColor = System.Drawing.SystemColors.Window
		Me.txtDirName.CausesValidation = True
		Me.txtDirName.Enabled = True
		Me.txtDirName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDirName.HideSelection = True
		Me.txtDirName.ReadOnly = False
		Me.txtDirName.Maxlength = 0
		Me.txtDirName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDirName.MultiLine = False
		Me.txtDirName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDirName.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtDirName.TabStop = True
		Me.txtDirName.Visible = True
		Me.txtDirName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtDirName.Name = "txtDirName"
		Me.lblFolderName.Text = "Enter Folder Name:"
		Me.lblFolderName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFolderName.Size = New System.Drawing.Size(121, 17)
		Me.lblFolderName.Location = New System.Drawing.Point(8, 16)
		Me.lblFolderName.TabIndex = 3
		Me.lblFolderName.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblFolderName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFolderName.Enabled = True
		Me.lblFolderName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFolderName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFolderName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFolderName.UseMnemonic = True
		Me.lblFolderName.Visible = True
		Me.lblFolderName.AutoSize = False
		Me.lblFolderName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblFolderName.Name = "lblFolderName"
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(txtDirName)
		Me.Controls.Add(lblFolderName)
	End Sub
#End Region 
End Class
