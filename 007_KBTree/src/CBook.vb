' Holds the descriptive data of one book (name, acronym, folder, file, ID, file type, a status
' flag, a sub-node flag and a growing list of category names) as plain fields behind properties.
' Every accessor runs inside a Try block. Its handler builds a localized text from objResource
' into the shared gstrMsg and shows it in a message box instead of rethrowing, so a failing
' accessor gives the caller the type's default value. The category list only grows: each
' assignment to Categories appends one entry, and totalcategories reports how many have been
' appended.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Public Class CBook
    Private cstrName As String
    Private cstrAcro As String
    Private cstrFolder As String
    Private cstrFile As String
    ''' <summary>
    ''' Category names appended by the Categories setter. After n appends its upper bound is n, so
    ''' it holds n + 1 slots and the last one is always empty. It stays Nothing until the first
    ''' append.
    ''' </summary>
    Private castrCategories() As String
    ''' <summary>
    ''' Count of appended categories. As a Short it overflows past 32767, and the setter's handler
    ''' catches that overflow.
    ''' </summary>
    Private cintTotalCat As Short
    Private cboolStatus As Boolean
    Private cstrID As String
    Private cstrType As String
    ''' <summary>
    ''' Backs HasSubNodes; the constructor sets it to True.
    ''' </summary>
    Private cboolSingleFile As Boolean
	
	Public Property Name() As String
		Get
			Try
				Name = cstrName
			Catch ex As Exception
				' gstrMsg is a shared global, so each handler overwrites whatever message was
				' built before. The text is the resource string for the error code, then " : ",
				' then the exception text.
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKNAME) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get Name")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrName = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKNAME) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set Name")
			End Try
		End Set
	End Property
	
	Public Property Acro() As String
		Get
			Try
				Acro = cstrAcro
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKACRO) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get Acro")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrAcro = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKACRO) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set Acro")
			End Try
		End Set
	End Property
	
	Public Property Folder() As String
		Get
			Try
				Folder = cstrFolder
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKFOLDER) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get Folder")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrFolder = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKFOLDER) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set Folder")
			End Try
		End Set
	End Property
	
	Public Property File() As String
		Get
			Try
				File = cstrFile
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKFILE) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get File")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrFile = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKFILE) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set File")
			End Try
		End Set
	End Property
	
	Public Property Categories() As Object
		Get
			Try
				' Hands back a copy made by VB6.CopyArray, so changing the returned array does not
				' alter this book's list. Index only below totalcategories, because the final slot
				' is empty.
				Categories = VB6.CopyArray(castrCategories)
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKCATEGORIES) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get Categories")
			End Try
		End Get
		Set(ByVal value As Object)
			Try
				' Assigning appends rather than replaces. Trace: with two categories stored, the
				' count becomes 3, the array is resized to bounds 0 to 3 keeping the old entries,
				' and the value lands at index 2. The count is raised before the store, so a value
				' that cannot convert to String still leaves the count one higher and that slot
				' empty.
				cintTotalCat = cintTotalCat + 1
				ReDim Preserve castrCategories(cintTotalCat)
				castrCategories(cintTotalCat - 1) = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKCATEGORIES) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set Categories")
			End Try
		End Set
	End Property
	
	Public ReadOnly Property totalcategories() As Integer
		Get
			Try
				' Widens the Short count to Integer. Use this as the loop bound over Categories,
				' not the array length.
				totalcategories = cintTotalCat
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Totalcategories")
			End Try
		End Get
	End Property
	
	Public Property Status() As Boolean
		Get
			Try
				Status = cboolStatus
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKSTATUS) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get Status")
			End Try
		End Get
		Set(ByVal value As Boolean)
			Try
				cboolStatus = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKSTATUS) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set Status")
			End Try
		End Set
	End Property
	
	Public Property ID() As String
		Get
			Try
				ID = cstrID
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKID) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get ID")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrID = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKID) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set ID")
			End Try
		End Set
	End Property
	
	Public Property FileType() As String
		Get
			Try
				FileType = cstrType
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKFILETYPE) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get FileType")
			End Try
		End Get
		Set(ByVal value As String)
			Try
				cstrType = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKFILETYPE) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set FileType")
			End Try
		End Set
	End Property
	
	Public Property HasSubNodes() As Boolean
		Get
			Try
				' Returns cboolSingleFile, which is True for a new book until a caller sets it.
				HasSubNodes = cboolSingleFile
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKSUBNODESTATUS) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Get HasSubNodes")
			End Try
		End Get
		Set(ByVal value As Boolean)
			Try
				cboolSingleFile = value
			Catch ex As Exception
				gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKSUBNODESTATUS) & " "
				gstrMsg = gstrMsg & ": " & ex.Message
				MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Set HasSubNodes")
			End Try
		End Set
	End Property
	
	''' <summary>
	''' Sets the defaults the constructor needs; only the sub-node flag differs from the field
	''' defaults.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		Try
			cboolSingleFile = True
		Catch ex As Exception
			' There has been an error
			gstrMsg = objResource.getString("str" & gERR_INITIALIZE_BOOKCLASS) & " "
			gstrMsg = gstrMsg & ": " & ex.Message
			MsgBox(gstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "CBook::Class_Initialize")
		End Try
	End Sub
	Public Sub New()
		MyBase.New()
		' Runs the initializer so every new instance starts with HasSubNodes True.
		Class_Initialize_Renamed()
	End Sub
End Class
