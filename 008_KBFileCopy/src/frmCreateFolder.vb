' Creates a folder with the typed name under the directory selected in the shared browse-folder
' form, then moves that form's list and path box to it and closes; any failure shows resource
' message 123 and closes.
Option Strict Off
Option Explicit On
Friend Class frmCreateFolder
	Inherits System.Windows.Forms.Form
	
	Private Shared m_vb6FormDefInstance As frmCreateFolder
	Private Shared m_InitializingDefInstance As Boolean
	
#Region "Upgrade Support "
	Public Shared Property DefInstance() As frmCreateFolder
		Get
			' Builds a new instance on first use or after the form was closed and disposed, so
			' callers get a usable form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCreateFolder()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCreateFolder)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Try
			Me.Close()
		Catch
			MsgBox(Compatibility.VB6.LoadResString(123), MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
		End Try
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		
		Dim oFSO As Interop.Scripting.FileSystemObject
		Dim oDir As Interop.Scripting.Folder
		
		Try
			oFSO = New Interop.Scripting.FileSystemObject
			
			' The new path is the list's current path, a backslash, and the typed name; for
			' example C:\Data and Reports gives C:\Data\Reports.
			oDir = oFSO.CreateFolder(frmBrowseFolder.DefInstance.dirlbSelect.Path & "\" & txtDirName.Text)
			
			frmBrowseFolder.DefInstance.dirlbSelect.Path = oDir.Path
			
			frmBrowseFolder.DefInstance.txtSelectPath.Text = oDir.Path
			
			frmBrowseFolder.DefInstance.dirlbSelect.Refresh()
			
			Me.Close()
			oFSO = Nothing
			
			Exit Sub
			
		Catch
			MsgBox(Compatibility.VB6.LoadResString(123), MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
			
			Me.Close()
		Finally
			oFSO = Nothing
		End Try
		
	End Sub
End Class
