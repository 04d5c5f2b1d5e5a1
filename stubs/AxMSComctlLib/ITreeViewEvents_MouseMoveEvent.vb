' Stands in for AxMSComctlLib.ITreeViewEvents_MouseMoveEvent, the arguments of the Common
' Controls TreeView's MouseMove event.

Public Class ITreeViewEvents_MouseMoveEvent
    Public button As Short
    Public shift As Short
    Public x As Integer
    Public y As Integer

    Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Integer, ByVal y As Integer)
        Me.button = button
        Me.shift = shift
        Me.x = x
        Me.y = y
    End Sub
End Class
