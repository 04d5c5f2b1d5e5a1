Imports System.Resources
Imports KB_Resource

' 004 KB_Resource: strings from the client's KB_Resource table (Client value + RC\DotNet).
Public Class CResourceTests

    ' A client folder holding RC/DotNet/KB_Resource.resources with str1 and str42.
    Private Function mstrClientWithTable() As String
        Dim strClient As String = NewTempFolder()
        Directory.CreateDirectory(Path.Combine(strClient, "RC", "DotNet"))
        Using objWriter As New ResourceWriter(Path.Combine(strClient, "RC", "DotNet", "KB_Resource.resources"))
            objWriter.AddResource("str1", "Resource error")
            objWriter.AddResource("str42", "Knowledge")
        End Using
        Return strClient
    End Function

    <Fact>
    Public Sub GetResStringReadsTheClientTable()
        Dim strClient As String = mstrClientWithTable()
        Try
            TestRegistry.SetInstall(strClient, strClient)
            Assert.Equal("Knowledge", New CResource().GetResString(42))
        Finally
            Directory.Delete(strClient, True)
        End Try
    End Sub

    ' An ID missing from the table: the generic string (str1) and the reason, then Nothing.
    <Fact>
    Public Sub MissingIdShowsTheGenericMessage()
        Dim strClient As String = mstrClientWithTable()
        Try
            TestRegistry.SetInstall(strClient, strClient)
            Using objAnswerer As New DialogAnswerer()
                Assert.Null(New CResource().GetResString(7))
                Assert.Equal(1, objAnswerer.Messages.Count)
                Assert.StartsWith("Resource error: ", objAnswerer.Messages(0))
            End Using
        Finally
            Directory.Delete(strClient, True)
        End Try
    End Sub

    ' No Client value: the table is not found, SetResource says so, and lookups give Nothing.
    <Fact>
    Public Sub NoClientValueShowsAMessageAndGivesNothing()
        TestRegistry.SetInstall("", "")
        Using objAnswerer As New DialogAnswerer()
            Assert.Null(New CResource().GetResString(42))
            Assert.Equal(1, objAnswerer.Messages.Count)
            Assert.StartsWith("KB_Resource:SetResource() - ", objAnswerer.Messages(0))
        End Using
    End Sub
End Class
