Partial Class KB_SearchProperties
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

    Friend WithEvents grbContents As System.Windows.Forms.GroupBox
    Friend WithEvents chkContents As System.Windows.Forms.CheckedListBox
    Friend WithEvents grbSearchIn As System.Windows.Forms.GroupBox
    Friend WithEvents chkSearchSets As System.Windows.Forms.CheckedListBox
    Friend WithEvents grbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkExactPhrase As System.Windows.Forms.CheckBox
    Friend WithEvents chkAnyWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResultGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowHitByRelease As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowKeywordIndex As System.Windows.Forms.CheckBox
    Friend WithEvents lblHitColor As System.Windows.Forms.Label
    Friend WithEvents lblHitColorSample As System.Windows.Forms.Label
    Friend WithEvents cmdHitColor As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grbContents = New System.Windows.Forms.GroupBox
        Me.chkContents = New System.Windows.Forms.CheckedListBox
        Me.grbSearchIn = New System.Windows.Forms.GroupBox
        Me.chkSearchSets = New System.Windows.Forms.CheckedListBox
        Me.grbOptions = New System.Windows.Forms.GroupBox
        Me.chkMatchCase = New System.Windows.Forms.CheckBox
        Me.chkExactPhrase = New System.Windows.Forms.CheckBox
        Me.chkAnyWord = New System.Windows.Forms.CheckBox
        Me.chkShowResultGrid = New System.Windows.Forms.CheckBox
        Me.chkShowHitByRelease = New System.Windows.Forms.CheckBox
        Me.chkShowKeywordIndex = New System.Windows.Forms.CheckBox
        Me.lblHitColor = New System.Windows.Forms.Label
        Me.lblHitColorSample = New System.Windows.Forms.Label
        Me.cmdHitColor = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.grbContents.SuspendLayout()
        Me.grbSearchIn.SuspendLayout()
        Me.grbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbContents
        '
        Me.grbContents.Controls.Add(Me.chkContents)
        Me.grbContents.Location = New System.Drawing.Point(0, 0)
        Me.grbContents.Name = "grbContents"
        Me.grbContents.Size = New System.Drawing.Size(146, 150)
        Me.grbContents.TabIndex = 0
        Me.grbContents.TabStop = False
        '
        'chkContents
        '
        Me.chkContents.CheckOnClick = True
        Me.chkContents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkContents.IntegralHeight = False
        Me.chkContents.Name = "chkContents"
        Me.chkContents.TabIndex = 0
        '
        'grbSearchIn
        '
        Me.grbSearchIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbSearchIn.Controls.Add(Me.chkSearchSets)
        Me.grbSearchIn.Location = New System.Drawing.Point(152, 0)
        Me.grbSearchIn.Name = "grbSearchIn"
        Me.grbSearchIn.Size = New System.Drawing.Size(146, 150)
        Me.grbSearchIn.TabIndex = 1
        Me.grbSearchIn.TabStop = False
        '
        'chkSearchSets
        '
        Me.chkSearchSets.CheckOnClick = True
        Me.chkSearchSets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkSearchSets.IntegralHeight = False
        Me.chkSearchSets.Name = "chkSearchSets"
        Me.chkSearchSets.TabIndex = 0
        '
        'grbOptions
        '
        Me.grbOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbOptions.Controls.Add(Me.chkMatchCase)
        Me.grbOptions.Controls.Add(Me.chkExactPhrase)
        Me.grbOptions.Controls.Add(Me.chkAnyWord)
        Me.grbOptions.Controls.Add(Me.chkShowResultGrid)
        Me.grbOptions.Controls.Add(Me.chkShowHitByRelease)
        Me.grbOptions.Controls.Add(Me.chkShowKeywordIndex)
        Me.grbOptions.Controls.Add(Me.lblHitColor)
        Me.grbOptions.Controls.Add(Me.lblHitColorSample)
        Me.grbOptions.Controls.Add(Me.cmdHitColor)
        Me.grbOptions.Location = New System.Drawing.Point(0, 156)
        Me.grbOptions.Name = "grbOptions"
        Me.grbOptions.Size = New System.Drawing.Size(298, 156)
        Me.grbOptions.TabIndex = 2
        Me.grbOptions.TabStop = False
        '
        'chkMatchCase
        '
        Me.chkMatchCase.Location = New System.Drawing.Point(8, 16)
        Me.chkMatchCase.Name = "chkMatchCase"
        Me.chkMatchCase.Size = New System.Drawing.Size(282, 18)
        Me.chkMatchCase.TabIndex = 0
        '
        'chkExactPhrase
        '
        Me.chkExactPhrase.Location = New System.Drawing.Point(8, 36)
        Me.chkExactPhrase.Name = "chkExactPhrase"
        Me.chkExactPhrase.Size = New System.Drawing.Size(282, 18)
        Me.chkExactPhrase.TabIndex = 1
        '
        'chkAnyWord
        '
        Me.chkAnyWord.Location = New System.Drawing.Point(8, 56)
        Me.chkAnyWord.Name = "chkAnyWord"
        Me.chkAnyWord.Size = New System.Drawing.Size(282, 18)
        Me.chkAnyWord.TabIndex = 2
        '
        'chkShowResultGrid
        '
        Me.chkShowResultGrid.Location = New System.Drawing.Point(8, 76)
        Me.chkShowResultGrid.Name = "chkShowResultGrid"
        Me.chkShowResultGrid.Size = New System.Drawing.Size(282, 18)
        Me.chkShowResultGrid.TabIndex = 3
        '
        'chkShowHitByRelease
        '
        Me.chkShowHitByRelease.Location = New System.Drawing.Point(8, 96)
        Me.chkShowHitByRelease.Name = "chkShowHitByRelease"
        Me.chkShowHitByRelease.Size = New System.Drawing.Size(282, 18)
        Me.chkShowHitByRelease.TabIndex = 4
        '
        'chkShowKeywordIndex
        '
        Me.chkShowKeywordIndex.Location = New System.Drawing.Point(8, 116)
        Me.chkShowKeywordIndex.Name = "chkShowKeywordIndex"
        Me.chkShowKeywordIndex.Size = New System.Drawing.Size(282, 18)
        Me.chkShowKeywordIndex.TabIndex = 5
        '
        'lblHitColor
        '
        Me.lblHitColor.Location = New System.Drawing.Point(8, 136)
        Me.lblHitColor.Name = "lblHitColor"
        Me.lblHitColor.Size = New System.Drawing.Size(104, 16)
        Me.lblHitColor.TabIndex = 6
        '
        'lblHitColorSample
        '
        Me.lblHitColorSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHitColorSample.Location = New System.Drawing.Point(116, 136)
        Me.lblHitColorSample.Name = "lblHitColorSample"
        Me.lblHitColorSample.Size = New System.Drawing.Size(44, 16)
        Me.lblHitColorSample.TabIndex = 7
        '
        'cmdHitColor
        '
        Me.cmdHitColor.Location = New System.Drawing.Point(200, 131)
        Me.cmdHitColor.Name = "cmdHitColor"
        Me.cmdHitColor.Size = New System.Drawing.Size(88, 22)
        Me.cmdHitColor.TabIndex = 8
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(200, 318)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(98, 24)
        Me.cmdSave.TabIndex = 3
        '
        'KB_SearchProperties
        '
        Me.Controls.Add(Me.grbContents)
        Me.Controls.Add(Me.grbSearchIn)
        Me.Controls.Add(Me.grbOptions)
        Me.Controls.Add(Me.cmdSave)
        Me.Name = "KB_SearchProperties"
        Me.Size = New System.Drawing.Size(301, 352)
        Me.grbContents.ResumeLayout(False)
        Me.grbSearchIn.ResumeLayout(False)
        Me.grbOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
