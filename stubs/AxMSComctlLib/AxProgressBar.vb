' Stands in for AxMSComctlLib.AxProgressBar, the ActiveX wrapper of the Common Controls
' ProgressBar: a Windows Forms ProgressBar (Mono's AxHost cannot host a control) with the
' members the parts call.

Public Class AxProgressBar
    Inherits ProgressBar
    Implements ISupportInitialize

    Private mobjOcxState As AxHost.State

    ' The control's saved ActiveX state; kept, not used (may be Nothing).
    Public Property OcxState() As AxHost.State
        Get
            Return mobjOcxState
        End Get
        Set(ByVal Value As AxHost.State)
            mobjOcxState = Value
        End Set
    End Property

    ' The upper end of the range (0 allowed).
    Public Property Max() As Single
        Get
            Return Me.Maximum
        End Get
        Set(ByVal Value As Single)
            Me.Maximum = CInt(Math.Max(Value, Me.Minimum))
        End Set
    End Property

    ' The position, clamped to the range.
    Public Shadows Property Value() As Single
        Get
            Return MyBase.Value
        End Get
        Set(ByVal Value As Single)
            MyBase.Value = CInt(Math.Min(Math.Max(Value, Me.Minimum), Me.Maximum))
        End Set
    End Property

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

End Class
