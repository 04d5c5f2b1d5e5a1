' Pairs a category name with the acronyms of the books filed under it. Each assignment to
' bookacros appends one acronym, and totbookacros counts them. Errors in any accessor are shown in
' a message box with the raw exception text and are not rethrown.
Option Strict Off
Option Explicit On
Public Class CCatinfo
    Private strcatname As String
    Private strabookacros() As String
    Private inttotbookacros As Integer
	Public Property categoryname() As String
		Get
			Try
				categoryname = strcatname
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CCatinfo::Get Categoryname")
			End Try
		End Get
		Set(ByVal Value As String)
			Try
				strcatname = Value
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CCatinfo::Set Categoryname")
			End Try
		End Set
	End Property
	
	Public Property bookacros() As Object
		Get
			Try
				' Returns the internal array itself, not a copy, so a caller's changes to its
				' elements reach this object. Only indices below totbookacros hold acronyms.
				bookacros = strabookacros
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CCatinfo::Get Bookacros")
			End Try
		End Get
		Set(ByVal Value As Object)
			Try
				' Same append pattern as CBook.Categories: after n assignments the array has n + 1
				' slots and the last is empty.
				inttotbookacros = inttotbookacros + 1
				ReDim Preserve strabookacros(inttotbookacros)
				strabookacros(inttotbookacros - 1) = Value
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CCatinfo::Set Bookacros")
			End Try
		End Set
	End Property
	
	Public ReadOnly Property totbookacros() As Integer
		Get
			Try
				totbookacros = inttotbookacros
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CCatinfo::Get totbookacros")
			End Try
		End Get
	End Property
End Class
