Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class KB_FAV_Properties
	Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        UserControl_Initialize()
    End Sub

	'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
        System.GC.SuppressFinalize(Me)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkShowIcons As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFav As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkShowIcons = New System.Windows.Forms.CheckBox
		Me.chkShowFav = New System.Windows.Forms.CheckBox
		Me.SuspendLayout()
		'
		'chkShowIcons
		'
		Me.chkShowIcons.Location = New System.Drawing.Point(8, 8)
		Me.chkShowIcons.Name = "chkShowIcons"
		Me.chkShowIcons.Size = New System.Drawing.Size(248, 16)
		Me.chkShowIcons.TabIndex = 0
		Me.chkShowIcons.Text = "Show &icons"
		'
		'chkShowFav
		'
		Me.chkShowFav.Location = New System.Drawing.Point(8, 32)
		Me.chkShowFav.Name = "chkShowFav"
		Me.chkShowFav.Size = New System.Drawing.Size(240, 16)
		Me.chkShowFav.TabIndex = 3
		Me.chkShowFav.Text = "Show &Favorites in Content View"
		'
		'KB_FAV_Properties
		'
		Me.Controls.Add(Me.chkShowFav)
		Me.Controls.Add(Me.chkShowIcons)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "KB_FAV_Properties"
		Me.Size = New System.Drawing.Size(248, 56)
		Me.ResumeLayout(False)

	End Sub
End Class
