' Provides a favorites settings page as a user control with two check boxes, exposed as the
' ShowIcons and ShowInContentView properties. ReadProperties loads both from the registry, using
' True when a value is missing, and SaveProperties writes them back under the same key names.
' InitialLoad runs ReadProperties, and IsModified compares the icons box with the stored favorites
' flag. Colour and font changes are applied to the control and both check boxes together. Each
' member catches its own exceptions and reports them through GNShowErrorMessage rather than
' rethrowing.
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class KB_FAV_Properties
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Checked means favorites are shown, so HideFavorites gets the inverse of the box. This is set
    ''' directly on a new CContent, apart from SaveProperties.
    ''' </summary>
    Private Sub chkShowFav_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim clsContent As New KB_Utilities.CContent
        Try
            If chkShowFav.CheckState = Windows.Forms.CheckState.Checked Then
                clsContent.HideFavorites = False
            Else
                clsContent.HideFavorites = True
            End If
        Catch
            ' A failure here is reported as a registry write error, shown as information rather
            ' than as an exclamation.
            GNShowErrorMessage(gERR_WRITE_REGISTRY, "KB_Favorites Property Page - chkShowFav_Click", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub UserControl_Initialize()

        Try
            ' Captions come from resource strings rather than designer text.
            chkShowFav.Text = GNGetResString(gIDS_SHOW_FAV_CV)
            chkShowIcons.Text = GNGetResString(gIDS_SHOW_ICONS)
        Catch ex As Exception
            GNShowErrorMessage(gERR_USER_CTRL_INITIALIZE, "KB_Fav_Properties::UserControl_Initialize", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Sub ChangeColor(ByVal lngColor As Integer)
        Try
            ' FromOle reads the integer as an OLE colour in blue-green-red byte order, so &H0000FF
            ' gives red. The same colour is applied to the control and both boxes.
            Me.BackColor = System.Drawing.ColorTranslator.FromOle(lngColor)
            Me.chkShowFav.BackColor = System.Drawing.ColorTranslator.FromOle(lngColor)
            Me.chkShowIcons.BackColor = System.Drawing.ColorTranslator.FromOle(lngColor)
        Catch ex As Exception
            GNShowErrorMessage(gERR_CHANGING_COLOR, "KB_Fav_Properties::ChangeColor", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Sub ChangeFont(ByVal lngSize As Integer, ByVal sFontName As String)

        Try
            ' Name and size are changed in two steps, each building a new font from the previous
            ' one. The check boxes get the same pair so all three fonts match.
            Me.Font = FontChangeName(Me.Font, sFontName)
            Me.Font = FontChangeSize(Me.Font, lngSize)

            With Me.chkShowFav
                .Font = FontChangeName(.Font, sFontName)
                .Font = FontChangeSize(.Font, lngSize)
            End With

            With Me.chkShowIcons
                .Font = FontChangeName(.Font, sFontName)
                .Font = FontChangeSize(.Font, lngSize)
            End With
        Catch ex As Exception
            GNShowErrorMessage(gERR_CHANGING_FONT, "KB_Fav_Properties::ChangeFont", MsgBoxStyle.Exclamation)
        End Try
    End Sub


    Public Property ShowIcons() As Boolean
        Get
            Try
                ' Any state other than Unchecked, including Indeterminate, reads as True. If an
                ' exception is caught, the getter returns the Boolean default False.
                ShowIcons = IIf(Me.chkShowIcons.CheckState = Windows.Forms.CheckState.Unchecked, False, True)
            Catch ex As Exception
                GNShowErrorMessage(gERR_SHOWICONS, "KB_Fav_Properties::ShowIcons", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal bShowIcons As Boolean)
            Try
                ' IIf returns Object, which is converted back to a CheckState on assignment.
                Me.chkShowIcons.CheckState = IIf(bShowIcons, Windows.Forms.CheckState.Checked, Windows.Forms.CheckState.Unchecked)
            Catch ex As Exception
                GNShowErrorMessage(gERR_SHOWICONS, "KB_Fav_Properties::ShowIcons", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
    Public Property ShowInContentView() As Boolean
        Get
            Try
                ShowInContentView = IIf(Me.chkShowFav.CheckState = Windows.Forms.CheckState.Unchecked, False, True)
            Catch ex As Exception
                GNShowErrorMessage(gERR_SHOWINCONTENTVIEW, "KB_Fav_Properties::ShowInContentView ", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal bShowFav As Boolean)
            Try
                Me.chkShowFav.CheckState = IIf(bShowFav, Windows.Forms.CheckState.Checked, Windows.Forms.CheckState.Unchecked)
            Catch ex As Exception
                GNShowErrorMessage(gERR_SHOWINCONTENTVIEW, "KB_Fav_Properties::ShowInContentView ", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property

    Public Sub ReadProperties()

        Dim vValue As Object

        Try
            ' When GNbReadRegistry reports success, vValue supplies the setting. Otherwise the
            ' default True is used. IIf evaluates its arguments left to right, so vValue is read
            ' after the lookup.
            ShowIcons = IIf(GNbReadRegistry("ShowIcons", vValue), vValue, True)
            ShowInContentView = IIf(GNbReadRegistry("ShowFavInContentsView", vValue), vValue, True)


        Catch ex As Exception
            GNShowErrorMessage(gERR_READ_REGISTRY, "KB_FAV_Properties::ReadProperties", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Sub SaveProperties()
        Try
            ' These key names must match those read in ReadProperties.
            GNSaveRegistry("ShowIcons", ShowIcons)
            GNSaveRegistry("ShowFavInContentsView", ShowInContentView)
        Catch ex As Exception
            GNShowErrorMessage(gERR_WRITE_REGISTRY, "KB_FAV_Properties::SaveProperties", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Function InitialLoad() As Boolean

        Try
            ' Both the normal path and the error path return False. ReadProperties reports its own
            ' errors.
            InitialLoad = False
            Call ReadProperties()
        Catch ex As Exception
            GNShowErrorMessage(gERR_INIT_INTERNAL_MEM, "KB_FAV_Properties::InitialLoad", MsgBoxStyle.Exclamation)
            InitialLoad = False
        End Try
    End Function

    Public Function IsModified() As Boolean

        Dim bHideIcons As Boolean

        Try
            Dim clsFav As New KB_Utilities.CFavorites

            IsModified = False
            ' Only the icons setting is compared. ShowInContentView is not checked here.
            bHideIcons = clsFav.HideIcons

            ' Equal values mean the box disagrees with the stored hide flag, because one value
            ' means hide and the other means show. For example, HideIcons True with the box
            ' checked gives True.
            If bHideIcons = ShowIcons Then
                IsModified = True
            End If
        Catch ex As Exception
            GNShowErrorMessage(gERR_IS_MODIFIED, "KB_FAV_Properties IsModified", MsgBoxStyle.Exclamation)
            IsModified = False
        End Try
    End Function

End Class
