' Hosts the contents tree, search, favourites and preferences child controls in one tabbed
' control, and exposes them to a COM host through the control's interface and events. The
' constructor marks the hosting process and sizes the tree for the screen DPI. The Load handler
' then fills localized captions, loads each child control and applies the stored font, colour and
' icon settings. Events raised by the children are relayed outward as this control's own events or
' routed to a sibling control. Font, colour and keyword-load state is shared through module-level
' variables such as gstr_Currentfont, gstr_Currentcolor and mbIsKeyWordsLoaded.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' With ClassInterfaceType.None, COM clients see only the implemented KBInterface;
''' ComSourceInterfaces exposes the events declared here through ControlEvents.
''' </summary>
<System.Runtime.InteropServices.ComSourceInterfaces(GetType(ControlEvents)), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> Public Class KB_Master
    Inherits System.Windows.Forms.UserControl
    Implements KBInterface

    ''' <summary>
    ''' DPI reported by CRegistry when the control is built; the tree is resized only when it
    ''' differs from gINT_STANDARD_DPI.
    ''' </summary>
    Public mintDPIValue As Integer

    ''' <summary>
    ''' Raised with the path and bookmark passed on from the tree, favourites or search child, so
    ''' the host performs all navigation.
    ''' </summary>
    Public Event navigatepage(ByVal spath As String, ByVal sbookmark As String)
    Public Event LocateInContents(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtContentsTabClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtMasterLoaded(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtResultItemSelected(ByVal Sender As Object, ByVal e As System.EventArgs)

	Public Sub New()
		MyBase.New()

        ' The parent marker is set before SetResource and InitializeComponent run;
        ' CboSelection_SelectedIndexChanged later compares cWebInfo.miParent with the same
        ' mintWebParentValue to disable the info group.
        If System.Diagnostics.Process.GetCurrentProcess.ProcessName.CompareTo(gWEB_PARENT) = 0 Then
            'This IE process hosts the delivery engine
            Dim objWebInfo As New KB_Utilities.cWebInfo

            objWebInfo.SetKBParent(mintWebParentValue)
        End If

        'Set the resource variable based on delivery enivronment
        SetResource()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		Dim objreg As New KB_Utilities.CRegistry
        Dim dHeight As Double
        Dim intHeight As Integer
        Dim intWidth As Integer


        'Get the current DPI value
        mintDPIValue = objreg.GetCurrentDPIValue
        If mintDPIValue <> gINT_STANDARD_DPI Then
            ' The ratio is standard over current DPI, so it falls below 1 when the current DPI is
            ' higher than the standard.
            dHeight = gINT_STANDARD_DPI / mintDPIValue

            ' This implies the user has enlarged the font/selected a different DPI value from the Windows setting
            If dHeight < 1 Then
                ' Example: with a ratio of 0.8 and a tree width of 200, dHeight is 160, the new
                ' height is 340 and the new width is 160 minus the DPI difference.
                dHeight = dHeight * Me.KB_TreeView.Size.Width
                ' Option Strict Off lets these Double results go into Integers with implicit
                ' rounding to the nearest whole number.
                intHeight = ((dHeight * 2) + 20)
                intWidth = (dHeight) - (mintDPIValue - gINT_STANDARD_DPI)
                Me.KB_TreeView.Size = New System.Drawing.Size(intWidth, intHeight)
            Else
                ' Here the DPI difference is negative, so adding it and then subtracting it again
                ' below leaves the width at ratio times width. Example: ratio 1.25 and width 200
                ' give a width of 250 and a height of 500 plus twice the difference.
                dHeight = (dHeight * Me.KB_TreeView.Size.Width) + (mintDPIValue - gINT_STANDARD_DPI)

                intHeight = (dHeight * 2)
                intWidth = (dHeight) - (mintDPIValue - gINT_STANDARD_DPI)
                Me.KB_TreeView.Size = New System.Drawing.Size(intWidth, intHeight)
            End If

        End If

    End Sub

#Region "Master Events..."

	''' <summary>
	''' The order matters: captions and the combo first, then each child's InitialLoad, and only
	''' then the stored preferences, because GetFromUtilities pushes font and colour into the
	''' already loaded children. evtMasterLoaded is raised last and is skipped if any step throws.
	''' </summary>
	Private Sub KB_Master_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
            'Load Components
            LoadResources()
            KB_TreeView.InitialLoad()
            KB_Favorites.InitialLoad()
            KB_SearchProperties.InitialLoad()
            GetFromUtilities()


            RaiseEvent evtMasterLoaded(Me, Nothing)
		Catch ex As Exception
			MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
		End Try
	End Sub

    Private Sub LoadResources()
        Try
            Dim objSystem As New KB_Utilities.CSystemInfo
            Dim objClient As New KB_Utilities.CHKLMKBuilder

            ' Tabs are addressed by position, so the four tab pages must stay in the order
            ' contents, search, favourites, preferences.
            TabControl.Controls(0).Text = objResource.getString("str" & gSTR_CONTENT_TAB)
            TabControl.Controls(1).Text = objResource.getString("str" & gSTR_SEARECH_TAB)
            TabControl.Controls(2).Text = objResource.getString("str" & gSTR_FAVOURITE_TAB)
            TabControl.Controls(3).Text = objResource.getString("str" & gSTR_PREFERENCE_TAB)
            cmdDetails.Text = objResource.getString("str" & gSTRDETAILS)
            CboSelection.Items.Add(objResource.getString("str" & gSTR_CONTENTS_SEARCH))
            CboSelection.Items.Add(objResource.getString("str" & gSTR_ACCESSIBILITY))
            ' Moving from no selection to index 1 raises CboSelection_SelectedIndexChanged, so the
            ' font and colour page is shown by default.
            CboSelection.SelectedIndex = 1
            grbFont.Text = objResource.getString("str" & gSTR_FONTSETTINGS)
            grbColor.Text = objResource.getString("str" & gSTR_BACK_COLOR_SETTINGS)
            grbKnowledgeInfo.Text = objResource.getString("str" & gSTR_KBT_INFO)
            chkShowIcons.Text = objResource.getString("str" & gSTR_SHOW_ICONS)
            cmdSave.Text = objResource.getString("str" & gSTR_SAVE_SETTINGS)
            cmdRestore.Text = objResource.getString("str" & gSTR_RESTORE)
            cmdFontChange.Text = objResource.getString("str" & gSTR_CHANGE)
            cmdColorChange.Text = objResource.getString("str" & gSTR_CHANGECOLOR)
            lblSelectPrefPg.Text = objResource.getString("str" & gSTR_SELECT_PREF_PAGE_CONF)
            lblFont.Text = objResource.getString("str" & gSTR_FONT)
            lblFontStyle.Text = objResource.getString("str" & gSTR_FONT_STYLE)
            lblFontSize.Text = objResource.getString("str" & gSTR_FONT_SIZE)
            lblbackground.Text = objResource.getString("str" & gSTR_BACKGROUND)
            lblKbTInfoKB.Text = gSTR_KNOWLEDGE_BUILDER
            lblKBTInfoUtility.Text = gSTR_KBSAU
            lblKBTInfoDeveloper.Text = gSTR_KBDEVELOPER
            lblKbTInfoBackup.Text = gSTR_BRU
            ' The first version comes from the file found at the client path plus gstrBINFOLDER
            ' plus gstrSTARTAPP; the other three come straight from CSystemInfo.
            lblVersion1.Text = objSystem.FileVersion(objClient.ClientPath & gstrBINFOLDER & gstrSTARTAPP)
            lblversion2.Text = objSystem.KBSystemAdminVersion
            lblversion3.Text = objSystem.KBDeveloperVersion
            lblversion4.Text = objSystem.KBBRUVersion
            ' Starting colour; GetFromUtilities replaces it only when the stored colour differs
            ' from the default.
            gstr_Currentcolor = gSTR_DEFAULTCOLOR

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "Master Tools..."
    Public WriteOnly Property WebBrowserControl() As Object
        Set(ByVal Value As Object)


            ' Any error while passing the browser to the search control is dropped without a
            ' message.
            Try
                KB_SearchOCX.WebBrowserControl = Value

            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Function ExpandTree(ByVal vstrFullLink As String, Optional ByVal vbHelp As Boolean = True, Optional ByVal bFavIncontents As Boolean = False) As Boolean
        ' If the tree call throws, the message is shown and the function returns its default,
        ' False.
        Try
            Return KB_TreeView.ExpandTree(vstrFullLink, vbHelp, bFavIncontents)

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Public Sub stopSearch()
        Try
            KB_SearchOCX.stopSearch()

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "Master Manipulation..."

    Private Sub TabControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.Click

        Try
            ' Click fires only for user clicks on the tab strip, so selecting a tab from code does
            ' not reach this handler.
            Select Case TabControl.SelectedIndex
                Case 0
                    RaiseEvent evtContentsTabClicked(Me, Nothing)
                Case 1
                    ' Resetting the search child's previous index to -1 on every visit to the
                    ' Search tab.
                    KB_Search.KB_SearchOCX.mlngPrevIndex = -1
                    ' Keywords are loaded lazily on the first Search tab click. The flag is
                    ' cleared by evtSearchLoadBookSetsSearchWords and RefreshDeliveryEngine, and
                    ' set by initiateSearch, so the next click reloads only when needed.
                    If mbIsKeyWordsLoaded = False Then
                        KB_SearchOCX.TargetFrame = vbNullString
                        KB_SearchOCX.InitialLoad()
                        KB_SearchOCX.SearchString("")
                        mbIsKeyWordsLoaded = True
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub CboSelection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSelection.SelectedIndexChanged

        Try
            Dim objWebInfo As New KB_Utilities.cWebInfo

            KB_SearchProperties.Visible = False
            grbKnowledgeInfo.Visible = True
            ' The info group stays visible but is disabled when the control runs under the web
            ' parent process.
            If KB_Utilities.cWebInfo.miParent = mintWebParentValue Then
                grbKnowledgeInfo.Enabled = False
            End If
            ' Index 0 shows only the search-properties page. Index 1 shows the font, colour and
            ' icon settings with Save disabled until something changes. The info group is shown on
            ' both pages.
            If CboSelection.SelectedIndex = 0 Then
                grbFont.Visible = False
                grbColor.Visible = False
                chkShowIcons.Visible = False
                cmdSave.Visible = False
                cmdRestore.Visible = False
                KB_SearchProperties.Visible = True
            ElseIf CboSelection.SelectedIndex = 1 Then
                grbFont.Visible = True
                grbColor.Visible = True
                chkShowIcons.Visible = True
                cmdSave.Visible = True
                cmdSave.Enabled = False
                cmdRestore.Visible = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_Master " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub
#End Region

#Region "User Preferences..."

    ''' <summary>
    ''' Reads the stored icon flag, font and colour and applies them to the preferences page and to
    ''' every child control.
    ''' </summary>
    Private Sub GetFromUtilities()
        Try
            Dim objOption As New KB_Utilities.COptions
            Dim objContent As New KB_Utilities.CContent
            Dim blIsbold As Boolean = False
            Dim blIsItalic As Boolean = False

            ' The check box mirrors the stored HideIcons flag directly: True stores as Checked,
            ' which is how cmdSave_Click writes it back.
            Dim blIshidden As Boolean = objContent.HideIcons
            If blIshidden Then
                chkShowIcons.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkShowIcons.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            ' Setting CheckState above raises chkShowIcons_CheckStateChanged, which enables Save;
            ' disabling it afterwards keeps a freshly loaded page from looking modified.
            cmdSave.Enabled = False

            '' Set font -----------------------------------
            Select Case objOption.FontStyle
                Case FontStyle.Bold
                    blIsbold = True
                Case FontStyle.Italic
                    blIsItalic = True
                Case FontStyle.Bold + FontStyle.Italic
                    blIsbold = True
                    blIsItalic = True
            End Select
            ' Each Support call returns a font with one attribute changed, so the stored name,
            ' size, bold and italic are layered onto the label's font in turn.
            gstr_Currentfont = lblFont.Font

            gstr_Currentfont = Support.FontChangeName(gstr_Currentfont, objOption.FontType)
            gstr_Currentfont = Support.FontChangeSize(gstr_Currentfont, objOption.FontSize)
            gstr_Currentfont = Support.FontChangeBold(gstr_Currentfont, blIsbold)
            gstr_Currentfont = Support.FontChangeItalic(gstr_Currentfont, blIsItalic)

            '' Set Color
            If Not objOption.BackgroundColor = gSTR_DEFAULTCOLOR Then
                gstr_Currentcolor = objOption.BackgroundColor
                Me.lblbackgroundColor.BackColor = System.Drawing.ColorTranslator.FromOle(gstr_Currentcolor)
                changecolor(objOption.BackgroundColor)
            End If
            SetDefaultfont()
            ' IsNot compares the two Font object references, not their attribute values; when it
            ' holds, the current font is shown in the labels and applied everywhere.
            If gstr_Currentfont IsNot gstr_Defaultfont Then
                setfontdetails()
                ChangeFontForPreferences(gstr_Currentfont)
                ChangeFontForOthers(gstr_Currentfont.Size, gstr_Currentfont.Name, gstr_Currentfont.Style)
            End If
            ' Seeds the dialog so it opens on the current font.
            FontDialog.Font = gstr_Currentfont
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub setfontdetails()
        Try
            lblCurrentFont.Text = gstr_Currentfont.Name
            lblCurrentFontStyle.Text = strGetfontstyleName(gstr_Currentfont.Style)
            ' Font.Size is a Single, so this label can read a fractional value such as 8.25, while
            ' cmdFontChange_Click writes a whole number.
            lblCurrentFontSize.Text = gstr_Currentfont.Size
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub cmdFontChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFontChange.Click
        Try
            Dim intLblsize As Integer
            Dim strLblname As String
            Dim strLblstyle As String

            ' The name, style and size are captured before the dialog opens so they can be
            ' compared with the dialog's result afterwards.
            strLblname = lblCurrentFont.Text
            strLblstyle = lblCurrentFontStyle.Text
            intLblsize = CInt(lblCurrentFontSize.Text)
            ' Limits the sizes the dialog offers to the range held in gstr_MinfontSize and
            ' gstr_MaxfontSize.
            FontDialog.MaxSize = gstr_MaxfontSize
            FontDialog.MinSize = gstr_MinfontSize
            FontDialog.ShowEffects = False
            ' The dialog result is not checked; on Cancel the dialog keeps the font it was seeded
            ' with, so the comparison below finds no change.
            FontDialog.ShowDialog()
            gstr_Currentfont = FontDialog.Font
            lblCurrentFont.Text = FontDialog.Font.Name
            lblCurrentFontStyle.Text = strGetfontstyleName(FontDialog.Font.Style)
            ' The size is rounded to a whole number, for example 9.75 becomes "10", because
            ' cmdSave_Click stores it with CInt.
            lblCurrentFontSize.Text = CStr(CInt(FontDialog.Font.Size))

            ' Each part reads as (old = new) = False, so a change in any one of name, size or
            ' style enables Save.
            If strLblname = lblCurrentFont.Text = False Or intLblsize = CDbl(lblCurrentFontSize.Text) = False Or strLblstyle = lblCurrentFontStyle.Text = False Then
                cmdSave.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Maps a FontStyle value to its caption. A combination not listed, for example one including
    ''' Underline, returns Nothing.
    ''' </summary>
    Private Function strGetfontstyleName(ByVal intFontStyle As Integer) As String
        Try
            Select Case intFontStyle
                Case FontStyle.Regular
                    strGetfontstyleName = gSTR_REGULAR
                Case FontStyle.Bold
                    strGetfontstyleName = gSTR_BOLD
                Case FontStyle.Italic
                    strGetfontstyleName = gSTR_ITALIC
                Case FontStyle.Italic + FontStyle.Bold
                    strGetfontstyleName = gSTR_BOLD_ITALIC
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of strGetfontstyleName; a caption that matches none of the cases returns 0, which is
    ''' FontStyle.Regular.
    ''' </summary>
    Private Function intgetfontStyle(ByVal strfontstyle As String) As Integer
        Try
            Select Case strfontstyle
                Case gSTR_REGULAR
                    intgetfontStyle = FontStyle.Regular
                Case gSTR_BOLD
                    intgetfontStyle = FontStyle.Bold
                Case gSTR_ITALIC
                    intgetfontStyle = FontStyle.Italic
                Case gSTR_BOLD_ITALIC
                    intgetfontStyle = FontStyle.Italic + FontStyle.Bold
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Private Sub cmdColorChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColorChange.Click

        Dim intLblcolor As Integer
        Try
            ' Colours are compared as OLE integers, the same form gstr_Currentcolor holds.
            intLblcolor = System.Drawing.ColorTranslator.ToOle(lblbackgroundColor.BackColor)
            ColorDialog.Color = System.Drawing.ColorTranslator.FromOle(gstr_Currentcolor)

            ' On Cancel the dialog keeps the seeded current colour, so nothing differs and Save
            ' stays disabled.
            ColorDialog.ShowDialog()
            gstr_Currentcolor = System.Drawing.ColorTranslator.ToOle(ColorDialog.Color)
            lblbackgroundColor.BackColor = System.Drawing.ColorTranslator.FromOle(gstr_Currentcolor)
            If Not intLblcolor = gstr_Currentcolor Then
                cmdSave.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the preferences page's current values through COptions, CContent and CFavorites, then
    ''' applies them to this control and its children.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim objOption As New KB_Utilities.COptions
            Dim objContent As New KB_Utilities.CContent
            Dim objFav As New KB_Utilities.CFavorites

            objOption.BackgroundColor = gstr_Currentcolor
            ' The size is taken from the label text, so it is always the whole number written by
            ' cmdFontChange_Click or setfontdetails.
            objOption.FontSize = CInt(lblCurrentFontSize.Text)
            objOption.FontType = lblCurrentFont.Text
            objOption.FontStyle = intgetfontStyle(lblCurrentFontStyle.Text)

            ' The content store's HideIcons flag follows the check box, while the favourites store
            ' receives the opposite value; the tree and favourites controls update their images
            ' immediately.
            If Me.chkShowIcons.CheckState = System.Windows.Forms.CheckState.Unchecked Then

                objContent.HideIcons = False
                objFav.HideIcons = True
                KB_Favorites.ShowIcons = False
                KB_TreeView.AssignImages(False)

            Else
                KB_Favorites.ShowIcons = True
                objContent.HideIcons = True
                objFav.HideIcons = False
                KB_TreeView.AssignImages(True)
            End If
            ' The confirmation appears before the new font and colour are applied on screen.
            MsgBox(objResource.getString("str" & gSTR_PROP_SAVED), , objResource.getString("str" & gSTR_PROPERTIES))
            ChangeFontForPreferences(gstr_Currentfont)
            ' The size label's text is passed to a Short parameter and converted implicitly under
            ' Option Strict Off, for example "10" becomes 10.
            ChangeFontForOthers(lblCurrentFontSize.Text, lblCurrentFont.Text, intgetfontStyle(lblCurrentFontStyle.Text))
            changecolor(gstr_Currentcolor)
            If Not gstr_Currentcolor = objOption.BackgroundColor Then
                objOption.BackgroundColor = gstr_Currentcolor
            End If
            ' Save stays disabled until a font, colour or icon change enables it again.
            cmdSave.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Covers the preferences page's own controls and the tab control; the child controls are
    ''' handled by ChangeFontForOthers.
    ''' </summary>
    Private Sub ChangeFontForPreferences(ByVal changedfont As System.Drawing.Font)
        Try
            CboSelection.Font = changedfont
            grbFont.Font = changedfont
            grbColor.Font = changedfont
            grbKnowledgeInfo.Font = changedfont
            chkShowIcons.Font = changedfont
            cmdSave.Font = changedfont
            cmdRestore.Font = changedfont
            cmdFontChange.Font = changedfont
            cmdColorChange.Font = changedfont
            lblSelectPrefPg.Font = changedfont
            lblFont.Font = changedfont
            lblFontStyle.Font = changedfont
            lblFontSize.Font = changedfont
            lblbackground.Font = changedfont
            lblKbTInfoKB.Font = changedfont
            lblKBTInfoUtility.Font = changedfont
            lblKBTInfoDeveloper.Font = changedfont
            lblKbTInfoBackup.Font = changedfont
            TabControl.Font = changedfont
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

	''' <summary>
	''' Splits a FontStyle value into bold and italic flags, because each child's ChangeFont takes
	''' the two flags rather than a style.
	''' </summary>
	Private Sub ChangeFontForOthers(ByVal intfontsize As Short, ByVal strfontname As String, ByVal intfontstyle As Integer)
		Try
			Dim blIsbold As Boolean = False
			Dim blIsItalic As Boolean = False
			
			Select Case intfontstyle
				Case FontStyle.Bold
					blIsbold = True
				Case FontStyle.Italic
					blIsItalic = True
				Case FontStyle.Bold + FontStyle.Italic
					blIsbold = True
					blIsItalic = True
			End Select
			' A fractional font size reaches this Short parameter rounded, for example 8.25
			' becomes 8.
			KB_TreeView.ChangeFont(intfontsize, strfontname, blIsbold, blIsItalic)
			KB_SearchOCX.ChangeFont(intfontsize, strfontname, blIsbold, blIsItalic)
			KB_SearchProperties.ChangeFont(intfontsize, strfontname, blIsbold, blIsItalic)
            KB_Favorites.ChangeFont(intfontsize, strfontname, blIsbold, blIsItalic)


		Catch ex As Exception
			MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>
	''' Resets the font and colour to defaults, applies them at once, and persists them by calling
	''' the Save handler directly, which works even while the Save button is disabled.
	''' </summary>
	Private Sub cmdRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
		Try
			SetDefaultfont()
			ChangeFontForPreferences(gstr_Defaultfont)
            ChangeFontForOthers(gstr_Defaultfont.Size, gstr_Defaultfont.Name, gstr_Defaultfont.Style)
			gstr_Currentfont = gstr_Defaultfont
            setfontdetails()
			FontDialog.Font = gstr_Defaultfont
            ' setdefaultcolor only updates the colour swatch and the variable; cmdSave_Click then
            ' calls changecolor to repaint the tabs and children.
            setdefaultcolor()
            Call cmdSave_Click(cmdSave, New System.EventArgs)

		Catch ex As Exception
			MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
		End Try
	End Sub

    ''' <summary>
    ''' Builds the default font from the label's font: the name in gSTR_TAHOMAFONT, size 8, neither
    ''' bold nor italic. Each call returns a new Font object.
    ''' </summary>
    Private Sub SetDefaultfont()


        Try
            gstr_Defaultfont = Me.lblFont.Font
            gstr_Defaultfont = Support.FontChangeName(gstr_Defaultfont, gSTR_TAHOMAFONT)
            gstr_Defaultfont = Support.FontChangeSize(gstr_Defaultfont, 8)
            gstr_Defaultfont = Support.FontChangeBold(gstr_Defaultfont, False)
            gstr_Defaultfont = Support.FontChangeItalic(gstr_Defaultfont, False)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

	Private Sub setdefaultcolor()
		Try
			' Only the swatch and the variable are reset here; the tabs and children are repainted
			' when changecolor is called.
			Me.lblbackgroundColor.BackColor = System.Drawing.ColorTranslator.FromOle(gSTR_DEFAULTCOLOR)
			gstr_Currentcolor = gSTR_DEFAULTCOLOR
		Catch ex As Exception
			MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
		End Try
	End Sub

	''' <summary>
	''' Colour arrives as an OLE integer and is converted to a Color for this control's tabs, info
	''' group and swatch, then passed on unchanged to each child's ChangeColor.
	''' </summary>
	Private Sub changecolor(ByVal lngcolor As Integer)
		Try
            ' Mono's FromOle does not map the OLE system colours (&H80000000 plus an index): the
            ' default, the button face colour, is passed on as that system colour's RGB value.
            If lngcolor = gSTR_DEFAULTCOLOR Then lngcolor = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)
			Me.grbKnowledgeInfo.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
			Me.lblbackgroundColor.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
			Me.TabControl.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
			Me.tabContents.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
			Me.tabSearch.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
            Me.tabFavorites.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)
            Me.tabPreferences.BackColor = System.Drawing.ColorTranslator.FromOle(lngcolor)

            ' The children receive the colour after the default has been mapped above, so they too
            ' get an RGB value instead of the default code.
            KB_TreeView.ChangeColor(lngcolor)
            KB_Favorites.ChangeColor(lngcolor)
            KB_SearchOCX.ChangeColor(lngcolor)
            KB_SearchProperties.ChangeColor(lngcolor)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub cmdDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
        Try
            ' Shows the shared AboutKB instance modally; control returns here only when it closes.
            AboutKB.DefInstance.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub chkShowIcons_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowIcons.CheckStateChanged
        Try
            ' Any check-state change enables Save, including those made from code, which is why
            ' GetFromUtilities disables Save again afterwards.
            Me.cmdSave.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "EventRelay..."
    ''' <summary>
    ''' Raised by the search-properties child; the contents tree is reloaded in response.
    ''' </summary>
    Private Sub KB_SearchProperties_evtLoadTree(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_SearchProperties.evtLoadTree
        Try
            ' Load TreeView
            KB_TreeView.InitialLoad()

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub KB_SearchProperties_evtSearchLoadOtherSetting(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_SearchProperties.evtSearchLoadOtherSetting
        Try
            KB_SearchOCX.RefreshProperties()

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the flag makes the next Search tab click reload the keywords in TabControl_Click.
    ''' </summary>
    Private Sub KB_SearchProperties_evtSearchLoadBookSetsSearchWords(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_SearchProperties.evtSearchLoadBookSetsSearchWords
        Try
            mbIsKeyWordsLoaded = False

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

	''' <summary>
	''' Errors raised by the host while handling navigation from the tree are ignored without a
	''' message, as they are for the search relay; the favourites relay shows them.
	''' </summary>
	Private Sub KB_TreeView_navigatepage(ByVal spath As String, ByVal sbookmark As String) Handles KB_TreeView.navigatepage
        Try
            RaiseEvent navigatepage(spath, sbookmark)
        Catch
        End Try
	End Sub
    Private Sub KB_Favorites_navigatepage(ByVal spath As String, ByVal sbookmark As String) Handles KB_Favorites.navigatepage
        Try
            RaiseEvent navigatepage(spath, sbookmark)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "Public Functions..."

    ''' <summary>
    ''' The order is: clear the tree's node highlight, set its global node, then show the link in
    ''' the contents. The function declares no return type and returns Nothing.
    ''' </summary>
    Public Function MoveNextOrPrevious(ByVal gstrfulllink As String, ByVal strNode As String)
        Try
            KB_TreeView.changenodebackcolor()

            KB_TreeView.setglobalnode()
            KB_TreeView.callShowInContents(gstrfulllink, strNode)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ' used by popup menu in delivery engine.(Contents)
    Public Function DisplayContentsTab()
        Try
            ' Selecting the tab from code does not raise TabControl.Click, so no tab-click logic
            ' runs.
            Me.TabControl.SelectedTab = Me.tabContents
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Private Sub KB_SearchOCX_evtResultItemSelected(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_SearchOCX.evtResultItemSelected
        Try
            ' Relays the search child's selection as this control's own event, with this control
            ' as the sender.
            RaiseEvent evtResultItemSelected(Me, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub KB_TreeView_evtNewKBLinkAddedToFavorites(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_TreeView.evtNewKBLinkAddedToFavorites
        Try
            ' The favourites tree is rebuilt so a link added from the contents tree appears
            ' immediately.
            KB_Favorites.RefreshTree()
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ' This event Handler is called by the PICS delivery engine
    Private Sub KB_SearchOCX_evtNewKBLinkAddedToFavorites(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_SearchOCX.evtNewKBLinkAddedToFavorites
        ' Unlike the other handlers, this one has no Try block, so an error from RefreshTree
        ' propagates to the search control that raised the event.
        KB_Favorites.RefreshTree()
    End Sub

    ' used by popup menu in delivery engine.(Tab Name)
    Public Function launchTab(ByVal strTabName As String)
        ' The name is compared, case-sensitively, with trimmed localized strings from resources
        ' "str8096", "str8097" and "str8098"; an unmatched name leaves the selected tab unchanged.
        Select Case strTabName
            Case objResource.getString("str8096").Trim
                Me.TabControl.SelectedTab = Me.tabContents
            Case objResource.getString("str8097").Trim
                Me.TabControl.SelectedTab = Me.tabSearch
            Case objResource.getString("str8098").Trim
                Me.TabControl.SelectedTab = Me.tabFavorites
        End Select
    End Function

    Public Function initiateSearch(ByVal strSearchWord As String)
        Try
            ' Activate Search Tab
            Me.TabControl.SelectedTab = tabSearch
            KB_SearchOCX.InitialLoad()
            KB_SearchOCX.initiateSearch(strSearchWord)
            mbIsKeyWordsLoaded = True

        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ' used by popup menu in delivery engine. (Favorites)
    Public Sub expandFavoritesTree(ByVal strFullLink As String)
        Try
            ' Expands the favourites tree to the given link; the tab selection is left unchanged.
            KB_Favorites.ExpandTree(strFullLink)
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try

    End Sub

    Public Sub changenodebackcolor()

        ' Passed straight to the tree, with no error handling, so exceptions reach the caller.
        KB_TreeView.changenodebackcolor()
    End Sub
    ' used by the delivery engine after a navigation: the full link of the page shown (its
    ' address as the browser reports it), which the tree records as the current page.
    Public Function GetFullLinkFromPhysicalPath(ByVal strpath As String) As String

        ' Passed straight to the tree; any exception reaches the caller.
        GetFullLinkFromPhysicalPath = KB_TreeView.GetFullLinkFromPhysicalPath(strpath)
    End Function
    Private Sub KB_Favorites_evtUpdateFavorites(ByVal Sender As Object, ByVal e As System.EventArgs) Handles KB_Favorites.evtUpdateFavorites
        Try
            ' Keeps the tree's copy of the favourites in step after the favourites control changes
            ' them.
            KB_TreeView.ReloadFavorites()
        Catch ex As Exception
            MsgBox(ex.Message, , "Master :: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ' used by treeview to find out which tab is displayed.
    Public Function strGetActiveTab() As String
        Try
            ' If no tab is selected, the error is ignored and the function returns Nothing.
            strGetActiveTab = Me.TabControl.SelectedTab.Name
        Catch
        End Try
    End Function

    ' called by the viewer (CPDF) when reload is happening.
    Public Function RefreshDeliveryEngine()
        Try
            ' The tree reloads at once, while search keywords are only marked stale and reloaded
            ' on the next Search tab click.
            KB_TreeView.InitialLoad()
            mbIsKeyWordsLoaded = False
        Catch ex As Exception
            MsgBox(ex.Message, , "Master :: " & System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    Private Sub KB_SearchOCX_navigatepage(ByVal spath As String, ByVal sbookmark As String) Handles KB_SearchOCX.navigatepage
        Try
            ' Search navigation is relayed the same way as tree navigation, with errors from the
            ' host ignored.
            RaiseEvent navigatepage(spath, sbookmark)
        Catch
        End Try
    End Sub

#End Region

	
End Class
