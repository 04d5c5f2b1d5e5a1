Partial Class AboutKB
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
	Friend WithEvents lblTitle As System.Windows.Forms.Label
	Friend WithEvents lblVersion As System.Windows.Forms.Label
	Friend WithEvents lblInfo As System.Windows.Forms.Label
	Friend WithEvents lvwFiles As System.Windows.Forms.ListView
	Friend WithEvents lblNotice As System.Windows.Forms.Label
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdSysInfo As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblTitle = New System.Windows.Forms.Label
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblInfo = New System.Windows.Forms.Label
		Me.lvwFiles = New System.Windows.Forms.ListView
		Me.lblNotice = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdSysInfo = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.ClientSize = New System.Drawing.Size(456, 296)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdOK
		Me.Name = "AboutKB"
		Me.Text = "8049"
		Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.Location = New System.Drawing.Point(12, 12)
		Me.lblTitle.Size = New System.Drawing.Size(432, 24)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Text = "8048"
		Me.lblVersion.Location = New System.Drawing.Point(12, 40)
		Me.lblVersion.Size = New System.Drawing.Size(432, 16)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Text = "8052"
		Me.lblInfo.Location = New System.Drawing.Point(12, 64)
		Me.lblInfo.Size = New System.Drawing.Size(432, 16)
		Me.lblInfo.Name = "lblInfo"
		Me.lblInfo.Text = "8050"
		Me.lvwFiles.View = System.Windows.Forms.View.Details
		Me.lvwFiles.FullRowSelect = True
		Me.lvwFiles.Location = New System.Drawing.Point(12, 84)
		Me.lvwFiles.Size = New System.Drawing.Size(432, 108)
		Me.lvwFiles.TabIndex = 0
		Me.lvwFiles.Name = "lvwFiles"
		Me.lblNotice.Location = New System.Drawing.Point(12, 200)
		Me.lblNotice.Size = New System.Drawing.Size(432, 48)
		Me.lblNotice.Name = "lblNotice"
		Me.lblNotice.Text = "8051"
		Me.cmdOK.Location = New System.Drawing.Point(356, 256)
		Me.cmdOK.Size = New System.Drawing.Size(88, 24)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Text = "8053"
		Me.cmdSysInfo.Location = New System.Drawing.Point(260, 256)
		Me.cmdSysInfo.Size = New System.Drawing.Size(88, 24)
		Me.cmdSysInfo.TabIndex = 2
		Me.cmdSysInfo.Name = "cmdSysInfo"
		Me.cmdSysInfo.Text = "8054"
		Me.Controls.Add(Me.lblTitle)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblInfo)
		Me.Controls.Add(Me.lvwFiles)
		Me.Controls.Add(Me.lblNotice)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdSysInfo)
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
