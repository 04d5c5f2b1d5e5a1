' Stands in for Word's automation objects (namespace Word): only the members the parts call.
' There is no Word here: Documents.Open reads the file as text (encoding from its byte-order
' mark, else UTF-8) and splits it into words as Word does: a run of letters and digits (an
' apostrophe inside kept) with the spaces after it, or one other character with the spaces
' after it.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Application

    Private mobjDocuments As New Documents

    Public Property Visible As Boolean

    Public ReadOnly Property Documents() As Documents
        Get
            Return mobjDocuments
        End Get
    End Property

    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
    End Sub

End Class

Public Class Documents

    ' Reads the whole file; it is not held open.
    Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Document
        Using objReader As New StreamReader(CStr(FileName), System.Text.Encoding.UTF8, True)
            Return New Document(objReader.ReadToEnd())
        End Using
    End Function

End Class

Public Class Document

    Private mobjWords As Words

    Friend Sub New(ByVal vstrText As String)
        mobjWords = New Words(vstrText)
    End Sub

    Public ReadOnly Property Words() As Words
        Get
            Return mobjWords
        End Get
    End Property

    Public Sub Close()
    End Sub

End Class

Public Class Words
    Implements IEnumerable(Of Range)

    Private mcolRanges As New List(Of Range)

    Friend Sub New(ByVal vstrText As String)
        Dim objMatch As Match
        For Each objMatch In Regex.Matches(vstrText, "\w+(?:'\w+)*\s*|[^\w\s]\s*")
            mcolRanges.Add(New Range(objMatch.Value))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mcolRanges.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of Range) Implements IEnumerable(Of Range).GetEnumerator
        Return mcolRanges.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mcolRanges.GetEnumerator()
    End Function

End Class

Public Class Range

    Private mstrText As String

    Friend Sub New(ByVal vstrText As String)
        mstrText = vstrText
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return mstrText
        End Get
    End Property

End Class
