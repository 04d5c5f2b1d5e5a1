Imports System.Reflection
Imports Microsoft.Win32

' The parts share the registry, the open forms and the Mono display: run tests one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Answers the modal dialogs (message boxes and the parts' own forms) that a test's code path
' opens, so that no test waits on one. A message box is closed with vAnswer and its text kept;
' any other modal form is handed to the handler, which answers it.
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mintAnswer As DialogResult
    Private ReadOnly mobjHandler As Func(Of Form, Boolean)
    Private WithEvents mobjTimer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal vAnswer As DialogResult = DialogResult.OK, Optional ByVal vHandler As Func(Of Form, Boolean) = Nothing)
        mintAnswer = vAnswer
        mobjHandler = vHandler
        mobjTimer.Start()
    End Sub

    Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mobjTimer.Tick
        For Each objForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not objForm.Modal Then Continue For
            If objForm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(objForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm)))
                objForm.DialogResult = mintAnswer
            ElseIf mobjHandler IsNot Nothing Then
                mobjHandler(objForm)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Stop()
        mobjTimer.Dispose()
    End Sub
End Class

' The installer's registry values, written for a test into the temporary registry that
' tests/run.sh gives the run (MONO_REGISTRY_PATH and HOME).
Public Module TestRegistry
    Public Const KB_KEY As String = "SOFTWARE\Honeywell\PST\Knowledge Builder"

    ' A new empty folder under the system's temporary folder.
    Public Function NewTempFolder() As String
        NewTempFolder = Path.Combine(Path.GetTempPath(), "kbtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewTempFolder)
    End Function

    ' Sets HKLM Client and Server (vServer = "" removes them) and clears the per-user server.
    Public Sub SetInstall(ByVal vClient As String, ByVal vServer As String)
        Using objKey As RegistryKey = Registry.LocalMachine.CreateSubKey(KB_KEY)
            If vClient = "" Then objKey.DeleteValue("Client", False) Else objKey.SetValue("Client", vClient.TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar)
            objKey.SetValue("UNC", "")
            objKey.SetValue("Server", vServer)
        End Using
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(KB_KEY)
            objKey.SetValue("User Server", "False")
        End Using
    End Sub

    ' Sets My Documents (HKCU Shell Folders "Personal").
    Public Sub SetMyDocuments(ByVal vPath As String)
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            objKey.SetValue("Personal", vPath)
        End Using
    End Sub

    ' A fresh copy of the test server tests/Data/Server (Docs\KB_Selection.xml, KB_Delimiter.xml and
    ' the bookset "Knowledge Builder Tools" with its Search_Words index) in a new temporary folder.
    Public Function CopyTestServer() As String
        Dim strSource As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestRegistry).Assembly.Location), "..", "..", "..", "Data", "Server"))
        CopyTestServer = NewTempFolder()
        For Each strFile As String In Directory.GetFiles(strSource, "*", SearchOption.AllDirectories)
            Dim strTarget As String = CopyTestServer & strFile.Substring(strSource.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(strTarget))
            File.Copy(strFile, strTarget)
        Next
    End Function

    ' The client folder the build lays out (Client/: Bin and the string tables in RC/DotNet).
    Public Function BuiltClient() As String
        BuiltClient = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestRegistry).Assembly.Location), "..", "..", "..", "..", "Client"))
    End Function

    ' The first node (depth first) of a tree with this text; Nothing when there is none.
    Public Function FindNode(ByVal vobjNodes As TreeNodeCollection, ByVal vstrText As String) As TreeNode
        For Each objNode As TreeNode In vobjNodes
            If objNode.Text = vstrText Then Return objNode
            FindNode = FindNode(objNode.Nodes, vstrText)
            If FindNode IsNot Nothing Then Exit Function
        Next
        Return Nothing
    End Function
End Module
