Module KBFav_General_Book

    ''' <summary>
    ''' Markers tagging a newly added book or heading. The ii_ codes below choose heading only (1),
    ''' book only (2), or heading with book copy (3).
    ''' </summary>
    Public Const gsNEW_BOOK_ADDED As String = "NEW_BOOK"
    Public Const gsNEW_HEADING_ADDED As String = "NEW_HEADING"
    Public Const gs_NEW_BOOK_DELIMETER As String = "$Book"
    'New Heading is added
    Public Const ii_NEW_HEADING As Integer = 1
    'insert a new Book
    Public Const ii_NEW_BOOK As Integer = 2
    'Insert a new Heading including copy of the book
    Public Const ii_NEW_DOC_HEADING As Integer = 3
    'Non-modified datagrid column values
    Public Const gsNONMODIFIED_BOOKNAME As String = "NONMBNAME"
    Public Const gsNONMODIFIED_BOOKACRO As String = "NONMBACRO"
    Public Const gsNONMODIFIED_FILENAME As String = "NONMFNAME"
    Public Const gsNONMODIFIED_FILEPATH As String = "NONMFILE"
    Public Const gsNONMODIFIED_FILETYPE As String = "NONMFTYPE"

End Module
