' Stores five strings for one heading: its name, level, file, bookmark and file type. Each
' property returns or overwrites its backing field with no validation. Every accessor catches
' exceptions and reports them through GNShowErrorMessage, with a distinct code from 3110 to 3119
' and a label beginning "CHeading::". Option Strict Off lets callers assign non-string values,
' which are converted to strings implicitly.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class CHeadings
	
	''' <summary>
	''' All five fields stay Nothing until their setter runs, so reading an unset property returns
	''' Nothing, not an empty string.
	''' </summary>
	Private msName As String
	Private msLevel As String
	Private msFile As String
	Private msBookMark As String
	Private msFileType As String
	
	Public Property Name() As String
        Get
            Try
                ' On a caught exception the getter leaves Name unassigned, so it returns Nothing
                ' after the message is shown; the other getters behave the same way.
                Name = Me.msName
            Catch excep As Exception
                GNShowErrorMessage(3110, "CHeading::HeadingName", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Me.msName = Value
            Catch excep As Exception
                GNShowErrorMessage(3111, "CHeading::HeadingName", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
	
    ''' <summary>
    ''' Level is held as text, so comparing two levels directly compares strings: "10" sorts before
    ''' "9" unless the caller converts them to numbers first.
    ''' </summary>
    Public Property Level() As String
        Get
            Try
                Level = Me.msLevel
            Catch excep As Exception
                GNShowErrorMessage(3112, "CHeading::HeadingLevel", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Me.msLevel = Value
            Catch excep As Exception
                GNShowErrorMessage(3113, "CHeading::HeadingLevel", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
	
    Public Property File() As String
        Get
            Try
                File = Me.msFile
            Catch excep As Exception
                GNShowErrorMessage(3114, "CHeading::HeadingFile", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Me.msFile = Value
            Catch excep As Exception
                GNShowErrorMessage(3115, "CHeading::HeadingFile", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
	
    Public Property FileType() As String
        Get
            Try
                FileType = Me.msFileType
            Catch excep As Exception
                GNShowErrorMessage(3116, "CHeading::HeadingFileType", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Me.msFileType = Value
            Catch excep As Exception
                GNShowErrorMessage(3117, "CHeading::HeadingFileType", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
	
    Public Property BookMark() As String
        Get
            Try
                BookMark = Me.msBookMark
            Catch excep As Exception
                GNShowErrorMessage(3118, "CHeading::HeadingBookmark", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                Me.msBookMark = Value
            Catch excep As Exception
                GNShowErrorMessage(3119, "CHeading::HeadingBookmark", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
End Class
