' Stands in for the module Support of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6): only the members the parts call. The parts reach it
' as VB6.X, Support.X, bare X and Compatibility.VB6.X.
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices

Public Module Support

    ' Twips per pixel at 96 DPI, which is what Windows Forms on Mono reports.
    Private Const mcTwipsPerPixel As Double = 15

    ' One string table per calling assembly, loaded on first use (Nothing when it has none).
    Private ReadOnly mobjTables As New Dictionary(Of Assembly, ResourceManager)

    Public Function PixelsToTwipsX(ByVal X As Double) As Double
        Return X * mcTwipsPerPixel
    End Function

    Public Function PixelsToTwipsY(ByVal Y As Double) As Double
        Return Y * mcTwipsPerPixel
    End Function

    Public Function TwipsToPixelsX(ByVal X As Double) As Double
        Return X / mcTwipsPerPixel
    End Function

    Public Function TwipsToPixelsY(ByVal Y As Double) As Double
        Return Y / mcTwipsPerPixel
    End Function

    ' Each FontChange function returns a new Font that keeps every other attribute of CurrFont.
    Public Function FontChangeName(ByVal CurrFont As Font, ByVal Name As String) As Font
        Return New Font(Name, CurrFont.Size, CurrFont.Style, CurrFont.Unit, CurrFont.GdiCharSet, CurrFont.GdiVerticalFont)
    End Function

    Public Function FontChangeSize(ByVal CurrFont As Font, ByVal Size As Single) As Font
        Return New Font(CurrFont.FontFamily, Size, CurrFont.Style, CurrFont.Unit, CurrFont.GdiCharSet, CurrFont.GdiVerticalFont)
    End Function

    Public Function FontChangeBold(ByVal CurrFont As Font, ByVal Bold As Boolean) As Font
        Return mFontChangeStyle(CurrFont, FontStyle.Bold, Bold)
    End Function

    Public Function FontChangeItalic(ByVal CurrFont As Font, ByVal Italic As Boolean) As Font
        Return mFontChangeStyle(CurrFont, FontStyle.Italic, Italic)
    End Function

    Private Function mFontChangeStyle(ByVal CurrFont As Font, ByVal vStyle As FontStyle, ByVal vblnOn As Boolean) As Font
        Dim lStyle As FontStyle = CurrFont.Style And Not vStyle
        If vblnOn Then lStyle = lStyle Or vStyle
        Return New Font(CurrFont.FontFamily, CurrFont.Size, lStyle, CurrFont.Unit, CurrFont.GdiCharSet, CurrFont.GdiVerticalFont)
    End Function

    ' A shallow copy of the array (Nothing stays Nothing).
    Public Function CopyArray(ByVal Src As Array) As Array
        If Src Is Nothing Then Return Nothing
        Return CType(Src.Clone(), Array)
    End Function

    ' The text the list box shows for the item at Index.
    Public Function GetItemString(ByVal LB As ListBox, ByVal Index As Integer) As String
        Return LB.GetItemText(LB.Items(Index))
    End Function

    ' The string "str" & ID of the calling assembly's table: its embedded resource
    ' <AssemblyName>.LoadResString.resources. "" when the caller has no table or no such string.
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function LoadResString(ByVal ID As Integer) As String
        Dim objCaller As Assembly = Assembly.GetCallingAssembly()
        Dim objTable As ResourceManager = Nothing
        Dim strBase As String

        SyncLock mobjTables
            If Not mobjTables.TryGetValue(objCaller, objTable) Then
                strBase = objCaller.GetName().Name & ".LoadResString"
                If objCaller.GetManifestResourceInfo(strBase & ".resources") IsNot Nothing Then
                    objTable = New ResourceManager(strBase, objCaller)
                End If
                mobjTables.Add(objCaller, objTable)
            End If
        End SyncLock
        If objTable Is Nothing Then Return ""
        Return If(objTable.GetString("str" & ID), "")
    End Function

End Module
