Partial Class KB_Master
#Region "Windows Form Designer generated code "
	'UserControl overrides dispose to clean up the component list.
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
	
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents KB_TreeView As KB_Tree.KB_TreeView
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabContents As System.Windows.Forms.TabPage
    Friend WithEvents tabSearch As System.Windows.Forms.TabPage
    Friend WithEvents tabFavorites As System.Windows.Forms.TabPage
    Friend WithEvents tabPreferences As System.Windows.Forms.TabPage
    Friend WithEvents lblSelectPrefPg As System.Windows.Forms.Label
    Friend WithEvents grbKnowledgeInfo As System.Windows.Forms.GroupBox
    Friend WithEvents CboSelection As System.Windows.Forms.ComboBox
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents lblKbTInfoKB As System.Windows.Forms.Label
    Friend WithEvents lblKBTInfoUtility As System.Windows.Forms.Label
    Friend WithEvents lblKBTInfoDeveloper As System.Windows.Forms.Label
    Friend WithEvents lblKbTInfoBackup As System.Windows.Forms.Label
    Friend WithEvents cmdDetails As System.Windows.Forms.Button
    Friend WithEvents lblversion4 As System.Windows.Forms.Label
    Friend WithEvents lblVersion1 As System.Windows.Forms.Label
    Friend WithEvents lblversion3 As System.Windows.Forms.Label
    Friend WithEvents lblversion2 As System.Windows.Forms.Label
    Friend WithEvents cmdRestore As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents chkShowIcons As System.Windows.Forms.CheckBox
    Friend WithEvents grbColor As System.Windows.Forms.GroupBox
    Friend WithEvents lblbackgroundColor As System.Windows.Forms.Label
    Friend WithEvents lblbackground As System.Windows.Forms.Label
    Friend WithEvents cmdColorChange As System.Windows.Forms.Button
    Friend WithEvents grbFont As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFontChange As System.Windows.Forms.Button
    Friend WithEvents lblCurrentFontSize As System.Windows.Forms.Label
    Friend WithEvents lblCurrentFontStyle As System.Windows.Forms.Label
    Friend WithEvents lblCurrentFont As System.Windows.Forms.Label
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents lblFontStyle As System.Windows.Forms.Label
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents KB_Favorites As KB_Favorites.CKB_Fav
    Friend WithEvents KB_SearchProperties As KB_Search.KB_SearchProperties
    Friend WithEvents KB_SearchOCX As KB_Search.KB_SearchOCX

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.tabContents = New System.Windows.Forms.TabPage
        Me.KB_TreeView = New KB_Tree.KB_TreeView
        Me.tabSearch = New System.Windows.Forms.TabPage
        Me.KB_SearchOCX = New KB_Search.KB_SearchOCX
        Me.tabFavorites = New System.Windows.Forms.TabPage
        Me.KB_Favorites = New KB_Favorites.CKB_Fav
        Me.tabPreferences = New System.Windows.Forms.TabPage
        Me.KB_SearchProperties = New KB_Search.KB_SearchProperties
        Me.cmdRestore = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.chkShowIcons = New System.Windows.Forms.CheckBox
        Me.grbColor = New System.Windows.Forms.GroupBox
        Me.lblbackgroundColor = New System.Windows.Forms.Label
        Me.lblbackground = New System.Windows.Forms.Label
        Me.cmdColorChange = New System.Windows.Forms.Button
        Me.grbFont = New System.Windows.Forms.GroupBox
        Me.cmdFontChange = New System.Windows.Forms.Button
        Me.lblCurrentFontSize = New System.Windows.Forms.Label
        Me.lblCurrentFontStyle = New System.Windows.Forms.Label
        Me.lblCurrentFont = New System.Windows.Forms.Label
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.lblFontStyle = New System.Windows.Forms.Label
        Me.lblFont = New System.Windows.Forms.Label
        Me.lblSelectPrefPg = New System.Windows.Forms.Label
        Me.grbKnowledgeInfo = New System.Windows.Forms.GroupBox
        Me.cmdDetails = New System.Windows.Forms.Button
        Me.lblversion4 = New System.Windows.Forms.Label
        Me.lblversion3 = New System.Windows.Forms.Label
        Me.lblversion2 = New System.Windows.Forms.Label
        Me.lblVersion1 = New System.Windows.Forms.Label
        Me.lblKbTInfoBackup = New System.Windows.Forms.Label
        Me.lblKBTInfoDeveloper = New System.Windows.Forms.Label
        Me.lblKBTInfoUtility = New System.Windows.Forms.Label
        Me.lblKbTInfoKB = New System.Windows.Forms.Label
        Me.CboSelection = New System.Windows.Forms.ComboBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.FontDialog = New System.Windows.Forms.FontDialog
        Me.TabControl.SuspendLayout()
        Me.tabContents.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.tabFavorites.SuspendLayout()
        Me.tabPreferences.SuspendLayout()
        Me.grbColor.SuspendLayout()
        Me.grbFont.SuspendLayout()
        Me.grbKnowledgeInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.tabContents)
        Me.TabControl.Controls.Add(Me.tabSearch)
        Me.TabControl.Controls.Add(Me.tabFavorites)
        Me.TabControl.Controls.Add(Me.tabPreferences)
        Me.TabControl.HotTrack = True
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.ShowToolTips = True
        Me.TabControl.Size = New System.Drawing.Size(320, 648)
        Me.TabControl.TabIndex = 0
        '
        'tabContents
        '
        Me.tabContents.Controls.Add(Me.KB_TreeView)
        Me.tabContents.Location = New System.Drawing.Point(4, 22)
        Me.tabContents.Name = "tabContents"
        Me.tabContents.Size = New System.Drawing.Size(314, 622)
        Me.tabContents.TabIndex = 0
        Me.tabContents.Text = "     Contents   "
        '
        'KB_TreeView
        '
        Me.KB_TreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KB_TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KB_TreeView.Location = New System.Drawing.Point(0, 0)
        Me.KB_TreeView.Name = "KB_TreeView"
        Me.KB_TreeView.Size = New System.Drawing.Size(314, 624)
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.KB_SearchOCX)
        Me.tabSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Size = New System.Drawing.Size(312, 622)
        Me.tabSearch.TabIndex = 1
        Me.tabSearch.Text = "    Search    "
        '
        'KB_SearchOCX
        '
        Me.KB_SearchOCX.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KB_SearchOCX.ExactPhrase = False
        Me.KB_SearchOCX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KB_SearchOCX.ForeColor = System.Drawing.Color.Blue
        Me.KB_SearchOCX.HideAreas = Nothing
        Me.KB_SearchOCX.HitHighlightColor = 0
        Me.KB_SearchOCX.Location = New System.Drawing.Point(8, 8)
        Me.KB_SearchOCX.MatchCase = False
        Me.KB_SearchOCX.MultiWordSearch = CType(0, KB_Search.KB_SearchOCX.enumMultiWordSearchOption)
        Me.KB_SearchOCX.Name = "KB_SearchOCX"
        Me.KB_SearchOCX.ShowAdvancedPage = False
        Me.KB_SearchOCX.ShowHitResultByRelease = False
        Me.KB_SearchOCX.ShowResultGrid = True
        Me.KB_SearchOCX.Size = New System.Drawing.Size(304, 624)
        Me.KB_SearchOCX.TabIndex = 0
        Me.KB_SearchOCX.TargetFrame = "FRAME_CONTENTS"
        '
        'tabFavorites
        '
        Me.tabFavorites.Controls.Add(Me.KB_Favorites)
        Me.tabFavorites.Location = New System.Drawing.Point(4, 22)
        Me.tabFavorites.Name = "tabFavorites"
        Me.tabFavorites.Size = New System.Drawing.Size(312, 622)
        Me.tabFavorites.TabIndex = 2
        Me.tabFavorites.Text = "     Favorites   "
        '
        'KB_Favorites
        '
        Me.KB_Favorites.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KB_Favorites.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KB_Favorites.Location = New System.Drawing.Point(8, 8)
        Me.KB_Favorites.Name = "KB_Favorites"
        Me.KB_Favorites.ShowIcons = True
        Me.KB_Favorites.Size = New System.Drawing.Size(302, 608)
        Me.KB_Favorites.TabIndex = 0
        '
        'tabPreferences
        '
        Me.tabPreferences.Controls.Add(Me.KB_SearchProperties)
        Me.tabPreferences.Controls.Add(Me.cmdRestore)
        Me.tabPreferences.Controls.Add(Me.cmdSave)
        Me.tabPreferences.Controls.Add(Me.chkShowIcons)
        Me.tabPreferences.Controls.Add(Me.grbColor)
        Me.tabPreferences.Controls.Add(Me.grbFont)
        Me.tabPreferences.Controls.Add(Me.lblSelectPrefPg)
        Me.tabPreferences.Controls.Add(Me.grbKnowledgeInfo)
        Me.tabPreferences.Controls.Add(Me.CboSelection)
        Me.tabPreferences.Location = New System.Drawing.Point(4, 22)
        Me.tabPreferences.Name = "tabPreferences"
        Me.tabPreferences.Size = New System.Drawing.Size(312, 622)
        Me.tabPreferences.TabIndex = 3
        Me.tabPreferences.Text = "    Preferences  "
        '
        'KB_SearchProperties
        '
        Me.KB_SearchProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KB_SearchProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KB_SearchProperties.HideContentAreas = Nothing
        Me.KB_SearchProperties.HideSearchAreas = Nothing
        Me.KB_SearchProperties.HitHighlightColor = 0
        Me.KB_SearchProperties.IsKBModified = False
        Me.KB_SearchProperties.Location = New System.Drawing.Point(8, 48)
        Me.KB_SearchProperties.Name = "KB_SearchProperties"
        Me.KB_SearchProperties.ShowHitResultByRelease = False
        Me.KB_SearchProperties.ShowKeywordIndexGrid = False
        Me.KB_SearchProperties.ShowResultGrid = False
        Me.KB_SearchProperties.Size = New System.Drawing.Size(301, 352)
        Me.KB_SearchProperties.TabIndex = 27
        '
        'cmdRestore
        '
        Me.cmdRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRestore.Location = New System.Drawing.Point(216, 184)
        Me.cmdRestore.Name = "cmdRestore"
        Me.cmdRestore.Size = New System.Drawing.Size(88, 24)
        Me.cmdRestore.TabIndex = 26
        Me.cmdRestore.Text = "8045"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(120, 184)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(88, 24)
        Me.cmdSave.TabIndex = 25
        Me.cmdSave.Text = "8085"
        '
        'chkShowIcons
        '
        Me.chkShowIcons.Location = New System.Drawing.Point(16, 176)
        Me.chkShowIcons.Name = "chkShowIcons"
        Me.chkShowIcons.Size = New System.Drawing.Size(96, 40)
        Me.chkShowIcons.TabIndex = 24
        Me.chkShowIcons.Text = "8084"
        '
        'grbColor
        '
        Me.grbColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbColor.Controls.Add(Me.lblbackgroundColor)
        Me.grbColor.Controls.Add(Me.lblbackground)
        Me.grbColor.Controls.Add(Me.cmdColorChange)
        Me.grbColor.Location = New System.Drawing.Point(8, 120)
        Me.grbColor.Name = "grbColor"
        Me.grbColor.Size = New System.Drawing.Size(296, 56)
        Me.grbColor.TabIndex = 23
        Me.grbColor.TabStop = False
        Me.grbColor.Text = "8087"
        '
        'lblbackgroundColor
        '
        Me.lblbackgroundColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblbackgroundColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblbackgroundColor.Location = New System.Drawing.Point(88, 24)
        Me.lblbackgroundColor.Name = "lblbackgroundColor"
        Me.lblbackgroundColor.Size = New System.Drawing.Size(44, 16)
        Me.lblbackgroundColor.TabIndex = 2
        '
        'lblbackground
        '
        Me.lblbackground.Location = New System.Drawing.Point(8, 24)
        Me.lblbackground.Name = "lblbackground"
        Me.lblbackground.Size = New System.Drawing.Size(72, 16)
        Me.lblbackground.TabIndex = 1
        Me.lblbackground.Text = "8083"
        '
        'cmdColorChange
        '
        Me.cmdColorChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdColorChange.Location = New System.Drawing.Point(208, 16)
        Me.cmdColorChange.Name = "cmdColorChange"
        Me.cmdColorChange.Size = New System.Drawing.Size(64, 24)
        Me.cmdColorChange.TabIndex = 7
        Me.cmdColorChange.Text = "8091"
        '
        'grbFont
        '
        Me.grbFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbFont.Controls.Add(Me.cmdFontChange)
        Me.grbFont.Controls.Add(Me.lblCurrentFontSize)
        Me.grbFont.Controls.Add(Me.lblCurrentFontStyle)
        Me.grbFont.Controls.Add(Me.lblCurrentFont)
        Me.grbFont.Controls.Add(Me.lblFontSize)
        Me.grbFont.Controls.Add(Me.lblFontStyle)
        Me.grbFont.Controls.Add(Me.lblFont)
        Me.grbFont.Location = New System.Drawing.Point(8, 48)
        Me.grbFont.Name = "grbFont"
        Me.grbFont.Size = New System.Drawing.Size(296, 72)
        Me.grbFont.TabIndex = 22
        Me.grbFont.TabStop = False
        Me.grbFont.Text = "8088"
        '
        'cmdFontChange
        '
        Me.cmdFontChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFontChange.Location = New System.Drawing.Point(208, 24)
        Me.cmdFontChange.Name = "cmdFontChange"
        Me.cmdFontChange.Size = New System.Drawing.Size(64, 24)
        Me.cmdFontChange.TabIndex = 6
        Me.cmdFontChange.Text = "8044"
        '
        'lblCurrentFontSize
        '
        Me.lblCurrentFontSize.Location = New System.Drawing.Point(96, 48)
        Me.lblCurrentFontSize.Name = "lblCurrentFontSize"
        Me.lblCurrentFontSize.Size = New System.Drawing.Size(88, 16)
        Me.lblCurrentFontSize.TabIndex = 5
        Me.lblCurrentFontSize.Text = "FontSize"
        '
        'lblCurrentFontStyle
        '
        Me.lblCurrentFontStyle.Location = New System.Drawing.Point(96, 32)
        Me.lblCurrentFontStyle.Name = "lblCurrentFontStyle"
        Me.lblCurrentFontStyle.Size = New System.Drawing.Size(88, 16)
        Me.lblCurrentFontStyle.TabIndex = 4
        Me.lblCurrentFontStyle.Text = "FontStyle"
        '
        'lblCurrentFont
        '
        Me.lblCurrentFont.Location = New System.Drawing.Point(96, 16)
        Me.lblCurrentFont.Name = "lblCurrentFont"
        Me.lblCurrentFont.Size = New System.Drawing.Size(88, 16)
        Me.lblCurrentFont.TabIndex = 3
        Me.lblCurrentFont.Text = "Font"
        '
        'lblFontSize
        '
        Me.lblFontSize.Location = New System.Drawing.Point(8, 48)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(88, 16)
        Me.lblFontSize.TabIndex = 2
        Me.lblFontSize.Text = "8082"
        '
        'lblFontStyle
        '
        Me.lblFontStyle.Location = New System.Drawing.Point(8, 32)
        Me.lblFontStyle.Name = "lblFontStyle"
        Me.lblFontStyle.Size = New System.Drawing.Size(88, 16)
        Me.lblFontStyle.TabIndex = 1
        Me.lblFontStyle.Text = "8081"
        '
        'lblFont
        '
        Me.lblFont.Location = New System.Drawing.Point(8, 16)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(88, 16)
        Me.lblFont.TabIndex = 0
        Me.lblFont.Text = "8080"
        '
        'lblSelectPrefPg
        '
        Me.lblSelectPrefPg.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectPrefPg.Name = "lblSelectPrefPg"
        Me.lblSelectPrefPg.Size = New System.Drawing.Size(296, 16)
        Me.lblSelectPrefPg.TabIndex = 12
        Me.lblSelectPrefPg.Text = "8089"
        '
        'grbKnowledgeInfo
        '
        Me.grbKnowledgeInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbKnowledgeInfo.Controls.Add(Me.cmdDetails)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblversion4)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblversion3)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblversion2)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblVersion1)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblKbTInfoBackup)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblKBTInfoDeveloper)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblKBTInfoUtility)
        Me.grbKnowledgeInfo.Controls.Add(Me.lblKbTInfoKB)
        Me.grbKnowledgeInfo.Location = New System.Drawing.Point(16, 475)
        Me.grbKnowledgeInfo.Name = "grbKnowledgeInfo"
        Me.grbKnowledgeInfo.Size = New System.Drawing.Size(288, 125)
        Me.grbKnowledgeInfo.TabIndex = 11
        Me.grbKnowledgeInfo.TabStop = False
        Me.grbKnowledgeInfo.Text = "8025"
        '
        'cmdDetails
        '
        Me.cmdDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDetails.Location = New System.Drawing.Point(200, 85)
        Me.cmdDetails.Name = "cmdDetails"
        Me.cmdDetails.Size = New System.Drawing.Size(72, 24)
        Me.cmdDetails.TabIndex = 8
        Me.cmdDetails.Text = "Details..."
        '
        'lblversion4
        '
        Me.lblversion4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblversion4.Location = New System.Drawing.Point(208, 69)
        Me.lblversion4.Name = "lblversion4"
        Me.lblversion4.Size = New System.Drawing.Size(56, 16)
        Me.lblversion4.TabIndex = 7
        '
        'lblversion3
        '
        Me.lblversion3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblversion3.Location = New System.Drawing.Point(208, 53)
        Me.lblversion3.Name = "lblversion3"
        Me.lblversion3.Size = New System.Drawing.Size(56, 16)
        Me.lblversion3.TabIndex = 6
        '
        'lblversion2
        '
        Me.lblversion2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblversion2.Location = New System.Drawing.Point(208, 37)
        Me.lblversion2.Name = "lblversion2"
        Me.lblversion2.Size = New System.Drawing.Size(56, 16)
        Me.lblversion2.TabIndex = 5
        '
        'lblVersion1
        '
        Me.lblVersion1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion1.Location = New System.Drawing.Point(208, 21)
        Me.lblVersion1.Name = "lblVersion1"
        Me.lblVersion1.Size = New System.Drawing.Size(56, 16)
        Me.lblVersion1.TabIndex = 4
        '
        'lblKbTInfoBackup
        '
        Me.lblKbTInfoBackup.Location = New System.Drawing.Point(8, 72)
        Me.lblKbTInfoBackup.Name = "lblKbTInfoBackup"
        Me.lblKbTInfoBackup.Size = New System.Drawing.Size(180, 16)
        Me.lblKbTInfoBackup.TabIndex = 3
        Me.lblKbTInfoBackup.Text = "8029"
        '
        'lblKBTInfoDeveloper
        '
        Me.lblKBTInfoDeveloper.Location = New System.Drawing.Point(8, 56)
        Me.lblKBTInfoDeveloper.Name = "lblKBTInfoDeveloper"
        Me.lblKBTInfoDeveloper.Size = New System.Drawing.Size(180, 16)
        Me.lblKBTInfoDeveloper.TabIndex = 2
        Me.lblKBTInfoDeveloper.Text = "8028"
        '
        'lblKBTInfoUtility
        '
        Me.lblKBTInfoUtility.Location = New System.Drawing.Point(8, 40)
        Me.lblKBTInfoUtility.Name = "lblKBTInfoUtility"
        Me.lblKBTInfoUtility.Size = New System.Drawing.Size(180, 16)
        Me.lblKBTInfoUtility.TabIndex = 1
        Me.lblKBTInfoUtility.Text = "8027"
        '
        'lblKbTInfoKB
        '
        Me.lblKbTInfoKB.Location = New System.Drawing.Point(8, 24)
        Me.lblKbTInfoKB.Name = "lblKbTInfoKB"
        Me.lblKbTInfoKB.Size = New System.Drawing.Size(180, 16)
        Me.lblKbTInfoKB.TabIndex = 0
        Me.lblKbTInfoKB.Text = "8026"
        '
        'CboSelection
        '
        Me.CboSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSelection.Location = New System.Drawing.Point(8, 24)
        Me.CboSelection.Name = "CboSelection"
        Me.CboSelection.Size = New System.Drawing.Size(256, 21)
        Me.CboSelection.TabIndex = 10
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'KB_Master
        '
        Me.Controls.Add(Me.TabControl)
        Me.Name = "KB_Master"
        Me.Size = New System.Drawing.Size(320, 648)
        Me.TabControl.ResumeLayout(False)
        Me.tabContents.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.tabFavorites.ResumeLayout(False)
        Me.tabPreferences.ResumeLayout(False)
        Me.grbColor.ResumeLayout(False)
        Me.grbFont.ResumeLayout(False)
        Me.grbKnowledgeInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
