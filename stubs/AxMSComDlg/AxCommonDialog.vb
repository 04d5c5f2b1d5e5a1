' Stands in for AxMSComDlg.AxCommonDialog, the ActiveX wrapper of the Common Dialog control:
' an invisible Windows Forms control (Mono's AxHost cannot host a control) whose ShowOpen shows
' an OpenFileDialog.

Public Class AxCommonDialog
    Inherits Control
    Implements ISupportInitialize

    Private mobjOcxState As AxHost.State
    Private mstrFilter As String = ""
    Private mintFilterIndex As Integer = 1
    Private mblnCancelError As Boolean
    Private mstrFileName As String = ""

    Public Sub New()
        MyBase.New()
        Me.Visible = False
    End Sub

    ' The control's saved ActiveX state; kept, not used (may be Nothing).
    Public Property OcxState() As AxHost.State
        Get
            Return mobjOcxState
        End Get
        Set(ByVal Value As AxHost.State)
            mobjOcxState = Value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return mstrFilter
        End Get
        Set(ByVal Value As String)
            mstrFilter = Value
        End Set
    End Property

    Public Property FilterIndex() As Integer
        Get
            Return mintFilterIndex
        End Get
        Set(ByVal Value As Integer)
            mintFilterIndex = Value
        End Set
    End Property

    ' When set, Cancel in ShowOpen raises error 32755.
    Public Property CancelError() As Boolean
        Get
            Return mblnCancelError
        End Get
        Set(ByVal Value As Boolean)
            mblnCancelError = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mstrFileName
        End Get
        Set(ByVal Value As String)
            mstrFileName = Value
        End Set
    End Property

    ' Lets the user pick a file; FileName takes it. Cancel leaves FileName as it was.
    Public Sub ShowOpen()
        Using dlgOpen As New OpenFileDialog
            If mstrFilter <> "" Then
                dlgOpen.Filter = mstrFilter
                dlgOpen.FilterIndex = mintFilterIndex
            End If
            If dlgOpen.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                mstrFileName = dlgOpen.FileName
            ElseIf mblnCancelError Then
                Err.Raise(32755, , "Cancel was selected.")
            End If
        End Using
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

End Class
