Partial Class frmAddNode
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Static bDisposed As Boolean
        If Disposing Then
            If Not bDisposed Then
                bDisposed = True
            End If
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
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddNode))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtKeyWord = New System.Windows.Forms.TextBox
        Me.fraSearchKW = New System.Windows.Forms.GroupBox
        Me.cmdCancelKW = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lstKW = New System.Windows.Forms.ListBox
        Me.lblAssignKW = New System.Windows.Forms.Label
        Me.lblEnterKW = New System.Windows.Forms.Label
        Me.cmndlgFileOpen = New AxMSComDlg.AxCommonDialog
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.frmAdd = New System.Windows.Forms.GroupBox
        Me.optRootOfFav = New System.Windows.Forms.RadioButton
        Me.optAtSameLevel = New System.Windows.Forms.RadioButton
        Me.optWithinCurSel = New System.Windows.Forms.RadioButton
        Me.frmName = New System.Windows.Forms.GroupBox
        Me.optRenameDoc = New System.Windows.Forms.RadioButton
        Me.optSourceDocName = New System.Windows.Forms.RadioButton
        Me.txtDocName = New System.Windows.Forms.TextBox
        Me.frmSelect = New System.Windows.Forms.GroupBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.optCopyToLocalFavLoc = New System.Windows.Forms.RadioButton
        Me.optLinkToCurLoc = New System.Windows.Forms.RadioButton
        Me.txtDocument = New System.Windows.Forms.TextBox
        Me.fraSearchKW.SuspendLayout()
        CType(Me.cmndlgFileOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmAdd.SuspendLayout()
        Me.frmName.SuspendLayout()
        Me.frmSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtKeyWord
        '
        Me.txtKeyWord.AcceptsReturn = True
        Me.txtKeyWord.AutoSize = False
        Me.txtKeyWord.BackColor = System.Drawing.SystemColors.Window
        Me.txtKeyWord.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtKeyWord.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKeyWord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKeyWord.Location = New System.Drawing.Point(7, 40)
        Me.txtKeyWord.MaxLength = 0
        Me.txtKeyWord.Name = "txtKeyWord"
        Me.txtKeyWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtKeyWord.Size = New System.Drawing.Size(281, 19)
        Me.txtKeyWord.TabIndex = 17
        Me.txtKeyWord.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtKeyWord, KBFav_General.objResource.getString("str7567"))
        '
        'fraSearchKW
        '
        Me.fraSearchKW.BackColor = System.Drawing.SystemColors.Control
        Me.fraSearchKW.Controls.Add(Me.cmdCancelKW)
        Me.fraSearchKW.Controls.Add(Me.cmdDelete)
        Me.fraSearchKW.Controls.Add(Me.cmdAdd)
        Me.fraSearchKW.Controls.Add(Me.txtKeyWord)
        Me.fraSearchKW.Controls.Add(Me.lstKW)
        Me.fraSearchKW.Controls.Add(Me.lblAssignKW)
        Me.fraSearchKW.Controls.Add(Me.lblEnterKW)
        Me.fraSearchKW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSearchKW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSearchKW.Location = New System.Drawing.Point(320, 4)
        Me.fraSearchKW.Name = "fraSearchKW"
        Me.fraSearchKW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSearchKW.Size = New System.Drawing.Size(296, 293)
        Me.fraSearchKW.TabIndex = 15
        Me.fraSearchKW.TabStop = False
        Me.fraSearchKW.Text = " Search Keywords "
        '
        'cmdCancelKW
        '
        Me.cmdCancelKW.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelKW.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelKW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelKW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelKW.Location = New System.Drawing.Point(200, 72)
        Me.cmdCancelKW.Name = "cmdCancelKW"
        Me.cmdCancelKW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelKW.Size = New System.Drawing.Size(88, 25)
        Me.cmdCancelKW.TabIndex = 21
        Me.cmdCancelKW.Text = "C&lear"
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(104, 72)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(88, 25)
        Me.cmdDelete.TabIndex = 20
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(8, 72)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(88, 25)
        Me.cmdAdd.TabIndex = 19
        Me.cmdAdd.Text = "&Add"
        '
        'lstKW
        '
        Me.lstKW.BackColor = System.Drawing.SystemColors.Window
        Me.lstKW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstKW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstKW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstKW.Location = New System.Drawing.Point(7, 134)
        Me.lstKW.Name = "lstKW"
        Me.lstKW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstKW.Size = New System.Drawing.Size(281, 147)
        Me.lstKW.TabIndex = 16
        '
        'lblAssignKW
        '
        Me.lblAssignKW.BackColor = System.Drawing.SystemColors.Control
        Me.lblAssignKW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAssignKW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignKW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAssignKW.Location = New System.Drawing.Point(5, 112)
        Me.lblAssignKW.Name = "lblAssignKW"
        Me.lblAssignKW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAssignKW.Size = New System.Drawing.Size(283, 17)
        Me.lblAssignKW.TabIndex = 22
        Me.lblAssignKW.Text = "Assigned Keywords:"
        '
        'lblEnterKW
        '
        Me.lblEnterKW.BackColor = System.Drawing.SystemColors.Control
        Me.lblEnterKW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEnterKW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnterKW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEnterKW.Location = New System.Drawing.Point(5, 24)
        Me.lblEnterKW.Name = "lblEnterKW"
        Me.lblEnterKW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEnterKW.Size = New System.Drawing.Size(259, 17)
        Me.lblEnterKW.TabIndex = 18
        Me.lblEnterKW.Text = "Enter keywords:"
        '
        'cmndlgFileOpen
        '
        Me.cmndlgFileOpen.Enabled = True
        Me.cmndlgFileOpen.Location = New System.Drawing.Point(8, 304)
        Me.cmndlgFileOpen.Name = "cmndlgFileOpen"
        Me.cmndlgFileOpen.OcxState = CType(resources.GetObject("cmndlgFileOpen.OcxState"), System.Windows.Forms.AxHost.State)
        Me.cmndlgFileOpen.Size = New System.Drawing.Size(32, 32)
        Me.cmndlgFileOpen.TabIndex = 16
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(472, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(88, 25)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(384, 304)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(88, 25)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "&Ok"
        '
        'frmAdd
        '
        Me.frmAdd.BackColor = System.Drawing.SystemColors.Control
        Me.frmAdd.Controls.Add(Me.optRootOfFav)
        Me.frmAdd.Controls.Add(Me.optAtSameLevel)
        Me.frmAdd.Controls.Add(Me.optWithinCurSel)
        Me.frmAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmAdd.Location = New System.Drawing.Point(8, 207)
        Me.frmAdd.Name = "frmAdd"
        Me.frmAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmAdd.Size = New System.Drawing.Size(304, 91)
        Me.frmAdd.TabIndex = 9
        Me.frmAdd.TabStop = False
        Me.frmAdd.Text = " Add Document "
        '
        'optRootOfFav
        '
        Me.optRootOfFav.BackColor = System.Drawing.SystemColors.Control
        Me.optRootOfFav.Checked = True
        Me.optRootOfFav.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRootOfFav.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRootOfFav.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRootOfFav.Location = New System.Drawing.Point(8, 67)
        Me.optRootOfFav.Name = "optRootOfFav"
        Me.optRootOfFav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRootOfFav.Size = New System.Drawing.Size(288, 17)
        Me.optRootOfFav.TabIndex = 12
        Me.optRootOfFav.TabStop = True
        Me.optRootOfFav.Text = "At root of favorites"
        '
        'optAtSameLevel
        '
        Me.optAtSameLevel.BackColor = System.Drawing.SystemColors.Control
        Me.optAtSameLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAtSameLevel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAtSameLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAtSameLevel.Location = New System.Drawing.Point(8, 43)
        Me.optAtSameLevel.Name = "optAtSameLevel"
        Me.optAtSameLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAtSameLevel.Size = New System.Drawing.Size(288, 17)
        Me.optAtSameLevel.TabIndex = 11
        Me.optAtSameLevel.TabStop = True
        Me.optAtSameLevel.Text = "At same level as current selection"
        '
        'optWithinCurSel
        '
        Me.optWithinCurSel.BackColor = System.Drawing.SystemColors.Control
        Me.optWithinCurSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWithinCurSel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWithinCurSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWithinCurSel.Location = New System.Drawing.Point(8, 19)
        Me.optWithinCurSel.Name = "optWithinCurSel"
        Me.optWithinCurSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWithinCurSel.Size = New System.Drawing.Size(288, 17)
        Me.optWithinCurSel.TabIndex = 10
        Me.optWithinCurSel.TabStop = True
        Me.optWithinCurSel.Text = "Within current selection"
        '
        'frmName
        '
        Me.frmName.BackColor = System.Drawing.SystemColors.Control
        Me.frmName.Controls.Add(Me.optRenameDoc)
        Me.frmName.Controls.Add(Me.optSourceDocName)
        Me.frmName.Controls.Add(Me.txtDocName)
        Me.frmName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmName.Location = New System.Drawing.Point(8, 99)
        Me.frmName.Name = "frmName"
        Me.frmName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmName.Size = New System.Drawing.Size(304, 102)
        Me.frmName.TabIndex = 5
        Me.frmName.TabStop = False
        Me.frmName.Text = " Name Document "
        '
        'optRenameDoc
        '
        Me.optRenameDoc.BackColor = System.Drawing.SystemColors.Control
        Me.optRenameDoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRenameDoc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRenameDoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRenameDoc.Location = New System.Drawing.Point(8, 40)
        Me.optRenameDoc.Name = "optRenameDoc"
        Me.optRenameDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRenameDoc.Size = New System.Drawing.Size(288, 20)
        Me.optRenameDoc.TabIndex = 7
        Me.optRenameDoc.TabStop = True
        Me.optRenameDoc.Text = "Rename document"
        '
        'optSourceDocName
        '
        Me.optSourceDocName.BackColor = System.Drawing.SystemColors.Control
        Me.optSourceDocName.Checked = True
        Me.optSourceDocName.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSourceDocName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSourceDocName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSourceDocName.Location = New System.Drawing.Point(8, 16)
        Me.optSourceDocName.Name = "optSourceDocName"
        Me.optSourceDocName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSourceDocName.Size = New System.Drawing.Size(288, 20)
        Me.optSourceDocName.TabIndex = 6
        Me.optSourceDocName.TabStop = True
        Me.optSourceDocName.Text = "Use source document name"
        '
        'txtDocName
        '
        Me.txtDocName.AcceptsReturn = True
        Me.txtDocName.AutoSize = False
        Me.txtDocName.BackColor = System.Drawing.SystemColors.Window
        Me.txtDocName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDocName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDocName.Location = New System.Drawing.Point(8, 64)
        Me.txtDocName.MaxLength = 0
        Me.txtDocName.Name = "txtDocName"
        Me.txtDocName.ReadOnly = True
        Me.txtDocName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDocName.Size = New System.Drawing.Size(288, 23)
        Me.txtDocName.TabIndex = 8
        Me.txtDocName.Text = ""
        '
        'frmSelect
        '
        Me.frmSelect.BackColor = System.Drawing.SystemColors.Control
        Me.frmSelect.Controls.Add(Me.cmdBrowse)
        Me.frmSelect.Controls.Add(Me.optCopyToLocalFavLoc)
        Me.frmSelect.Controls.Add(Me.optLinkToCurLoc)
        Me.frmSelect.Controls.Add(Me.txtDocument)
        Me.frmSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmSelect.Location = New System.Drawing.Point(8, 4)
        Me.frmSelect.Name = "frmSelect"
        Me.frmSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmSelect.Size = New System.Drawing.Size(304, 93)
        Me.frmSelect.TabIndex = 0
        Me.frmSelect.TabStop = False
        Me.frmSelect.Text = " Select Document to Add "
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(208, 16)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(88, 25)
        Me.cmdBrowse.TabIndex = 4
        Me.cmdBrowse.Text = "&Browse"
        '
        'optCopyToLocalFavLoc
        '
        Me.optCopyToLocalFavLoc.BackColor = System.Drawing.SystemColors.Control
        Me.optCopyToLocalFavLoc.Checked = True
        Me.optCopyToLocalFavLoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCopyToLocalFavLoc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCopyToLocalFavLoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCopyToLocalFavLoc.Location = New System.Drawing.Point(8, 68)
        Me.optCopyToLocalFavLoc.Name = "optCopyToLocalFavLoc"
        Me.optCopyToLocalFavLoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCopyToLocalFavLoc.Size = New System.Drawing.Size(288, 17)
        Me.optCopyToLocalFavLoc.TabIndex = 3
        Me.optCopyToLocalFavLoc.TabStop = True
        Me.optCopyToLocalFavLoc.Text = "Copy to local favorites location"
        '
        'optLinkToCurLoc
        '
        Me.optLinkToCurLoc.BackColor = System.Drawing.SystemColors.Control
        Me.optLinkToCurLoc.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLinkToCurLoc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLinkToCurLoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLinkToCurLoc.Location = New System.Drawing.Point(8, 44)
        Me.optLinkToCurLoc.Name = "optLinkToCurLoc"
        Me.optLinkToCurLoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLinkToCurLoc.Size = New System.Drawing.Size(288, 17)
        Me.optLinkToCurLoc.TabIndex = 2
        Me.optLinkToCurLoc.TabStop = True
        Me.optLinkToCurLoc.Text = "Link to current location"
        '
        'txtDocument
        '
        Me.txtDocument.AcceptsReturn = True
        Me.txtDocument.AutoSize = False
        Me.txtDocument.BackColor = System.Drawing.SystemColors.Window
        Me.txtDocument.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDocument.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocument.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDocument.Location = New System.Drawing.Point(8, 19)
        Me.txtDocument.MaxLength = 0
        Me.txtDocument.Name = "txtDocument"
        Me.txtDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDocument.Size = New System.Drawing.Size(192, 21)
        Me.txtDocument.TabIndex = 1
        Me.txtDocument.Text = ""
        '
        'frmAddNode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(626, 338)
        Me.Controls.Add(Me.fraSearchKW)
        Me.Controls.Add(Me.cmndlgFileOpen)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.frmAdd)
        Me.Controls.Add(Me.frmName)
        Me.Controls.Add(Me.frmSelect)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddNode"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Knowledge Builder Favorites Management"
        Me.fraSearchKW.ResumeLayout(False)
        CType(Me.cmndlgFileOpen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmAdd.ResumeLayout(False)
        Me.frmName.ResumeLayout(False)
        Me.frmSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents fraSearchKW As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancelKW As System.Windows.Forms.Button
    Public WithEvents cmndlgFileOpen As AxMSComDlg.AxCommonDialog
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblEnterKW As System.Windows.Forms.Label
    Public WithEvents optRootOfFav As System.Windows.Forms.RadioButton
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents optAtSameLevel As System.Windows.Forms.RadioButton
    Public WithEvents optWithinCurSel As System.Windows.Forms.RadioButton
    Public WithEvents frmAdd As System.Windows.Forms.GroupBox
    Public WithEvents txtKeyWord As System.Windows.Forms.TextBox
    Public WithEvents optRenameDoc As System.Windows.Forms.RadioButton
    Public WithEvents optSourceDocName As System.Windows.Forms.RadioButton
    Public WithEvents txtDocName As System.Windows.Forms.TextBox
    Public WithEvents lstKW As System.Windows.Forms.ListBox
    Public WithEvents frmName As System.Windows.Forms.GroupBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents lblAssignKW As System.Windows.Forms.Label
    Public WithEvents optLinkToCurLoc As System.Windows.Forms.RadioButton
    Public WithEvents txtDocument As System.Windows.Forms.TextBox
    Public WithEvents frmSelect As System.Windows.Forms.GroupBox
    Public WithEvents optCopyToLocalFavLoc As System.Windows.Forms.RadioButton
#End Region
End Class
