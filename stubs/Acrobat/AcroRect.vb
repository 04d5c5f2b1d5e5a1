' Stands in for Acrobat's rectangle object AcroExch.Rect, which CreateObject finds by its ProgId.
Imports System.Runtime.InteropServices

<ProgId("AcroExch.Rect")>
Public Class AcroRect
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Right As Integer
    Public Property bottom As Integer
End Class
