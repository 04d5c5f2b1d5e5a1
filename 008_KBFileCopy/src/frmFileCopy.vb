' Form holding a shared default instance: DefInstance builds a new one when none exists or the old
' one is disposed, and the constructor registers itself as that instance during such a build or
' when the form is the entry point's type.
Partial Friend Class frmFileCopy
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					' Failures here, such as a missing entry point, are swallowed and leave the
					' default unset.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmFileCopy
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmFileCopy
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmFileCopy()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmFileCopy)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        On Error Resume Next
        Me.Close()
    End Sub

End Class
