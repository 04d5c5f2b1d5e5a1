Imports System.runtime.interopservices
Imports Microsoft.Win32
Imports System.CodeDom

Public Class CResource
	Const mgGENERICID As Integer = 1
	Private gstrMsg As String

    Private Const gstrRC_DOTNET_DIR As String = "RC\DotNet" '/// SPR32822
    Private Const gstrCLIENT As String = "Client" '/// SPR32822
    Private Const gstrCLIENT_REGPATH As String = "SOFTWARE\Honeywell\PST\Knowledge Builder" '/// SPR32822

    Private objResource As Honeywell.International.Resources
    
    ' =======================================================================================
    '   Scope       : Public
    '   Procedure   : New
    '   Purpose     : Constructor                                                        '/// COM to .NET Changes
    '   Input       : 
    '   Output      : 
    '   Notes       : None
    ' =======================================================================================
    Public Sub New()
        '/// COM to .NET Changes
        'begin
        SetResource()
        'end

    End Sub

	' ================================================================================ 
	'   Scope       : Public
	'   Procedure   : GetResString
	'   Purpose     : Retrieves the string associated with a specific string's ID
	'                 from the resource file.
	'   Input       : iStringId:        The id of the string to be retrieved
	'   Output      : None
	'   Notes       : If the function fails, an error message is displayed and NULL 
	'                 is returned.
	' ================================================================================

	Public Function GetResString(ByVal iStringId As Integer) As String

		Try
			' Set first so that a failed lookup returns Nothing, since the catch never assigns a
			' result.
			GetResString = Nothing
			' IDs are looked up by the key "str" plus the decimal ID, so 42 reads "str42".
			GetResString = objResource.getString("str" & iStringId.ToString)
		Catch ex As Exception
			' Without a table SetResource has already said so, and there is no text to read here.
			If objResource Is Nothing Then Exit Function
			gstrMsg = objResource.getString("str" & mgGENERICID.ToString)
			gstrMsg = gstrMsg & ": " & ex.Message
			MsgBox(gstrMsg, MsgBoxStyle.Information, "KBResource - CResource::GetResString()")
		End Try
	End Function

    '********************************************************************************************
    'Description: sets the resource string for this module from the common resource file
    'Parameters: None
    'Returns:    Nothing (Error - if resource file is not found)
    '********************************************************************************************
    Public Sub SetResource()
        '/// COM to .NET Changes
        'begin
        Dim strClientRegLoc As String
        Dim ClientRegKey As RegistryKey

        Try
            'build the path from the client entry in hte registry
            'Provided the full path is not passed (only a file name), the resource DLL is expected
            'to be in the RC\DotNet sub-directory of the client base directory.
            ClientRegKey = Registry.LocalMachine.OpenSubKey(gstrCLIENT_REGPATH)
            ' A missing key gives Nothing from OpenSubKey, so this line throws and the catch
            ' reports it, leaving objResource as Nothing.
            strClientRegLoc = CType(ClientRegKey.GetValue(gstrCLIENT), String)
            ClientRegKey.Close()

            ' The Client value is joined to RC\DotNet with no separator, so it must end with a
            ' backslash; for example, C:\KB\ gives C:\KB\RC\DotNet.
            objResource = New Honeywell.International.Resources("KB_Resource", strClientRegLoc & gstrRC_DOTNET_DIR)
        Catch ex As Exception
            ' Errors are shown, not rethrown, so the constructor always completes.
            MsgBox("KB_Resource:SetResource() - " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
        'End
    End Sub
End Class
