Partial Class KB_SearchOCX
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

    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents lstKeywords As System.Windows.Forms.ListBox
    Friend WithEvents fraAdvanced As System.Windows.Forms.GroupBox
    Friend WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkExactPhrase As System.Windows.Forms.CheckBox
    Friend WithEvents chkAnyWord As System.Windows.Forms.CheckBox
    Friend WithEvents lblTopics As System.Windows.Forms.Label
    Friend WithEvents lvwResults As System.Windows.Forms.ListView
    Friend WithEvents colTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colBookset As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHits As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents mnuResults As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddToFavorites As System.Windows.Forms.ToolStripMenuItem

    ' The panes are docked, from the top: the search box, the keyword list, the options (shown
    ' with ShowAdvancedPage), the results; the count at the bottom. Docking goes from the last
    ' control added to the first, so they are added bottom-up.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlSearch = New System.Windows.Forms.Panel
        Me.lblSearch = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.lstKeywords = New System.Windows.Forms.ListBox
        Me.fraAdvanced = New System.Windows.Forms.GroupBox
        Me.chkMatchCase = New System.Windows.Forms.CheckBox
        Me.chkExactPhrase = New System.Windows.Forms.CheckBox
        Me.chkAnyWord = New System.Windows.Forms.CheckBox
        Me.lblTopics = New System.Windows.Forms.Label
        Me.lvwResults = New System.Windows.Forms.ListView
        Me.colTitle = New System.Windows.Forms.ColumnHeader
        Me.colBookset = New System.Windows.Forms.ColumnHeader
        Me.colHits = New System.Windows.Forms.ColumnHeader
        Me.lblStatus = New System.Windows.Forms.Label
        Me.mnuResults = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddToFavorites = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlSearch.SuspendLayout()
        Me.fraAdvanced.SuspendLayout()
        Me.mnuResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.lblSearch)
        Me.pnlSearch.Controls.Add(Me.txtSearch)
        Me.pnlSearch.Controls.Add(Me.cmdSearch)
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(296, 52)
        Me.pnlSearch.TabIndex = 0
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearch.Location = New System.Drawing.Point(0, 4)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(296, 16)
        Me.lblSearch.TabIndex = 0
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(0, 24)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(216, 20)
        Me.txtSearch.TabIndex = 1
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Location = New System.Drawing.Point(224, 22)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(72, 24)
        Me.cmdSearch.TabIndex = 2
        '
        'lstKeywords
        '
        Me.lstKeywords.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstKeywords.IntegralHeight = False
        Me.lstKeywords.Name = "lstKeywords"
        Me.lstKeywords.Size = New System.Drawing.Size(296, 220)
        Me.lstKeywords.TabIndex = 1
        '
        'fraAdvanced
        '
        Me.fraAdvanced.Controls.Add(Me.chkMatchCase)
        Me.fraAdvanced.Controls.Add(Me.chkExactPhrase)
        Me.fraAdvanced.Controls.Add(Me.chkAnyWord)
        Me.fraAdvanced.Dock = System.Windows.Forms.DockStyle.Top
        Me.fraAdvanced.Name = "fraAdvanced"
        Me.fraAdvanced.Size = New System.Drawing.Size(296, 64)
        Me.fraAdvanced.TabIndex = 2
        Me.fraAdvanced.TabStop = False
        Me.fraAdvanced.Visible = False
        '
        'chkMatchCase
        '
        Me.chkMatchCase.Location = New System.Drawing.Point(8, 16)
        Me.chkMatchCase.Name = "chkMatchCase"
        Me.chkMatchCase.Size = New System.Drawing.Size(136, 20)
        Me.chkMatchCase.TabIndex = 0
        '
        'chkExactPhrase
        '
        Me.chkExactPhrase.Location = New System.Drawing.Point(148, 16)
        Me.chkExactPhrase.Name = "chkExactPhrase"
        Me.chkExactPhrase.Size = New System.Drawing.Size(140, 20)
        Me.chkExactPhrase.TabIndex = 1
        '
        'chkAnyWord
        '
        Me.chkAnyWord.Location = New System.Drawing.Point(8, 38)
        Me.chkAnyWord.Name = "chkAnyWord"
        Me.chkAnyWord.Size = New System.Drawing.Size(280, 20)
        Me.chkAnyWord.TabIndex = 2
        '
        'lblTopics
        '
        Me.lblTopics.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTopics.Name = "lblTopics"
        Me.lblTopics.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lblTopics.Size = New System.Drawing.Size(296, 24)
        Me.lblTopics.TabIndex = 3
        '
        'lvwResults
        '
        Me.lvwResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTitle, Me.colBookset, Me.colHits})
        Me.lvwResults.ContextMenuStrip = Me.mnuResults
        Me.lvwResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwResults.FullRowSelect = True
        Me.lvwResults.HideSelection = False
        Me.lvwResults.MultiSelect = False
        Me.lvwResults.Name = "lvwResults"
        Me.lvwResults.TabIndex = 4
        Me.lvwResults.View = System.Windows.Forms.View.Details
        '
        'colTitle
        '
        Me.colTitle.Width = 150
        '
        'colBookset
        '
        Me.colBookset.Width = 90
        '
        'colHits
        '
        Me.colHits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colHits.Width = 40
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(296, 20)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuResults
        '
        Me.mnuResults.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddToFavorites})
        Me.mnuResults.Name = "mnuResults"
        '
        'mnuAddToFavorites
        '
        Me.mnuAddToFavorites.Name = "mnuAddToFavorites"
        '
        'KB_SearchOCX
        '
        Me.Controls.Add(Me.lvwResults)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblTopics)
        Me.Controls.Add(Me.fraAdvanced)
        Me.Controls.Add(Me.lstKeywords)
        Me.Controls.Add(Me.pnlSearch)
        Me.Name = "KB_SearchOCX"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Size = New System.Drawing.Size(304, 624)
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.fraAdvanced.ResumeLayout(False)
        Me.mnuResults.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
