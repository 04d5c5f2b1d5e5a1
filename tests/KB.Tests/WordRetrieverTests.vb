Imports KB_WordRetriever

Public Class WordRetrieverTests
    Private Const SET_NAME As String = "Knowledge Builder Tools"
    Private ReadOnly mstrServer As String
    Private ReadOnly mstrSet As String

    Public Sub New()
        mstrServer = CopyTestServer()
        mstrSet = Path.Combine(mstrServer, "Docs", SET_NAME)
        Directory.Delete(Path.Combine(mstrSet, "Search_Words"), True)
        SetInstall(NewTempFolder(), mstrServer)
        SetMyDocuments(NewTempFolder())
    End Sub

    <Fact>
    Public Sub Explore()
        Using objAnswerer As New DialogAnswerer()
            Dim objRetriever As New clsWordRetriever
            objRetriever.SetLangID("ENU")
            objRetriever.mGet_Words(0, 0, Path.Combine(mstrSet, "KB_TOC.xml"), mstrSet)
            File.WriteAllLines("/tmp/explore/msgs.txt", objAnswerer.Messages)
        End Using
        File.WriteAllText("/tmp/explore/set.txt", mstrSet)
    End Sub
End Class
