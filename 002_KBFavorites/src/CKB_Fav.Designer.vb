Partial Class CKB_Fav
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
        System.GC.SuppressFinalize(Me)
    End Sub

#Region "Component"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdRename As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents frmOrg As System.Windows.Forms.GroupBox
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblfavorites As System.Windows.Forms.Label
    Friend WithEvents frmNavigate As System.Windows.Forms.GroupBox
    Friend WithEvents tvfav As System.Windows.Forms.TreeView
    Friend WithEvents MnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnusep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyReferenceLink As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPromote As System.Windows.Forms.Button
    Friend WithEvents cmdDemote As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents ilsImages As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CKB_Fav))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdRename = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdPromote = New System.Windows.Forms.Button
        Me.cmdDemote = New System.Windows.Forms.Button
        Me.cmdMoveUp = New System.Windows.Forms.Button
        Me.cmdMoveDown = New System.Windows.Forms.Button
        Me.frmOrg = New System.Windows.Forms.GroupBox
        Me.frmNavigate = New System.Windows.Forms.GroupBox
        Me.lblfavorites = New System.Windows.Forms.Label
        Me.tvfav = New System.Windows.Forms.TreeView
        Me.mnuRightClick = New System.Windows.Forms.ContextMenu
        Me.mnuCopyReferenceLink = New System.Windows.Forms.MenuItem
        Me.mnusep1 = New System.Windows.Forms.MenuItem
        Me.MnuHelp = New System.Windows.Forms.MenuItem
        Me.ilsImages = New System.Windows.Forms.ImageList(Me.components)
        Me.frmOrg.SuspendLayout()
        Me.frmNavigate.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdRename
        '
        Me.cmdRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRename.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRename.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRename.Location = New System.Drawing.Point(16, 88)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRename.Size = New System.Drawing.Size(88, 23)
        Me.cmdRename.TabIndex = 8
        Me.cmdRename.Text = "&Rename"
        Me.ToolTip1.SetToolTip(Me.cmdRename, "Rename selected favorite")
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(16, 64)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(88, 23)
        Me.cmdDelete.TabIndex = 7
        Me.cmdDelete.Text = "&Delete"
        Me.ToolTip1.SetToolTip(Me.cmdDelete, "Delete selected  favorite")
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(16, 40)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(88, 24)
        Me.cmdAdd.TabIndex = 6
        Me.cmdAdd.Text = "&Add"
        Me.ToolTip1.SetToolTip(Me.cmdAdd, "Add a favorite")
        '
        'cmdPromote
        '
        Me.cmdPromote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPromote.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPromote.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPromote.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPromote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPromote.Location = New System.Drawing.Point(8, 36)
        Me.cmdPromote.Name = "cmdPromote"
        Me.cmdPromote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPromote.Size = New System.Drawing.Size(68, 21)
        Me.cmdPromote.TabIndex = 6
        Me.cmdPromote.Text = "<"
        Me.ToolTip1.SetToolTip(Me.cmdPromote, "Promote Node ")
        '
        'cmdDemote
        '
        Me.cmdDemote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDemote.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDemote.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDemote.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDemote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDemote.Location = New System.Drawing.Point(80, 36)
        Me.cmdDemote.Name = "cmdDemote"
        Me.cmdDemote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDemote.Size = New System.Drawing.Size(68, 21)
        Me.cmdDemote.TabIndex = 7
        Me.cmdDemote.Text = ">"
        Me.ToolTip1.SetToolTip(Me.cmdDemote, "Demote Node")
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdMoveUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveUp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUp.Location = New System.Drawing.Point(8, 68)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveUp.Size = New System.Drawing.Size(68, 21)
        Me.cmdMoveUp.TabIndex = 8
        Me.cmdMoveUp.Text = "^"
        Me.ToolTip1.SetToolTip(Me.cmdMoveUp, "Move Node Up")
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdMoveDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveDown.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveDown.Location = New System.Drawing.Point(80, 68)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveDown.Size = New System.Drawing.Size(68, 21)
        Me.cmdMoveDown.TabIndex = 9
        Me.cmdMoveDown.Text = "v"
        Me.ToolTip1.SetToolTip(Me.cmdMoveDown, "Move Node Down")
        '
        'frmOrg
        '
        Me.frmOrg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmOrg.BackColor = System.Drawing.SystemColors.Control
        Me.frmOrg.Controls.Add(Me.frmNavigate)
        Me.frmOrg.Controls.Add(Me.cmdRename)
        Me.frmOrg.Controls.Add(Me.cmdDelete)
        Me.frmOrg.Controls.Add(Me.cmdAdd)
        Me.frmOrg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmOrg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmOrg.Location = New System.Drawing.Point(0, 680)
        Me.frmOrg.Name = "frmOrg"
        Me.frmOrg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmOrg.Size = New System.Drawing.Size(296, 128)
        Me.frmOrg.TabIndex = 1
        Me.frmOrg.TabStop = False
        Me.frmOrg.Text = "Favorites Management"
        '
        'frmNavigate
        '
        Me.frmNavigate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmNavigate.Controls.Add(Me.cmdPromote)
        Me.frmNavigate.Controls.Add(Me.cmdDemote)
        Me.frmNavigate.Controls.Add(Me.cmdMoveUp)
        Me.frmNavigate.Controls.Add(Me.cmdMoveDown)
        Me.frmNavigate.Location = New System.Drawing.Point(128, 16)
        Me.frmNavigate.Name = "frmNavigate"
        Me.frmNavigate.Size = New System.Drawing.Size(160, 104)
        Me.frmNavigate.TabIndex = 10
        Me.frmNavigate.TabStop = False
        Me.frmNavigate.Text = "Arrange Favorites"
        '
        'lblfavorites
        '
        Me.lblfavorites.BackColor = System.Drawing.SystemColors.Control
        Me.lblfavorites.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfavorites.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfavorites.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblfavorites.Location = New System.Drawing.Point(0, 0)
        Me.lblfavorites.Name = "lblfavorites"
        Me.lblfavorites.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfavorites.Size = New System.Drawing.Size(153, 17)
        Me.lblfavorites.TabIndex = 10
        Me.lblfavorites.Text = "Available favorites:"
        '
        'tvfav
        '
        Me.tvfav.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvfav.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvfav.ImageIndex = -1
        Me.tvfav.Location = New System.Drawing.Point(0, 24)
        Me.tvfav.Name = "tvfav"
        Me.tvfav.SelectedImageIndex = -1
        Me.tvfav.Size = New System.Drawing.Size(293, 655)
        Me.tvfav.TabIndex = 11
        '
        'mnuRightClick
        '
        Me.mnuRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCopyReferenceLink, Me.mnusep1, Me.MnuHelp})
        '
        'mnuCopyReferenceLink
        '
        Me.mnuCopyReferenceLink.Index = 0
        Me.mnuCopyReferenceLink.Text = "&Copy Reference Link"
        '
        'mnusep1
        '
        Me.mnusep1.Index = 1
        Me.mnusep1.Text = "-"
        '
        'MnuHelp
        '
        Me.MnuHelp.Index = 2
        Me.MnuHelp.Text = "&Help"
        '
        'ilsImages
        '
        Me.ilsImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilsImages.ImageStream = CType(resources.GetObject("ilsImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'CKB_Fav
        '
        Me.Controls.Add(Me.frmOrg)
        Me.Controls.Add(Me.lblfavorites)
        Me.Controls.Add(Me.tvfav)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CKB_Fav"
        Me.Size = New System.Drawing.Size(296, 816)
        Me.frmOrg.ResumeLayout(False)
        Me.frmNavigate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
