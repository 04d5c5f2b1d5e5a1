Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Moves and resizes the enumerated controls by the change in parent size since the last call. Each
''' control uses the flags registered under its Name &amp; Tag key.
''' </summary>
Friend Class CResizeControls
    '=========================================================================
    ' Calling Setinitialsize after echo resize will speed up this routine 50%
    'there is a bug with maximized start windows and they do not get
    'positioned properly
    '
    ' State      Description
    ' -----      -------------------------------------------------
    ' mrobjControls class level object referrence to id the objects for autosizing
    'mcolControls_Info holds the info for all of the objects)
    'mlngPrevCX             Lresized the width of the parent form
    'mlngPrevCY             Lresized the height of the Parent forms
    '=========================================================================

    '
    '==================================================================================
    '
    Private Const msCLASS_NAME As String = "CResizeControls :: "
    '
    Private mrobjControls As Object
    Private mcolControlInfo As VB.Collection
    Private mlngPrevCX As Integer
    Private mlngPrevCY As Integer
    Private mlngMinWidth As Integer
    Private mlngMinHeight As Integer
    '
    '==================================================================================
    '
    Public Enum enumResizeConstants
        '
        ANCHORE_LEFT = &H0
        ''' <summary>
        ''' Left and top are both 0, so they mean no flag set. Testing for them with And is always
        ''' false, and only right, bottom, horizontal centre and resize bits move anything.
        ''' </summary>
        ANCHORE_TOP = &H0
        '
        ANCHORE_RIGHT = &H1
        '
        ANCHORE_BOTTOM = &H2
        '
        ANCHORE_HORCEN = &H4
        '
        ANCHORE_VERCEN = &H8
        '
        RESIZE_HOR = &H10
        '
        RESIZE_VER = &H20
        '
        RESIZE_BOTH = (RESIZE_HOR Or RESIZE_VER)
    End Enum
    '
    '=============================================
    'set the initial size and cache it
    '=============================================
    Public Sub SetInitialSize(ByVal lngWidth As Integer, ByVal lngHeight As Integer)
        Try
            ' Deltas are added to control positions converted to twips, so the sizes passed here
            ' and to AdjustControls must also be twips.
            mlngPrevCX = lngWidth
            mlngPrevCY = lngHeight
        Catch excep As Exception
            Err.Raise(Err.Number, "CResizeControls :: SetInitialSize")
        End Try
    End Sub
    '
    '=============================================
    'set the minimum size (absolute) for the
    'mom foce (0 by default, set again after the
    'start window)cact
    '=============================================
    Public Sub SetMinimumSize(ByVal lngWidth As Integer, ByVal lngHeight As Integer)
        Try
            ' Zero means no minimum. Any nonzero value, including a negative one, turns the clamp
            ' on.
            mlngMinWidth = lngWidth
            mlngMinHeight = lngHeight
        Catch excep As Exception
            Err.Raise(Err.Number, "CResizeControls :: SetMinimumSize")
        End Try
    End Sub
    '
    '=============================================
    'call this guy when the form size gets changed
    '=============================================
    Public Sub AdjustControls(ByVal lngCtlWidth As Integer, ByVal lngCtlHeight As Integer)

        Dim intInfo As Short
        Dim lngDeltaX As Integer
        Dim lngDeltaY As Integer
        Dim lngCtlLeft As Integer
        Dim lngCtlWidth1 As Integer
        Dim lngCtlTop As Integer
        Dim lngCtlHeight1 As Integer
        Dim ctlWork As System.Windows.Forms.Control
        Dim varKey As Object

        Try
            '+
            'respect the mimimum, if any
            If mlngMinWidth Then
                ' The clamp comes before the delta. With a minimum of 6000 and a request of 4500,
                ' the delta uses 6000, and 6000 is stored as the previous width.
                If lngCtlWidth < mlngMinWidth Then
                    lngCtlWidth = mlngMinWidth
                End If
            End If
            '
            If mlngMinHeight Then
                If lngCtlHeight < mlngMinHeight Then
                    lngCtlHeight = mlngMinHeight
                End If
            End If
            '
            lngDeltaX = lngCtlWidth - mlngPrevCX
            ' change in width of parent form
            lngDeltaY = lngCtlHeight - mlngPrevCY
            ' change in height of parent form
            'If the mimimum width and height are set this allows the
            'the window start small then size in size
            'This code is usefual for the start window. The Start window is small but
            'becomes larger as the program user opens items.  At that time the
            'User can opt to resize the screen to fit the initial size of the screen
            '+
            'resize your controls if the height or width of the parent has changed
            If mlngPrevCX <> 0 And Not mrobjControls Is Nothing And (lngDeltaX <> 0 Or lngDeltaY <> 0) Then

                ' While the previous width is 0, nothing moves and only the size is recorded. That
                ' holds after New or after PrevCX is set to 0. For example, going from 9000 to
                ' 10500 gives a delta of 1500: a RESIZE_HOR control grows 1500, and an
                ' ANCHORE_RIGHT control moves 1500.
                For Each ctlWork In mrobjControls
                    'get the info bits for the controls. The control name is combine with the tag to allow
                    'differentiating between non-indexed an indexed controls. If the control is a member of a
                    'control array with index values, then you the tag vaules as the indexing vaules. If you have a
                    'single control you want resized uniquely in a class - tag can store the class name to generate a
                    'unique identifyrt
                    varKey = ctlWork.Name & ctlWork.Tag
                    ' A key with no entry makes Anchore show message 3087 and return 0. That
                    ' control then keeps its place and size.
                    intInfo = Anchore(varKey)
                    If intInfo <> -1 Then
                        lngCtlLeft = PixelsToTwipsX(ctlWork.Left)
                        lngCtlWidth1 = PixelsToTwipsX(ctlWork.Width)
                        lngCtlTop = PixelsToTwipsY(ctlWork.Top)
                        lngCtlHeight1 = PixelsToTwipsY(ctlWork.Height)
                        '
                        ' if user specified resize horizontally, adjust width
                        If (intInfo And enumResizeConstants.RESIZE_HOR) Then
                            ' Width changes before centring, so the centre step uses the new
                            ' width.
                            lngCtlWidth1 = lngCtlWidth1 + lngDeltaX
                        End If
                        '
                        ' if user specified anchoring to the right, move left
                        If (intInfo And enumResizeConstants.ANCHORE_RIGHT) Then
                            lngCtlLeft = lngCtlLeft + lngDeltaX
                        End If
                        '
                        ' if user specified resize vertically, adjust height
                        If (intInfo And enumResizeConstants.RESIZE_VER) Then
                            lngCtlHeight1 = lngCtlHeight1 + lngDeltaY
                        End If
                        ' if user specified anchoring to the bottom, move top
                        If (intInfo And enumResizeConstants.ANCHORE_BOTTOM) Then
                            lngCtlTop = lngCtlTop + lngDeltaY
                        End If
                        'These is multiple monitor bug. Circumvent by starting with ours and we'll figure out
                        'what works. Code make sit easier to read.
                        If (intInfo And enumResizeConstants.ANCHORE_HORCEN) <> 0 AndAlso Not ctlWork.FindForm Is Nothing Then lngCtlLeft = ((PixelsToTwipsX(CType(ctlWork.FindForm, Windows.Forms.Control).ClientSize.Width) - lngCtlWidth1) / 2)
                        ctlWork.Left = TwipsToPixelsX(lngCtlLeft)
                        ctlWork.Width = TwipsToPixelsX(lngCtlWidth1)
                        ctlWork.Top = TwipsToPixelsY(lngCtlTop)
                        ctlWork.Height = TwipsToPixelsY(lngCtlHeight1)
                    End If
                Next
            End If
            ' This is reached only if every control was handled. An exception partway through
            ' leaves the later controls and the previous size unchanged.
            mlngPrevCX = lngCtlWidth : mlngPrevCY = lngCtlHeight
        Catch excep As Exception
            GNShowErrorMessage(3092, "CResizeControl::AdjustControls", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    '+
    '=============================================
    'init the object with the form and parent -
    'the info for the controls may be set by passint in the parent
    'and using the for... each loop here, or by calling the parent
    'and later by setcontrolinfo method
    '=============================================
    Public Function bInitObjects(ByRef robjControls As Object) As Boolean
        '=============================================
        'init the object with the contols
        '=============================================
        Try
            bInitObjects = False
            ' The object must be enumerable as Control items, for example a form's Controls.
            mrobjControls = robjControls
            ' Registered flags live in this collection. Calling this again drops all entries added
            ' earlier, so call it before bSetControlInfo.
            mcolControlInfo = New VB.Collection
            bInitObjects = True
        Catch excep As Exception
            bInitObjects = False
            GNShowErrorMessage(3007, "CResizeControl bInitObjects", MsgBoxStyle.Exclamation)
        End Try
    End Function
    '+
    '=============================================
    Public Function bSetControlInfo(ByVal sName As String, ByVal eAnchore As enumResizeConstants) As Boolean
        Try
            bSetControlInfo = False
            ' Before bInitObjects nothing is stored and the result is False.
            If Not mcolControlInfo Is Nothing Then
                'subscripts for a collection are Index and Key values
                mcolControlInfo.Add(eAnchore, sName)
                bSetControlInfo = True
            End If
        Catch excep As Exception
            GNShowErrorMessage(3086, "CResizeControl::bSetControlInfo", MsgBoxStyle.Exclamation)
        End Try
    End Function
    ' this property will fix other problems by letting us turn anchoring on/off at will
    Default Public ReadOnly Property Anchore(ByVal sName As Object) As enumResizeConstants
        Get
            Try
                'this traps errors if the object is not in the collection
                Anchore = CInt(mcolControlInfo.Item(sName))
            Catch excep As Exception
                GNShowErrorMessage(3087, "CResizeControl::Anchore", MsgBoxStyle.Exclamation)
            End Try
        End Get
    End Property
    '
    Public Property PrevCX() As Integer
        Get
            Try
                PrevCX = mlngPrevCX
            Catch excep As Exception
                GNShowErrorMessage(3088, "CResizeControl::PrevCX", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                ' Setting 0 makes the next AdjustControls only record the size.
                mlngPrevCX = Value
            Catch excep As Exception
                GNShowErrorMessage(3088, "CResizeControl::PrevCX", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
    '
    Public Property PrevCY() As Integer
        Get
            Try
                PrevCY = mlngPrevCY
            Catch excep As Exception
                GNShowErrorMessage(3089, "CResizeControl::PrevCY", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                mlngPrevCY = Value
            Catch excep As Exception
                GNShowErrorMessage(3089, "CResizeControl::PrevCY", MsgBoxStyle.Exclamation)
            End Try

        End Set
    End Property
    '
    Public Property MinWidth() As Integer
        Get
            Try
                MinWidth = mlngMinWidth
            Catch excep As Exception
                GNShowErrorMessage(3090, "CResizeControl::MinWidth", MsgBoxStyle.Exclamation)
            End Try
        End Get

        Set(ByVal Value As Integer)
            Try
                mlngMinWidth = Value
            Catch excep As Exception
                GNShowErrorMessage(3090, "CResizeControl::MinWidth", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
    '
    Public Property MinHeight() As Integer
        Get
            Try
                MinHeight = mlngMinHeight
            Catch excep As Exception
                GNShowErrorMessage(3091, "CResizeControl::MinHeight", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                mlngMinHeight = Value
            Catch excep As Exception
                GNShowErrorMessage(3091, "CResizeControl::MinWidth", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
    '
    Private Sub Class_Initialize_Renamed()
        '=============================================
        'init the defaults
        '=============================================
        Try
            ' All zero means no minimum, and the first AdjustControls only records the size.
            mlngMinHeight = 0
            mlngMinWidth = 0
            mlngPrevCX = 0
            mlngPrevCY = 0
        Catch excep As Exception
            MsgBox(excep.Message, MsgBoxStyle.Exclamation, "CResizeControls::Class_Initialize_Renamed()")
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class ' class ends
