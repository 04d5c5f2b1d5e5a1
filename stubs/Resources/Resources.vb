' Stands in for Honeywell.International.Resources, the string table reader of the client: the
' table <directory>/<baseName>.resources (a .resources file as resgen makes it) read through
' System.Resources.

Public Class Resources
    Private ReadOnly mobjManager As ResourceManager

    ' vstrDirectory may come with backslashes, e.g. "C:\KB\RC\DotNet". Raises when the table
    ' file is not found.
    Public Sub New(ByVal vstrBaseName As String, ByVal vstrDirectory As String)
        mobjManager = ResourceManager.CreateFileBasedResourceManager(vstrBaseName, vstrDirectory.Replace("\"c, Path.DirectorySeparatorChar), Nothing)
        mobjManager.GetResourceSet(CultureInfo.InvariantCulture, True, True)
    End Sub

    ' The string of vstrKey; raises when the table has no such string.
    Public Function getString(ByVal vstrKey As String) As String
        getString = mobjManager.GetString(vstrKey)
        If getString Is Nothing Then Throw New MissingManifestResourceException("No string " & vstrKey & " in the table.")
    End Function
End Class
