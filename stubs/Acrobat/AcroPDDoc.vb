' Stands in for Acrobat's document object AcroExch.PDDoc: only the members the parts call.
' CreateObject("AcroExch.PDDoc") finds this class by its ProgId. The file is read into memory
' by Open and not held open; PdfPig reads the pages and their words.
Imports System.IO
Imports System.Runtime.InteropServices
Imports UglyToad.PdfPig

<ProgId("AcroExch.PDDoc")>
Public Class AcroPDDoc

    Private mobjDoc As PdfDocument

    ' True when the file is a PDF that can be read.
    Public Function Open(ByVal szFullPath As String) As Boolean
        Try
            mobjDoc = PdfDocument.Open(File.ReadAllBytes(szFullPath))
            Return True
        Catch ex As Exception
            mobjDoc = Nothing
            Return False
        End Try
    End Function

    Public Function GetNumPages() As Integer
        Return mobjDoc.NumberOfPages
    End Function

    ' nPage is 0-based.
    Public Function AcquirePage(ByVal nPage As Integer) As AcroPDPage
        Return New AcroPDPage(mobjDoc.GetPage(nPage + 1))
    End Function

    ' The words of page nPage (0-based) whose centre lies in the rectangle (PDF units, origin at
    ' the bottom left of the page).
    Public Function CreateTextSelect(ByVal nPage As Integer, ByVal iAcroRect As AcroRect) As AcroPDTextSelect
        Dim colText As New List(Of String)
        Dim objWord As UglyToad.PdfPig.Content.Word

        For Each objWord In mobjDoc.GetPage(nPage + 1).GetWords()
            With objWord.BoundingBox.Centroid
                If .X >= iAcroRect.Left AndAlso .X <= iAcroRect.Right AndAlso .Y >= iAcroRect.bottom AndAlso .Y <= iAcroRect.Top Then
                    colText.Add(objWord.Text)
                End If
            End With
        Next
        Return New AcroPDTextSelect(colText)
    End Function

End Class

' Stands in for Acrobat's page object (AcroExch.PDPage).
Public Class AcroPDPage

    Private mobjPage As UglyToad.PdfPig.Content.Page

    Friend Sub New(ByVal vobjPage As UglyToad.PdfPig.Content.Page)
        mobjPage = vobjPage
    End Sub

    ' The page's width (x) and height (y) in PDF units.
    Public Function GetSize() As AcroPoint
        Return New AcroPoint(CInt(mobjPage.Width), CInt(mobjPage.Height))
    End Function

End Class

' Stands in for Acrobat's point object (AcroExch.Point).
Public Class AcroPoint
    Public x As Integer
    Public y As Integer

    Friend Sub New(ByVal vintX As Integer, ByVal vintY As Integer)
        x = vintX
        y = vintY
    End Sub
End Class

' Stands in for Acrobat's text selection (AcroExch.PDTextSelect): the words of a selection.
Public Class AcroPDTextSelect

    Private mcolText As List(Of String)

    Friend Sub New(ByVal vcolText As List(Of String))
        mcolText = vcolText
    End Sub

    Public Function GetNumText() As Integer
        Return mcolText.Count
    End Function

    Public Function GetText(ByVal nTextIndex As Integer) As String
        Return mcolText(nTextIndex)
    End Function

End Class
