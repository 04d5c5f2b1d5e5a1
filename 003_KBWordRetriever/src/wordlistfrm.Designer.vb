Partial Class wordlistfrm
    Inherits System.Windows.Forms.Form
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(wordlistfrm))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ToolTip1.Active = True
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraWordListStatus = New System.Windows.Forms.GroupBox
        Me.pbWordListStatus = New AxMSComctlLib.AxProgressBar
        Me.lblSearchWordStatus = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblSubFile = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblSubFileName = New System.Windows.Forms.Label
        Me.lblFileParsed = New System.Windows.Forms.Label
        Me.lblMainFile = New System.Windows.Forms.Label
        Me.lblMainFileCount = New System.Windows.Forms.Label
        Me.fraWordListGeneral = New System.Windows.Forms.GroupBox
        Me.lblStartUpErrors = New System.Windows.Forms.Label
        Me.lblWordListCount = New System.Windows.Forms.Label
        Me.lblSWStartUp = New System.Windows.Forms.Label
        Me.fraXMLConvStatus = New System.Windows.Forms.GroupBox
        Me.pbXMLConv = New AxMSComctlLib.AxProgressBar
        Me.lblXMLpbStatus = New System.Windows.Forms.Label
        Me.lblXMLStatus = New System.Windows.Forms.Label
        Me.lblCat = New System.Windows.Forms.Label
        Me.lblCatProcessed = New System.Windows.Forms.Label
        Me.lblCategorie = New System.Windows.Forms.Label
        Me.lblXMLCat = New System.Windows.Forms.Label
        Me.lblXMLFiles = New System.Windows.Forms.Label
        Me.lblXMLFileGen = New System.Windows.Forms.Label
        CType(Me.pbWordListStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbXMLConv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "WordList"
        Me.ClientSize = New System.Drawing.Size(360, 226)
        Me.Location = New System.Drawing.Point(331, 295)
        Me.Icon = CType(resources.GetObject("wordlistfrm.Icon"), System.Drawing.Icon)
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
        Me.Name = "wordlistfrm"
        Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdClose.Text = "Close"
        Me.cmdClose.Enabled = False
        Me.cmdClose.Size = New System.Drawing.Size(97, 25)
        Me.cmdClose.Location = New System.Drawing.Point(120, 200)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.CausesValidation = True
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.TabStop = True
        Me.cmdClose.Name = "cmdClose"
        Me.fraWordListStatus.Size = New System.Drawing.Size(353, 185)
        Me.fraWordListStatus.Location = New System.Drawing.Point(0, 8)
        Me.fraWordListStatus.TabIndex = 4
        Me.fraWordListStatus.Visible = False
        Me.fraWordListStatus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWordListStatus.BackColor = System.Drawing.SystemColors.Control
        Me.fraWordListStatus.Enabled = True
        Me.fraWordListStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWordListStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraWordListStatus.Name = "fraWordListStatus"
        Me.pbWordListStatus.OcxState = CType(resources.GetObject("pbWordListStatus.OcxState"), System.Windows.Forms.AxHost.State)
        Me.pbWordListStatus.Size = New System.Drawing.Size(265, 25)
        Me.pbWordListStatus.Location = New System.Drawing.Point(32, 152)
        Me.pbWordListStatus.TabIndex = 5
        Me.pbWordListStatus.Name = "pbWordListStatus"
        Me.lblSearchWordStatus.Text = "Search Word Creation In Progress....."
        Me.lblSearchWordStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchWordStatus.Size = New System.Drawing.Size(281, 25)
        Me.lblSearchWordStatus.Location = New System.Drawing.Point(8, 8)
        Me.lblSearchWordStatus.TabIndex = 13
        Me.lblSearchWordStatus.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSearchWordStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearchWordStatus.Enabled = True
        Me.lblSearchWordStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearchWordStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearchWordStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearchWordStatus.UseMnemonic = True
        Me.lblSearchWordStatus.Visible = True
        Me.lblSearchWordStatus.AutoSize = False
        Me.lblSearchWordStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSearchWordStatus.Name = "lblSearchWordStatus"
        Me.lblStatus.Text = "Status:"
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Size = New System.Drawing.Size(65, 17)
        Me.lblStatus.Location = New System.Drawing.Point(32, 128)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Enabled = True
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.UseMnemonic = True
        Me.lblStatus.Visible = True
        Me.lblStatus.AutoSize = False
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblStatus.Name = "lblStatus"
        Me.lblSubFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubFile.Size = New System.Drawing.Size(153, 17)
        Me.lblSubFile.Location = New System.Drawing.Point(8, 64)
        Me.lblSubFile.TabIndex = 11
        Me.lblSubFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSubFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubFile.Enabled = True
        Me.lblSubFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubFile.UseMnemonic = True
        Me.lblSubFile.Visible = True
        Me.lblSubFile.AutoSize = False
        Me.lblSubFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSubFile.Name = "lblSubFile"
        Me.lblFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFile.Size = New System.Drawing.Size(145, 25)
        Me.lblFile.Location = New System.Drawing.Point(8, 88)
        Me.lblFile.TabIndex = 10
        Me.lblFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblFile.Enabled = True
        Me.lblFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFile.UseMnemonic = True
        Me.lblFile.Visible = True
        Me.lblFile.AutoSize = False
        Me.lblFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFile.Name = "lblFile"
        Me.lblSubFileName.Size = New System.Drawing.Size(153, 17)
        Me.lblSubFileName.Location = New System.Drawing.Point(160, 64)
        Me.lblSubFileName.TabIndex = 9
        Me.lblSubFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubFileName.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSubFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubFileName.Enabled = True
        Me.lblSubFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubFileName.UseMnemonic = True
        Me.lblSubFileName.Visible = True
        Me.lblSubFileName.AutoSize = False
        Me.lblSubFileName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSubFileName.Name = "lblSubFileName"
        Me.lblFileParsed.Size = New System.Drawing.Size(185, 57)
        Me.lblFileParsed.Location = New System.Drawing.Point(160, 88)
        Me.lblFileParsed.TabIndex = 8
        Me.lblFileParsed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileParsed.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblFileParsed.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileParsed.Enabled = True
        Me.lblFileParsed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileParsed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileParsed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileParsed.UseMnemonic = True
        Me.lblFileParsed.Visible = True
        Me.lblFileParsed.AutoSize = False
        Me.lblFileParsed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFileParsed.Name = "lblFileParsed"
        Me.lblMainFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainFile.Size = New System.Drawing.Size(177, 17)
        Me.lblMainFile.Location = New System.Drawing.Point(8, 40)
        Me.lblMainFile.TabIndex = 7
        Me.lblMainFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblMainFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblMainFile.Enabled = True
        Me.lblMainFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMainFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainFile.UseMnemonic = True
        Me.lblMainFile.Visible = True
        Me.lblMainFile.AutoSize = False
        Me.lblMainFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMainFile.Name = "lblMainFile"
        Me.lblMainFileCount.Size = New System.Drawing.Size(57, 17)
        Me.lblMainFileCount.Location = New System.Drawing.Point(184, 40)
        Me.lblMainFileCount.TabIndex = 6
        Me.lblMainFileCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainFileCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblMainFileCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblMainFileCount.Enabled = True
        Me.lblMainFileCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMainFileCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainFileCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainFileCount.UseMnemonic = True
        Me.lblMainFileCount.Visible = True
        Me.lblMainFileCount.AutoSize = False
        Me.lblMainFileCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMainFileCount.Name = "lblMainFileCount"
        Me.fraWordListGeneral.Size = New System.Drawing.Size(353, 185)
        Me.fraWordListGeneral.Location = New System.Drawing.Point(0, 8)
        Me.fraWordListGeneral.TabIndex = 1
        Me.fraWordListGeneral.Visible = False
        Me.fraWordListGeneral.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWordListGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.fraWordListGeneral.Enabled = True
        Me.fraWordListGeneral.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWordListGeneral.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraWordListGeneral.Name = "fraWordListGeneral"
        Me.lblStartUpErrors.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartUpErrors.Size = New System.Drawing.Size(241, 25)
        Me.lblStartUpErrors.Location = New System.Drawing.Point(8, 72)
        Me.lblStartUpErrors.TabIndex = 14
        Me.lblStartUpErrors.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStartUpErrors.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartUpErrors.Enabled = True
        Me.lblStartUpErrors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartUpErrors.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartUpErrors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartUpErrors.UseMnemonic = True
        Me.lblStartUpErrors.Visible = True
        Me.lblStartUpErrors.AutoSize = False
        Me.lblStartUpErrors.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblStartUpErrors.Name = "lblStartUpErrors"
        Me.lblWordListCount.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWordListCount.Size = New System.Drawing.Size(5, 16)
        Me.lblWordListCount.Location = New System.Drawing.Point(8, 120)
        Me.lblWordListCount.TabIndex = 3
        Me.lblWordListCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblWordListCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblWordListCount.Enabled = True
        Me.lblWordListCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWordListCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWordListCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWordListCount.UseMnemonic = True
        Me.lblWordListCount.Visible = True
        Me.lblWordListCount.AutoSize = True
        Me.lblWordListCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblWordListCount.Name = "lblWordListCount"
        Me.lblSWStartUp.Text = "Search Word Creation in Progress..."
        Me.lblSWStartUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSWStartUp.Size = New System.Drawing.Size(281, 49)
        Me.lblSWStartUp.Location = New System.Drawing.Point(8, 16)
        Me.lblSWStartUp.TabIndex = 2
        Me.lblSWStartUp.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSWStartUp.BackColor = System.Drawing.SystemColors.Control
        Me.lblSWStartUp.Enabled = True
        Me.lblSWStartUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSWStartUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSWStartUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSWStartUp.UseMnemonic = True
        Me.lblSWStartUp.Visible = True
        Me.lblSWStartUp.AutoSize = False
        Me.lblSWStartUp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSWStartUp.Name = "lblSWStartUp"
        Me.fraXMLConvStatus.Size = New System.Drawing.Size(353, 185)
        Me.fraXMLConvStatus.Location = New System.Drawing.Point(0, 8)
        Me.fraXMLConvStatus.TabIndex = 15
        Me.fraXMLConvStatus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraXMLConvStatus.BackColor = System.Drawing.SystemColors.Control
        Me.fraXMLConvStatus.Enabled = True
        Me.fraXMLConvStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraXMLConvStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraXMLConvStatus.Visible = True
        Me.fraXMLConvStatus.Name = "fraXMLConvStatus"
        Me.pbXMLConv.OcxState = CType(resources.GetObject("pbXMLConv.OcxState"), System.Windows.Forms.AxHost.State)
        Me.pbXMLConv.Size = New System.Drawing.Size(305, 25)
        Me.pbXMLConv.Location = New System.Drawing.Point(8, 152)
        Me.pbXMLConv.TabIndex = 23
        Me.pbXMLConv.Name = "pbXMLConv"
        Me.lblXMLpbStatus.Text = "Status:"
        Me.lblXMLpbStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLpbStatus.Size = New System.Drawing.Size(81, 17)
        Me.lblXMLpbStatus.Location = New System.Drawing.Point(8, 136)
        Me.lblXMLpbStatus.TabIndex = 24
        Me.lblXMLpbStatus.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblXMLpbStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblXMLpbStatus.Enabled = True
        Me.lblXMLpbStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXMLpbStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLpbStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLpbStatus.UseMnemonic = True
        Me.lblXMLpbStatus.Visible = True
        Me.lblXMLpbStatus.AutoSize = False
        Me.lblXMLpbStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblXMLpbStatus.Name = "lblXMLpbStatus"
        Me.lblXMLStatus.Text = "Generating XML Files....."
        Me.lblXMLStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLStatus.Size = New System.Drawing.Size(185, 17)
        Me.lblXMLStatus.Location = New System.Drawing.Point(8, 24)
        Me.lblXMLStatus.TabIndex = 22
        Me.lblXMLStatus.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblXMLStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblXMLStatus.Enabled = True
        Me.lblXMLStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXMLStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLStatus.UseMnemonic = True
        Me.lblXMLStatus.Visible = True
        Me.lblXMLStatus.AutoSize = False
        Me.lblXMLStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblXMLStatus.Name = "lblXMLStatus"
        Me.lblCat.Text = "No Of Categories                     :"
        Me.lblCat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCat.Size = New System.Drawing.Size(193, 17)
        Me.lblCat.Location = New System.Drawing.Point(8, 56)
        Me.lblCat.TabIndex = 21
        Me.lblCat.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCat.BackColor = System.Drawing.SystemColors.Control
        Me.lblCat.Enabled = True
        Me.lblCat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCat.UseMnemonic = True
        Me.lblCat.Visible = True
        Me.lblCat.AutoSize = False
        Me.lblCat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCat.Name = "lblCat"
        Me.lblCatProcessed.Text = "No Of Categories Proccessed    :"
        Me.lblCatProcessed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCatProcessed.Size = New System.Drawing.Size(193, 17)
        Me.lblCatProcessed.Location = New System.Drawing.Point(8, 80)
        Me.lblCatProcessed.TabIndex = 20
        Me.lblCatProcessed.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCatProcessed.BackColor = System.Drawing.SystemColors.Control
        Me.lblCatProcessed.Enabled = True
        Me.lblCatProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCatProcessed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCatProcessed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCatProcessed.UseMnemonic = True
        Me.lblCatProcessed.Visible = True
        Me.lblCatProcessed.AutoSize = False
        Me.lblCatProcessed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCatProcessed.Name = "lblCatProcessed"
        Me.lblCategorie.Text = "Current Category                      :"
        Me.lblCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCategorie.Size = New System.Drawing.Size(193, 17)
        Me.lblCategorie.Location = New System.Drawing.Point(8, 104)
        Me.lblCategorie.TabIndex = 19
        Me.lblCategorie.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCategorie.BackColor = System.Drawing.SystemColors.Control
        Me.lblCategorie.Enabled = True
        Me.lblCategorie.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCategorie.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCategorie.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCategorie.UseMnemonic = True
        Me.lblCategorie.Visible = True
        Me.lblCategorie.AutoSize = False
        Me.lblCategorie.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCategorie.Name = "lblCategorie"
        Me.lblXMLCat.Size = New System.Drawing.Size(81, 17)
        Me.lblXMLCat.Location = New System.Drawing.Point(208, 56)
        Me.lblXMLCat.TabIndex = 18
        Me.lblXMLCat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLCat.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblXMLCat.BackColor = System.Drawing.SystemColors.Control
        Me.lblXMLCat.Enabled = True
        Me.lblXMLCat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXMLCat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLCat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLCat.UseMnemonic = True
        Me.lblXMLCat.Visible = True
        Me.lblXMLCat.AutoSize = False
        Me.lblXMLCat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblXMLCat.Name = "lblXMLCat"
        Me.lblXMLFiles.Text = "0"
        Me.lblXMLFiles.Size = New System.Drawing.Size(81, 17)
        Me.lblXMLFiles.Location = New System.Drawing.Point(208, 80)
        Me.lblXMLFiles.TabIndex = 17
        Me.lblXMLFiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLFiles.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblXMLFiles.BackColor = System.Drawing.SystemColors.Control
        Me.lblXMLFiles.Enabled = True
        Me.lblXMLFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXMLFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLFiles.UseMnemonic = True
        Me.lblXMLFiles.Visible = True
        Me.lblXMLFiles.AutoSize = False
        Me.lblXMLFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblXMLFiles.Name = "lblXMLFiles"
        Me.lblXMLFileGen.Size = New System.Drawing.Size(81, 17)
        Me.lblXMLFileGen.Location = New System.Drawing.Point(208, 104)
        Me.lblXMLFileGen.TabIndex = 16
        Me.lblXMLFileGen.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLFileGen.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblXMLFileGen.BackColor = System.Drawing.SystemColors.Control
        Me.lblXMLFileGen.Enabled = True
        Me.lblXMLFileGen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXMLFileGen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLFileGen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLFileGen.UseMnemonic = True
        Me.lblXMLFileGen.Visible = True
        Me.lblXMLFileGen.AutoSize = False
        Me.lblXMLFileGen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblXMLFileGen.Name = "lblXMLFileGen"
        Me.Controls.Add(cmdClose)
        Me.Controls.Add(fraWordListStatus)
        Me.Controls.Add(fraWordListGeneral)
        Me.Controls.Add(fraXMLConvStatus)
        Me.fraWordListStatus.Controls.Add(pbWordListStatus)
        Me.fraWordListStatus.Controls.Add(lblSearchWordStatus)
        Me.fraWordListStatus.Controls.Add(lblStatus)
        Me.fraWordListStatus.Controls.Add(lblSubFile)
        Me.fraWordListStatus.Controls.Add(lblFile)
        Me.fraWordListStatus.Controls.Add(lblSubFileName)
        Me.fraWordListStatus.Controls.Add(lblFileParsed)
        Me.fraWordListStatus.Controls.Add(lblMainFile)
        Me.fraWordListStatus.Controls.Add(lblMainFileCount)
        Me.fraWordListGeneral.Controls.Add(lblStartUpErrors)
        Me.fraWordListGeneral.Controls.Add(lblWordListCount)
        Me.fraWordListGeneral.Controls.Add(lblSWStartUp)
        Me.fraXMLConvStatus.Controls.Add(pbXMLConv)
        Me.fraXMLConvStatus.Controls.Add(lblXMLpbStatus)
        Me.fraXMLConvStatus.Controls.Add(lblXMLStatus)
        Me.fraXMLConvStatus.Controls.Add(lblCat)
        Me.fraXMLConvStatus.Controls.Add(lblCatProcessed)
        Me.fraXMLConvStatus.Controls.Add(lblCategorie)
        Me.fraXMLConvStatus.Controls.Add(lblXMLCat)
        Me.fraXMLConvStatus.Controls.Add(lblXMLFiles)
        Me.fraXMLConvStatus.Controls.Add(lblXMLFileGen)
        CType(Me.pbXMLConv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbWordListStatus, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents pbWordListStatus As AxMSComctlLib.AxProgressBar
    Public WithEvents lblSearchWordStatus As System.Windows.Forms.Label
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents lblSubFile As System.Windows.Forms.Label
    Public WithEvents lblFile As System.Windows.Forms.Label
    Public WithEvents lblSubFileName As System.Windows.Forms.Label
    Public WithEvents lblFileParsed As System.Windows.Forms.Label
    Public WithEvents lblMainFile As System.Windows.Forms.Label
    Public WithEvents lblMainFileCount As System.Windows.Forms.Label
    Public WithEvents fraWordListStatus As System.Windows.Forms.GroupBox
    Public WithEvents lblStartUpErrors As System.Windows.Forms.Label
    Public WithEvents lblWordListCount As System.Windows.Forms.Label
    Public WithEvents lblSWStartUp As System.Windows.Forms.Label
    Public WithEvents fraWordListGeneral As System.Windows.Forms.GroupBox
    Public WithEvents pbXMLConv As AxMSComctlLib.AxProgressBar
    Public WithEvents lblXMLpbStatus As System.Windows.Forms.Label
    Public WithEvents lblXMLStatus As System.Windows.Forms.Label
    Public WithEvents lblCat As System.Windows.Forms.Label
    Public WithEvents lblCatProcessed As System.Windows.Forms.Label
    Public WithEvents lblCategorie As System.Windows.Forms.Label
    Public WithEvents lblXMLCat As System.Windows.Forms.Label
    Public WithEvents lblXMLFiles As System.Windows.Forms.Label
    Public WithEvents lblXMLFileGen As System.Windows.Forms.Label
    Public WithEvents fraXMLConvStatus As System.Windows.Forms.GroupBox
#End Region
End Class
