' Collects a source XML or HTML file path, a numeric level and a destination folder, checks them,
' and passes the normalized folder to clsRegAccess.msetPathInfo before hiding itself. A shared
' default instance imitates single-form access: DefInstance builds a new form when none exists or
' the old one is disposed. The constructor adopts itself as that instance when DefInstance is
' creating it, or when it is the entry point's type. The folder button opens frmBrowseFolder
' positioned at the path read back from clsRegAccess.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmUserInput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Default instance handed out by DefInstance; replaced by the getter once disposed, or
    ''' directly by the setter.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmUserInput
    ''' <summary>
    ''' True only while the DefInstance getter runs New, so the constructor stores that new form as
    ''' the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' If the entry point lookup throws, the error is ignored and the form is still
                ' built, just not registered as default.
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

    Public Shared Property DefInstance() As frmUserInput
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmUserInput
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmUserInput)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        On Error Resume Next
        ' With CancelError set, pressing Cancel raises an error, which On Error Resume Next
        ' swallows; the text box then keeps its path.
        dlgSourceFilePath.CancelError = True
        dlgSourceFilePath.Filter = "XML or HTML files(*.XML;*.HTML;*.HTM)|*.XML;*.HTML;*.HTM"
        dlgSourceFilePath.ShowOpen()
        ' Err.Number is nonzero after Cancel or any dialog failure, so only a completed selection
        ' overwrites the text box.
        If Err.Number = 0 Then txtSourceFile.Text = dlgSourceFilePath.FileName

    End Sub


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Try
            Dim strDestinationFolderPath, strSourceFilePath As String
            Dim arrSplitString() As String
            Dim objClsReg As New clsRegAccess
            Dim objFSO As New Interop.Scripting.FileSystemObject
            ' Upper-cased copy used only for the extension checks; FileExists below tests the text
            ' as typed.
            strSourceFilePath = UCase(txtSourceFile.Text)
            ' A non-numeric or negative level shows the same message and nothing is saved; the
            ' level is only validated here, never passed on.
            If IsNumeric(txtLevel.Text) = False Then
                MsgBox(LoadResString(105), MsgBoxStyle.Critical)
            ElseIf CDbl(txtLevel.Text) < 0 Then
                MsgBox(LoadResString(105), MsgBoxStyle.Critical)
                Exit Sub
            Else
                If objFSO.FileExists(txtSourceFile.Text) Then
                    ' For example "C:\A.htm" becomes "C:\A.HTM" and passes the four-character
                    ' test, while "C:\A.TXT" fails all three.
                    If VB.Right(strSourceFilePath, 4) <> ".HTM" And _
                       VB.Right(strSourceFilePath, 5) <> ".HTML" And VB.Right(strSourceFilePath, 4) <> ".XML" Then
                        MsgBox(LoadResString(109), MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                    strDestinationFolderPath = Trim(txtDesFolder.Text)
                    ' Example: "D:/out" gains "\" to give "D:/out\", Replace makes it "D:\out\",
                    ' and Split yields "D:" as the first element for DriveExists.
                    If VB.Right(strDestinationFolderPath, 1) <> "\" And VB.Right(strDestinationFolderPath, 1) <> "/" Then
                        strDestinationFolderPath = strDestinationFolderPath & "\"
                    End If
                    strDestinationFolderPath = Replace(strDestinationFolderPath, "/", "\")
                    arrSplitString = Split(strDestinationFolderPath, "\")
                    If objFSO.DriveExists(arrSplitString(0)) Then
                        objClsReg.msetPathInfo(strDestinationFolderPath)
                        ' The form is hidden, not closed, so the default instance and its entered
                        ' values remain available.
                        DefInstance.Hide()
                    Else
                        MsgBox(LoadResString(112), MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                Else
                    MsgBox(LoadResString(110), MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' Any exception in the checks or the save is reported with two resource strings
            ' followed by its message.
            MsgBox(LoadResString(104) & vbCr & LoadResString(103) & ex.Message)
        End Try
    End Sub

    Private Sub cmdSelectFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFolder.Click
        Try
            Dim strRegPath As String
            Dim objClsReg As New clsRegAccess
            Dim objFSO As New Interop.Scripting.FileSystemObject
            strRegPath = objClsReg.mstrGetDesPath
            ' Both lists are positioned only when the stored path is non-empty and names an
            ' existing folder; otherwise the browser opens at its own setting.
            If objFSO.FolderExists(strRegPath) AndAlso strRegPath <> vbNullString Then
                frmBrowseFolder.DefInstance.drivelbSelect.Drive = strRegPath
                frmBrowseFolder.DefInstance.dirlbSelect.Path = strRegPath
            End If
            ' Modal: this handler waits until the browse form is dismissed.
            frmBrowseFolder.DefInstance.ShowDialog()
        Catch ex As Exception
            MsgBox(LoadResString(104) & vbCr & LoadResString(103) & ex.Message)
        End Try

    End Sub
End Class
