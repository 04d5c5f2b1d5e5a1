' Keeps one shared default instance of this form, which the DefInstance getter creates on demand
' or the constructor claims, and closes the form from its Close button.
Imports VB = Microsoft.VisualBasic
Friend Class wordlistfrm
    Inherits System.Windows.Forms.Form

    Private Shared m_vb6FormDefInstance As wordlistfrm
    Private Shared m_InitializingDefInstance As Boolean

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' The flag is set only while DefInstance builds the form, so that new form becomes the
            ' default.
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
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As wordlistfrm
        Get
            ' A closed, disposed form is replaced, so DefInstance after closing returns a fresh
            ' form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New wordlistfrm()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As wordlistfrm)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Errors raised while closing are ignored.
        On Error Resume Next
        Me.Close()
    End Sub
End Class
