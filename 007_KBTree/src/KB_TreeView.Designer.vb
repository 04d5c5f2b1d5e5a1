<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KB_TreeView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Public ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents tvwKB As System.Windows.Forms.TreeView
	Friend WithEvents mnuCloseAll As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRightClick1 As System.Windows.Forms.ContextMenu
	Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuPrint As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrint_CurrentNode As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrint_CompleteSection As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrint_EntireBook As System.Windows.Forms.MenuItem
	Friend WithEvents mnuprint_test As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFavorites As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents ilsimages As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(KB_TreeView))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tvwKB = New System.Windows.Forms.TreeView
        Me.ilsimages = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuRightClick = New System.Windows.Forms.ContextMenu
        Me.mnuCloseAll = New System.Windows.Forms.MenuItem
        Me.MnuPrint = New System.Windows.Forms.MenuItem
        Me.mnuPrint_CurrentNode = New System.Windows.Forms.MenuItem
        Me.mnuPrint_CompleteSection = New System.Windows.Forms.MenuItem
        Me.mnuPrint_EntireBook = New System.Windows.Forms.MenuItem
        Me.mnuFavorites = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'tvwKB
        '
        Me.tvwKB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwKB.ImageList = Me.ilsimages
        Me.tvwKB.Location = New System.Drawing.Point(8, 8)
        Me.tvwKB.Name = "tvwKB"
        Me.tvwKB.SelectedImageIndex = 1
        Me.tvwKB.Size = New System.Drawing.Size(248, 488)
        Me.tvwKB.TabIndex = 3
        '
        'ilsimages
        '
        Me.ilsimages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilsimages.ImageStream = CType(resources.GetObject("ilsimages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsimages.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuRightClick
        '
        Me.mnuRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCloseAll, Me.MnuPrint, Me.mnuFavorites, Me.mnuCopy, Me.mnuHelp})
        '
        'mnuCloseAll
        '
        Me.mnuCloseAll.Index = 0
        Me.mnuCloseAll.Text = "Close All"
        '
        'MnuPrint
        '
        Me.MnuPrint.Index = 1
        Me.MnuPrint.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrint_CurrentNode, Me.mnuPrint_CompleteSection, Me.mnuPrint_EntireBook})
        Me.MnuPrint.Text = "Print"
        '
        'mnuPrint_CurrentNode
        '
        Me.mnuPrint_CurrentNode.Index = 0
        Me.mnuPrint_CurrentNode.Text = "Current Node"
        '
        'mnuPrint_CompleteSection
        '
        Me.mnuPrint_CompleteSection.Index = 1
        Me.mnuPrint_CompleteSection.Text = "Complete Section"
        '
        'mnuPrint_EntireBook
        '
        Me.mnuPrint_EntireBook.Index = 2
        Me.mnuPrint_EntireBook.Text = "Entire Book"
        '
        'mnuFavorites
        '
        Me.mnuFavorites.Index = 2
        Me.mnuFavorites.Text = "Add to Favorites"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 3
        Me.mnuCopy.Text = "Copy Reference Link"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.Text = "Help"
        '
        'KB_TreeView
        '
        Me.Controls.Add(Me.tvwKB)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "KB_TreeView"
        Me.Size = New System.Drawing.Size(266, 500)
        Me.ResumeLayout(False)

    End Sub

End Class
