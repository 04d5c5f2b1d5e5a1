' The delivery engine's start: one window with the KB_Master pane beside a web browser, which
' opens each page the pane asks for.
Module StartApp
    Private WithEvents mobjMaster As KB_Master.KB_Master
    Private mobjBrowser As WebBrowser

    Public Sub Main()
        Dim objWebInfo As New KB_Utilities.cWebInfo
        Dim frmMain As New Form

        ' Hosted by a Windows program (Master_General.vb mintWinParentValue)
        objWebInfo.SetKBParent(1)
        mobjMaster = New KB_Master.KB_Master
        mobjBrowser = New WebBrowser
        frmMain.ClientSize = New System.Drawing.Size(1000, mobjMaster.Height)
        mobjMaster.Dock = DockStyle.Left
        mobjBrowser.Dock = DockStyle.Fill
        frmMain.Controls.Add(mobjBrowser)
        frmMain.Controls.Add(mobjMaster)
        mobjMaster.WebBrowserControl = mobjBrowser
        Application.Run(frmMain)
    End Sub

    Private Sub mobjMaster_navigatepage(ByVal spath As String, ByVal sbookmark As String) Handles mobjMaster.navigatepage
        mobjBrowser.Navigate(spath & sbookmark)
        ' As a browser host does after a navigation: the page's address ("file:///...") tells
        ' the Contents tab which page is shown, for the previous and next topic.
        mobjMaster.GetFullLinkFromPhysicalPath(New Uri(spath).AbsoluteUri & sbookmark)
    End Sub
End Module
