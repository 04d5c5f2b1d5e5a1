Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Partial Class frmBrowseFolder
	
	'In order to allow a form to be reffered to by its default name
	'and tested against during form loads, VB creates a default
	'instance of forms and allows them to be refererd to by their
	'default names.  While it is possible to use a class (such as
	'frmUpdate) without a declared variable, the default instance
	'may be used instead.  You can declare an instance of this class as in the
	'following example: "Dim X as new frmUpdate"
	Private Shared m_vb6FormDefInstance As frmBrowseFolder
	Private Shared m_InitializingDefInstance As Boolean
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	Public Shared Property DefInstance() As frmBrowseFolder
		Get
			' A disposed default instance is replaced, so DefInstance never returns a disposed
			' form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag makes the constructor take this new instance as the default one. It is
				' cleared again so later New calls do not replace it.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmBrowseFolder
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmBrowseFolder)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Try
			Me.Close()
		Catch ex As Exception
			MsgBox(LoadResString(123), MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
		End Try
	End Sub
	
	Private Sub cmdNewFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewFolder.Click
		Try
			Call frmCreateFolder.DefInstance.ShowDialog()
		Catch ex As Exception
			MsgBox(LoadResString(123), MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
		End Try
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim objFSO As Interop.Scripting.FileSystemObject
		
		Try
			Dim objClsReg As New clsRegAccess
			objFSO = New Interop.Scripting.FileSystemObject
			
			' If the folder does not exist, the dialog stays open and neither the registry nor the
			' input form is changed.
			If objFSO.FolderExists(txtSelectPath.Text) = False Then
				MsgBox(LoadResString(124), MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
			Else
				Call objClsReg.msetPathInfo(txtSelectPath.Text)
				frmUserInput.DefInstance.txtDesFolder.Text = txtSelectPath.Text
				Me.Close()
			End If
			
			objFSO = Nothing
			Exit Sub
		Catch ex As Exception
			MsgBox(LoadResString(123), MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
			Exit Sub
		Finally
			objFSO = Nothing
		End Try
	End Sub
	
	Private Sub dirlbSelect_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dirlbSelect.Change
		Try
			' Picking a directory overwrites any path typed into the text box.
			txtSelectPath.Text = dirlbSelect.Path
		Catch ex As Exception
			MsgBox(LoadResString(123), MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
		End Try
	End Sub
	
	Private Sub drivelbSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles drivelbSelect.SelectedIndexChanged
		Dim tmppath As String
		
		Try
			' Read the old path before switching, so the Catch can put it back if the new drive
			' cannot be read.
			tmppath = dirlbSelect.Path
			dirlbSelect.Path = drivelbSelect.Drive
		Catch ex As Exception
			MsgBox(LoadResString(125), MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
			' Roll both lists back to the path shown before the failed drive change.
			drivelbSelect.Drive = tmppath
			dirlbSelect.Path = tmppath
		End Try
	End Sub
End Class
