' Stores four strings that describe one book: a name, an acronym, a file and a file type. Each
' getter returns its field and each setter overwrites it, with no checks. Every accessor reports a
' caught exception through GNShowErrorMessage, with codes 3102 to 3109 paired getter then setter.
Imports VB = Microsoft.VisualBasic

Public Class CBook

	''' <summary>
	''' Until a setter runs these fields are Nothing, so reading an unset property yields Nothing
	''' rather than an empty string.
	''' </summary>
	Private msName As String
	Private msAcro As String
	Private msFile As String
	Private msFileType As String
	
	
	
	Public Property Name() As String
		Get
			Try
				' If an exception is caught, Name stays unassigned and the getter returns Nothing
				' after the message.
				Name = Me.msName
			Catch excep As Exception
				GNShowErrorMessage(3102, "CBook::GETNAME", MsgBoxStyle.Exclamation)
			End Try
		End Get
		Set(ByVal Value As String)
			Try
				Me.msName = Value
			Catch excep As Exception
				GNShowErrorMessage(3103, "CBook::SETNAME", MsgBoxStyle.Exclamation)
			End Try
		End Set
	End Property
	
	Public Property Acro() As String
		Get
			Try
				Acro = Me.msAcro
			Catch excep As Exception
				GNShowErrorMessage(3104, "CBook::Acro", MsgBoxStyle.Exclamation)
			End Try
		End Get
		Set(ByVal Value As String)
			Try
				Me.msAcro = Value
			Catch excep As Exception
				GNShowErrorMessage(3105, "CBook::Acro", MsgBoxStyle.Exclamation)
			End Try
		End Set
	End Property
	
	Public Property File() As String
		Get
			Try
				File = Me.msFile
			Catch excep As Exception
				GNShowErrorMessage(3106, "CBook::File", MsgBoxStyle.Exclamation)
			End Try
		End Get
		Set(ByVal Value As String)
			Try
				Me.msFile = Value
			Catch excep As Exception
				GNShowErrorMessage(3107, "CBook::File", MsgBoxStyle.Exclamation)
			End Try
		End Set
	End Property

	Public Property FileType() As String
		Get
			Try
				FileType = Me.msFileType
			Catch excep As Exception
				GNShowErrorMessage(3108, "CBook::FileType", MsgBoxStyle.Exclamation)
			End Try
		End Get

		Set(ByVal Value As String)
			Try
				Me.msFileType = Value
			Catch excep As Exception
				GNShowErrorMessage(3109, "CBook::FileType", MsgBoxStyle.Exclamation)
			End Try
		End Set

	End Property
	
End Class
