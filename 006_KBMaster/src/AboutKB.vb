' The Details button's About box: the delivery engine's version and the name, size, date and
' version of its component files in the client's Bin folder.
Partial Friend Class AboutKB
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' When DefInstance is building the form, the new instance registers itself as the default one;
	''' a form created directly with New is not registered.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			End If
		End If
		InitializeComponent()
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As AboutKB
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Creates a new form when there is none or the last one was disposed, so callers never get a
	''' disposed form; setting Nothing makes the next Get build a fresh one.
	''' </summary>
	Public Shared Property DefInstance() As AboutKB
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New AboutKB()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As AboutKB)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	Private Sub AboutKB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Dim objSystem As New KB_Utilities.CSystemInfo
			' The file names are appended directly to this path, so it must end with a separator.
			Dim strBin As String = New KB_Utilities.CHKLMKBuilder().ClientPath & gstrBINFOLDER

			Me.Text = objResource.getString("str" & gSTR_ABOUT_KBDE)
			lblTitle.Text = objResource.getString("str" & gSTR_KBDE)
			lblVersion.Text = objResource.getString("str" & gSTR_VERSION) & gsSpace & objSystem.FileVersion(strBin & gstrSTARTAPP)
			lblInfo.Text = objResource.getString("str" & gSTR_KBDE_INFO)
			lblNotice.Text = objResource.getString("str" & gSTR_NOTICE)
			cmdOK.Text = objResource.getString("str" & gSTR_OK)
			cmdSysInfo.Text = objResource.getString("str" & gSTR_SYSTEMINFO)
			' Columns and rows are cleared first, so loading the form again does not add them
			' twice.
			lvwFiles.Columns.Clear()
			lvwFiles.Columns.Add(objResource.getString("str" & gSTR_FILENAME), 110)
			lvwFiles.Columns.Add(objResource.getString("str" & gSTR_FILESIZE), 80)
			lvwFiles.Columns.Add(objResource.getString("str" & gSTR_FILEDATE), 130)
			lvwFiles.Columns.Add(objResource.getString("str" & gSTR_FILEVERSION), 90)
			lvwFiles.Items.Clear()
			' One row per file: its name, its size in bytes, its date and its version. A missing
			' file makes FileLen throw, so the list stops at that file and the error is shown.
			For Each strFile As String In New String() {gstrSTARTAPP, gstrTREE, gstrSEARCH, gstrMASTER}
				lvwFiles.Items.Add(New ListViewItem(New String() {strFile, CStr(FileLen(strBin & strFile)), CStr(FileDateTime(strBin & strFile)), objSystem.FileVersion(strBin & strFile)}))
			Next
		Catch ex As Exception
			' The message box title is this handler's name, which tells where the failure
			' happened.
			MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
		End Try
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Windows would start its system information program here; this shows the facts the
	''' runtime reports about the machine instead.
	''' </summary>
	Private Sub cmdSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSysInfo.Click
		Try
			' The button's localized caption serves as the message box title.
			MsgBox(Environment.OSVersion.VersionString & vbCrLf & "CLR " & Environment.Version.ToString & vbCrLf & Environment.MachineName & " (" & Environment.ProcessorCount & " processors)", , cmdSysInfo.Text)
		Catch ex As Exception
			MsgBox(objResource.getString("str" & gERR_ACCESS_SYSTEM_INFO), MsgBoxStyle.Critical)
		End Try
	End Sub
End Class
