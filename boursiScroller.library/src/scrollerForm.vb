' Runs a ticker bar as a Windows Forms window that slides in and out, scrolls messages and fades,
' driven by a 10 ms timer whose ticks call computeScroll. Each tick moves the bar, advances the
' scroller and invalidates the window, and OnPaintBackground then applies auto-move and has the
' scroller draw. main_Load reads settings through the scroller's xml object, and its Finally block
' builds the buffer, paint timer and context menu even when loading failed. A background thread
' running connect syndicates tickers, does a one-time update check and sleeps between rounds; it
' reaches the UI only through setTrayIcon's BeginInvoke and the alert stack that WndProc drains.
' Mouse, tray, hot key and menu events change the scroller's state, which the next ticks show, and
' a small certificate policy class accepts only certificates with no reported problem.
Imports System.Text
Imports System.Threading

Public Class scrollerForm

    ''' <summary>
    ''' Lazily filled caches for the configured offsets; -1 means not read yet, so a configured
    ''' value of -1 is read again on each access.
    ''' </summary>
    Private mint_Ydelta As Integer = -1
    Private mint_Xdelta As Integer = -1

    Private mint_width As Integer = -1
    ''' <summary>
    ''' The scroller is built with this form, and every other member reaches settings, messages and
    ''' drawing through it.
    ''' </summary>
    Private mobj_scroller As New scroller(Me)

    Private mobj_httpThread As Thread = Nothing

    ''' <summary>
    ''' mbln_httpThread is the run flag that connect checks; connect sets mbln_httpThreadHasEnded
    ''' when its loop exits, and the httpThread setter polls it.
    ''' </summary>
    Private mbln_httpThread As Boolean = False
    Private mbln_paintThread As Boolean = False
    Private mbln_httpThreadHasEnded As Boolean = True

    ''' <summary>
    ''' Pixels moved per tick while sliding in or out; set to 100 at each slide start and divided by
    ''' 1.1 on each tick.
    ''' </summary>
    Private mint_hideSpeed As Integer = 100
    Private mbln_closing As Boolean = False
    Private mbln_dragging As Boolean = False
    Private mint_xDrag As Integer
    Private mint_yDrag As Integer
    ''' <summary>
    ''' Four slots, of which main_Load fills 0 to 2 for the tray icon states.
    ''' </summary>
    Private mobj_icon(3) As Icon
    ''' <summary>
    ''' Pending alert texts, pushed by the alert property (from the connect thread too) and popped
    ''' one per window message in WndProc, newest first.
    ''' </summary>
    Private mobj_alert As New Stack
    ''' <summary>
    ''' Logical top of the bar's resting place; auto-move compares both Top and the pointer against
    ''' it.
    ''' </summary>
    Private mint_top As Integer = 0
    Private mbln_mouseHover As Boolean = False
    ''' <summary>
    ''' -9999 marks no known pointer X; that value is what draw receives while the pointer is
    ''' outside the bar.
    ''' </summary>
    Private mint_lastKnownX As Integer = -9999
    ''' <summary>
    ''' Cleared on the first connect round, so the update check runs at most once per form.
    ''' </summary>
    Private mbln_needToCheckUpdate As Boolean = True
    ''' <summary>
    ''' True while auto-move holds the bar pushed down out of the pointer's way.
    ''' </summary>
    Private mbln_autoMoved As Boolean = False
    Private mstr_macAddress As String

    Private mobj_contextMenu As New ContextMenu
    Private mobj_timerPaint As System.Windows.Forms.Timer
    Private mobj_notifyIconScroller As NotifyIcon
    Private mobj_menuItemQuit As New MenuItem
    Private mobj_menuItemOnTop As New MenuItem
    Private mobj_menuItemLockSpeed As MenuItem
    Private mobj_menuItemLockFontSize As MenuItem
    Private mobj_menuItemAutoMove As MenuItem
    Private mobj_menuItemDeleteMessage As MenuItem

    Private mobj_menuItemSave As MenuItem
    Private mobj_menuItemDisabledValues As MenuItem

    Public Sub New()

        MyBase.New()

        'Cet appel est requis par le concepteur de formulaires Windows.
        InitializeComponent()

        'Ajoutez le code d'initialisation après l'appel à InitializeComponent

    End Sub

    ''' <summary>
    ''' Read once from the Y attribute of the display node; a value that can't be converted becomes
    ''' 0 and is cached.
    ''' </summary>
    Private ReadOnly Property Delta_Y() As Integer
        Get
            If mint_Ydelta = -1 Then
                Try
                    mint_Ydelta = Convert.ToInt32(Me.scroller.xml("//display", "Y", "0"))
                Catch
                    mint_Ydelta = 0
                End Try
            End If
            Return mint_Ydelta
        End Get
    End Property
    Private ReadOnly Property Delta_X() As Integer
        Get
            If mint_Xdelta = -1 Then
                Try
                    mint_Xdelta = Convert.ToInt32(Me.scroller.xml("//display", "X", "0"))
                Catch
                    mint_Xdelta = 0
                End Try
            End If
            Return mint_Xdelta
        End Get
    End Property
    ''' <summary>
    ''' Read once: a missing, unconvertible or below-1 width falls back to the primary screen width,
    ''' which is applied to the base form; later reads return the base width as the form holds it.
    ''' </summary>
    Public Overloads ReadOnly Property Width() As Integer
        Get
            If mint_width = -1 Then
                Try
                    mint_width = Convert.ToInt32(Me.scroller.xml("//display", "width", "0"))
                Catch
                End Try
                If mint_width < 1 Then
                    mint_width = Screen.PrimaryScreen.Bounds.Width
                End If
                MyBase.Width = mint_width
            End If
            Return MyBase.Width
        End Get
    End Property
    ''' <summary>
    ''' Left and Top are logical positions measured from the configured offsets: with Delta_X = 100,
    ''' setting Left to 0 puts the window at screen X 100, and reading it gives 0 back. The slide
    ''' and auto-move code work only in these logical values.
    ''' </summary>
    Public Overloads Property Left() As Integer
        Get
            Return MyBase.Left - Me.Delta_X
        End Get
        Set(ByVal Value As Integer)
            MyBase.Left = Value + Me.Delta_X
        End Set
    End Property
    Public Overloads Property Top() As Integer
        Get
            Return MyBase.Top - Me.Delta_Y
        End Get
        Set(ByVal Value As Integer)
            MyBase.Top = Value + Me.Delta_Y
        End Set
    End Property
    ''' <summary>
    ''' Default indexer over the tray icons, valid for indexes 0 to 3; main_Load doesn't load slot
    ''' 3.
    ''' </summary>
    Default Public ReadOnly Property icon(ByVal aint_index As Integer) As Icon
        Get
            Return mobj_icon(aint_index)
        End Get
    End Property
    ''' <summary>
    ''' Starts or stops the Windows Forms paint timer, whose ticks run on the UI thread; main_Load
    ''' must have created the timer first.
    ''' </summary>
    Public WriteOnly Property paintThread() As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                mbln_paintThread = True
                mobj_timerPaint.Start()
            Else
                mbln_paintThread = False
                mobj_timerPaint.Stop()
            End If
        End Set
    End Property
    ''' <summary>
    ''' True starts a new thread on connect with the caller's culture, so values parse and format
    ''' alike on both threads. False clears the run flag, which connect checks on each loop and each
    ''' second of its sleep, then polls mbln_httpThreadHasEnded every 500 ms, blocking the caller.
    ''' </summary>
    Public WriteOnly Property httpThread() As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                mobj_httpThread = New Thread(AddressOf connect)
                mobj_httpThread.CurrentCulture = Thread.CurrentThread.CurrentCulture
                mbln_httpThread = True
                mobj_httpThread.Start()
            Else
                mbln_httpThread = False
                While Not mbln_httpThreadHasEnded
                    Thread.Sleep(500)
                End While
            End If
        End Set
    End Property
    Public WriteOnly Property saveIsAllowed() As Boolean
        Set(ByVal Value As Boolean)
            If Not mobj_menuItemSave Is Nothing Then
                mobj_menuItemSave.Enabled = Value
            End If
        End Set
    End Property
    Public ReadOnly Property scroller() As scroller
        Get
            Return mobj_scroller
        End Get
    End Property
    Public WriteOnly Property alert() As String
        Set(ByVal Value As String)
            mobj_alert.Push(Value)
        End Set
    End Property
    ''' <summary>
    ''' Setting the height rebuilds the scroller's buffer, so the drawing surface follows the new
    ''' size.
    ''' </summary>
    Public Overloads Property height() As Integer
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Integer)
            MyBase.Height = Value
            If Not Me.scroller Is Nothing Then Me.scroller.createBuffer()
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the base flag, which stays True during a slide-out until computeScroll
    ''' hides the window.
    ''' </summary>
    Public Overloads Property visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Hiding starts only when no slide is running and the bar is fully in (Left 0); it
            ' then slides left with tray icon 2. Showing while hidden and idle makes the window
            ' visible off-screen and slides it right with tray icon 0.
            If Value = False Then
                If Me.scroller.direction = Direction.E_NONE Then
                    mint_hideSpeed = 100
                    If Left = 0 Then
                        mobj_notifyIconScroller.Icon = mobj_icon(2)
                        Me.scroller.direction = Direction.E_LEFT
                    End If
                End If
            Else
                ' Forcing TopMost on and then back to the menu's choice raises the window above
                ' others when it is shown, even with On Top unchecked.
                Me.TopMost = True
                Me.TopMost = mobj_menuItemOnTop.Checked
                If Me.scroller.direction = Direction.E_NONE And _
                    Not MyBase.Visible Then
                    MyBase.Visible = True
                    mint_hideSpeed = 100
                    Me.scroller.direction = Direction.E_RIGHT
                    mobj_notifyIconScroller.Icon = mobj_icon(0)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Anything that fails in the inner block, a missing settings file included, becomes the
    ''' scroller's error message instead of stopping the load. The Finally part then builds what the
    ''' bar needs to run and paint.
    ''' </summary>
    Private Sub main_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Try
                ' Icons come from resources embedded in this assembly: 0 is used while the bar is
                ' shown, 1 while syndicating and 2 while it is hidden or sliding out.
                mobj_icon(0) = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Icon1.ico"))
                mobj_icon(1) = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Icon2.ico"))
                mobj_icon(2) = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Icon3.ico"))

                mobj_notifyIconScroller = New NotifyIcon
                AddHandler mobj_notifyIconScroller.MouseDown, AddressOf NotifyIconScroller_MouseDown
                mobj_notifyIconScroller.Icon = mobj_icon(0)
                mobj_notifyIconScroller.Visible = True

                Me.scroller.xml.resetOrder()

                ' Without a settings file the load stops here through the exception; otherwise the
                ' tray tooltip shows the file's path.
                If Not Me.scroller.xml.seekFile() Then
                    Throw New System.Exception(String.Format(constants.ERROR_NO_XML_FOUND))
                Else
                    mobj_notifyIconScroller.Text = Me.scroller.xml.xmlFile
                End If

                ' The culture named in the syndications node is set on the UI thread before
                ' strings and syndications are read, and the HTTP thread later copies it.
                Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(Me.scroller.xml("//syndications", "cultureinfo", Nothing))
                Me.scroller.xml.readStrings()
                Me.scroller.xml.readSyndications()

                ' The MAC address's ASCII bytes are Base64-encoded for the mac query parameter of
                ' the message request in connect.
                mstr_macAddress = System.Convert.ToBase64String((New ASCIIEncoding).GetBytes(fnc.getMacAddress))

                fnc.readImage(constants.SPLASH_SCREEN, constants.SPLASH_SCREEN_FILE)
                fnc.readImage(constants.UP_IMG, constants.UP_IMG_FILE)
                fnc.readImage(constants.DOWN_IMG, constants.DOWN_IMG_FILE)
                fnc.readImage(constants.STABLE_IMG, constants.STABLE_IMG_FILE)

                mobj_menuItemDisabledValues = New MenuItem(constants.MENU_DISABLED_VALUES)
                mobj_menuItemDisabledValues.Visible = False

                Me.scroller.xml.readData()
                changeCursor()

                mobj_menuItemLockSpeed = New MenuItem(constants.MENU_LOCKSPEED, AddressOf MenuItemLockSpeed_Click)
                mobj_menuItemOnTop = New MenuItem(constants.MENU_ONTOP, AddressOf MenuItemOnTop_Click)
                mobj_menuItemLockFontSize = New MenuItem(constants.MENU_LOCKSIZE, AddressOf MenuItemLockFontSize_Click)
                mobj_menuItemAutoMove = New MenuItem(constants.MENU_AUTOMOVE, AddressOf MenuItemAutoMove_Click)
                mobj_menuItemDeleteMessage = New MenuItem(constants.MENU_DELETE_MESSAGE, AddressOf MenuItemDeleteMessage_Click)

                mobj_menuItemSave = New MenuItem(constants.MENU_SAVE, AddressOf MenuItemSave_Click)

                AddHandler HotKeyPressed, AddressOf hotKey_Pressed

                ' The hide/show hot key defaults to Ctrl+Shift+Down; the hotkey node's modifier
                ' and key attributes, read as integers, replace those defaults.
                Dim lenm_modifier As HotKey.HotKeyModifiers
                Dim lenm_key As Keys
                lenm_modifier = HotKey.HotKeyModifiers.Control Or HotKey.HotKeyModifiers.Shift
                lenm_key = Keys.Down
                lenm_modifier = CInt(Me.scroller.xml.readXmlAttribute("//hotkey", "modifier", lenm_modifier.ToString))
                lenm_key = CInt(Me.scroller.xml.readXmlAttribute("//hotkey", "key", Convert.ToInt32(lenm_key).ToString))

                addHotKey(constants.HK_HIDESHOW, lenm_key, lenm_modifier)

            Catch x As Exception
                Me.scroller.errorMessage = x.Message
            End Try
        Finally
            Me.scroller.createBuffer()
            mobj_timerPaint = New System.Windows.Forms.Timer
            mobj_timerPaint.Interval = 10
            AddHandler mobj_timerPaint.Tick, AddressOf TimerPaint_Tick


            mobj_menuItemQuit = New MenuItem(constants.MENU_QUIT, AddressOf MenuItemQuit_Click)
            mobj_menuItemQuit.DefaultItem = True

            ' Save is the last item made. A settings file that failed to load before it gets the
            ' bar with only Quit, as no file does.
            If Not mobj_menuItemSave Is Nothing Then
                mobj_menuItemLockSpeed.Checked = Me.scroller.speedLocked
                mobj_menuItemLockFontSize.Checked = Me.scroller.fontSizeLocked
                mobj_menuItemAutoMove.Checked = Me.scroller.autoMove
                mobj_menuItemOnTop.Checked = Me.scroller.onTop

                mobj_menuItemSave.Enabled = False

                ' Each item is inserted at index 0, so the menu ends up reversed, with Delete
                ' message on top and Quit at the bottom. The two adjacent separators above About
                ' are where addMenu's default index lands: with these 15 items, Count - 4 = 11
                ' puts a new item between them.
                addMenu(mobj_menuItemQuit, 0)
                addMenu(New MenuItem("-"), 0)
                addMenu(New MenuItem("About", AddressOf Me.about), 0)
                addMenu(New MenuItem("-"), 0)
                addMenu(New MenuItem("-"), 0)
                addMenu(mobj_menuItemDisabledValues, 0)
                addMenu(mobj_menuItemSave, 0)
                addMenu(New MenuItem("-"), 0)
                addMenu(mobj_menuItemAutoMove, 0)
                addMenu(mobj_menuItemLockFontSize, 0)
                addMenu(mobj_menuItemLockSpeed, 0)

                addMenu(New MenuItem("-"), 0)
                addMenu(mobj_menuItemOnTop, 0)
                addMenu(New MenuItem("-"), 0)
                addMenu(mobj_menuItemDeleteMessage, 0)
            Else
                addMenu(mobj_menuItemQuit, 0)
            End If

            Me.SetStyle(ControlStyles.AllPaintingInWmPaint _
                Or ControlStyles.DoubleBuffer _
                Or ControlStyles.UserPaint, True)
            ' The bar starts one width left of its logical origin, off-screen, and appears only
            ' once visible slides it in. Its height is twice the font size, so font size 12 gives
            ' 24.
            Me.Left = 0 - Me.Width
            Me.height = Me.scroller.fontSize * 2
            Me.BackColor = Me.scroller.color
            Me.Opacity = Me.scroller.opacity
            Me.TopMost = Me.scroller.onTop

            Me.scroller.xml.updateOrder(mint_top)

            ' From here on, computeScroll runs every 10 ms.
            Me.paintThread = True
        End Try
    End Sub

    ''' <summary>
    ''' Auto-move runs here, once per repaint and before drawing. With auto-move on and both locks
    ''' set, a pointer within one bar height below mint_top + Delta_Y pushes the bar down 5 px per
    ''' paint until Top reaches mint_top + height. With height 24, Top goes 0, 5, ... 25, and then
    ''' mbln_autoMoved turns True. The band then widens to two heights to cover the pushed bar, and
    ''' once the pointer leaves it the bar climbs back 1 px per paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        If mbln_autoMoved Then
            If Me.scroller.autoMove And _
                Me.scroller.speedLocked And _
                Me.scroller.fontSizeLocked And _
                Cursor.Position.Y >= mint_top + Me.Delta_Y And _
                Cursor.Position.Y < mint_top + Me.Delta_Y + Me.height * 2 Then
                mbln_autoMoved = True
            Else
                mbln_autoMoved = False
                If Me.Top > mint_top Then
                    Me.Top = Me.Top - 1
                End If
            End If
        Else
            If Me.scroller.autoMove And _
                Me.scroller.speedLocked And _
                Me.scroller.fontSizeLocked And _
                Cursor.Position.Y >= mint_top + Me.Delta_Y And _
                Cursor.Position.Y < mint_top + Me.Delta_Y + Me.height Then
                If Me.Top < mint_top + Me.height Then
                    Me.Top = Me.Top + 5
                    mbln_autoMoved = False
                Else
                    mbln_autoMoved = True
                End If
            Else
                mbln_autoMoved = False
                If Me.Top > mint_top Then
                    Me.Top = Me.Top - 1
                End If
            End If
        End If
        ' The scroller draws in the background paint, given the pointer's last X or -9999.
        If Me.Visible = True Then
            Me.scroller.draw(pevent.Graphics, mint_lastKnownX)
        End If
    End Sub
    Private Sub main_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseHover
        mbln_mouseHover = True
    End Sub
    ''' <summary>
    ''' Leaving the bar ends any pause left from a drag and forgets the pointer X, so drawing stops
    ''' following it.
    ''' </summary>
    Private Sub main_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseLeave
        mbln_mouseHover = False
        Me.scroller.paused = False
        mint_lastKnownX = -9999
    End Sub
    ''' <summary>
    ''' A left click on the tray icon shows the bar. Any other button opens the menu without Delete
    ''' message and tells the scroller the menu came from the tray (True). The delete item exists
    ''' only after main_Load has got past creating the menu items.
    ''' </summary>
    Private Sub NotifyIconScroller_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Me.visible = True
        Else
            If Not mobj_menuItemDeleteMessage Is Nothing Then
                mobj_menuItemDeleteMessage.Visible = False

                Me.scroller.raisePopupMenu(True)
            End If
            Me.showContextMenu()
        End If
    End Sub
    ''' <summary>
    ''' Quit doesn't close at once: computeScroll sees mbln_closing and lowers opacity by 0.01 per
    ''' tick before closing the form.
    ''' </summary>
    Private Sub MenuItemQuit_Click(ByVal sender As Object, ByVal e As EventArgs)
        mbln_closing = True
        Me.scroller.raiseClosing()
    End Sub
    Private Sub MenuItemSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.scroller.xml.save()
    End Sub
    Private Sub MenuItemOnTop_Click(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        Me.TopMost = mobj_menuItemOnTop.Checked
        Me.scroller.onTop = Me.TopMost
    End Sub
    ''' <summary>
    ''' lbln_preventOpen starts as True; if it is still True after the double-click event the bar is
    ''' hidden, and if it comes back False the bar is shown.
    ''' </summary>
    Private Sub main_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DoubleClick
        Dim lbln_preventOpen As Boolean = True
        Me.scroller.raiseScrollDoubleClick(Me.scroller.selectedMessage, lbln_preventOpen)
        Me.visible = Not lbln_preventOpen
    End Sub
    ''' <summary>
    ''' The right button opens the menu, showing Delete message only when the selected message isn't
    ''' a scrollTicker. Other buttons start a drag from the pointer's spot, pause scrolling until
    ''' MouseUp and raise the click event for the selected message. Any exception here is swallowed.
    ''' </summary>
    Private Sub main_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                If Not mobj_menuItemDeleteMessage Is Nothing Then
                    Me.scroller.raisePopupMenu(False)

                    If TypeOf Me.scroller.selectedMessage Is scrollTicker Then
                        mobj_menuItemDeleteMessage.Visible = False
                    Else
                        mobj_menuItemDeleteMessage.Visible = True
                    End If
                End If
                Me.showContextMenu()
            Else
                mint_xDrag = e.X
                mint_yDrag = e.Y
                Me.scroller.paused = True
                mbln_dragging = True

                Me.scroller.raiseScrollClick(Me.scroller.selectedMessage)
            End If
        Catch
        End Try
    End Sub
    Private Sub main_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        mbln_dragging = False
        Me.scroller.paused = False
    End Sub
    ''' <summary>
    ''' While dragging, horizontal travel moves the scroller by the pixel difference (from X 100 to
    ''' 120 moves it by 20). Vertical travel changes the font size by its sign only, one step per
    ''' move event. The drag origin is then reset, so each event uses only its own difference.
    ''' </summary>
    Private Sub main_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
        If mbln_dragging Then
            Me.scroller.move(e.X - mint_xDrag, Not Me.scroller.speedLocked)
            If Not Me.scroller.fontSizeLocked Then
                Me.scroller.changeFontSize(Math.Sign(e.Y - mint_yDrag))
            End If
            Me.Invalidate()

            mint_xDrag = e.X
            mint_yDrag = e.Y

        End If
        ' Recorded even when not dragging, for draw.
        mint_lastKnownX = e.X
    End Sub
    ''' <summary>
    ''' Each window message pops at most one pending alert once a settings file has been found, so
    ''' queued alerts appear on the UI thread one at a time.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If Not Me.scroller.xml.xmlFile Is Nothing Then
            If mobj_alert.Count > 0 Then
                fnc.showForm(mobj_alert.Pop.ToString)
            End If
        End If
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Each lock handler flips its own check mark, copies it into the scroller and updates the
    ''' cursor to the drag directions that remain open.
    ''' </summary>
    Private Sub MenuItemLockSpeed_Click(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        Me.scroller.speedLocked = CType(sender, MenuItem).Checked
        changeCursor()
    End Sub
    Private Sub MenuItemLockFontSize_Click(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        Me.scroller.fontSizeLocked = CType(sender, MenuItem).Checked
        changeCursor()
    End Sub
    Private Sub MenuItemAutoMove_Click(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, MenuItem).Checked = Not CType(sender, MenuItem).Checked
        Me.scroller.autoMove = CType(sender, MenuItem).Checked
    End Sub
    Private Sub MenuItemDeleteMessage_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.scroller.deleteMessage(Me.scroller.selectedMessage)
        Catch x As Exception

        End Try
    End Sub
    Private Sub about(ByVal sender As Object, ByVal e As EventArgs)
        Try
            fnc.showForm(New about(Me.scroller))
        Catch
        End Try
    End Sub
    Private Sub TimerPaint_Tick(ByVal sender As Object, ByVal e As EventArgs)
        computeScroll()
    End Sub
    ''' <summary>
    ''' The hide/show hot key toggles the bar; every hot key, this one included, is passed on to the
    ''' scroller.
    ''' </summary>
    Private Sub hotKey_Pressed(ByVal sender As Object, ByVal e As HotKeyPressedEventArgs)
        If e.HotKey.Name = constants.HK_HIDESHOW Then
            Me.visible = Not Me.visible
        End If
        Me.scroller.raiseHotKey(sender, e)
    End Sub
    ''' <summary>
    ''' The cursor shows which drag directions still do something: with neither locked both axes
    ''' work, speed locked leaves vertical (font size), font size locked leaves horizontal, and both
    ''' locked gives a hand.
    ''' </summary>
    Private Sub changeCursor()
        If Not Me.scroller.fontSizeLocked Then
            If Not Me.scroller.speedLocked Then
                Me.Cursor = Cursors.NoMove2D
            Else
                Me.Cursor = Cursors.NoMoveVert
            End If
        Else
            If Not Me.scroller.speedLocked Then
                Me.Cursor = Cursors.NoMoveHoriz
            Else
                Me.Cursor = Cursors.Hand
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on every timer tick: a slide step, a scroll step, an opacity step and an order update.
    ''' Any exception is dropped, so the next tick runs as usual.
    ''' </summary>
    Private Sub computeScroll()
        Try
            If Me.scroller.direction = Direction.E_LEFT Then
                ' Slide speed is divided by 1.1 and rounded each tick: 100, 91, 83, 75, ... 6, 5.
                ' It then stays at 5 because 5 / 1.1 rounds back to 5, so a slide always reaches
                ' its end.
                Me.Left = Me.Left - mint_hideSpeed
                mint_hideSpeed = CInt(mint_hideSpeed / 1.1)
                ' Once the bar is fully off-screen the slide ends: the window is hidden and parked
                ' at -Width, the order is reset and Top goes back to 0.
                If Me.Left < 0 - Me.Width Then
                    Me.scroller.direction = Direction.E_NONE
                    MyBase.Visible = False
                    Me.Left = 0 - Me.Width
                    Me.scroller.xml.resetOrder()
                    Me.Top = 0
                End If
            End If
            If Me.scroller.direction = Direction.E_RIGHT Then
                Me.Left = Me.Left + mint_hideSpeed
                mint_hideSpeed = CInt(mint_hideSpeed / 1.1)
                ' Sliding in stops at the first position at or past 0 and snaps to exactly 0, the
                ' value the hide branch of visible checks for.
                If Me.Left > -1 Then
                    Me.scroller.direction = Direction.E_NONE
                    Me.Left = 0
                End If
            End If

            ' Scrolling advances only while the bar is shown and not paused; Invalidate leads to
            ' OnPaintBackground.
            If Not Me.scroller.paused And MyBase.Visible Then
                Me.scroller.scroll()
                Me.Invalidate()
            End If

            ' Closing takes precedence over hover: opacity falls 0.01 per tick and the form closes
            ' at 0. Otherwise hovering raises opacity toward 1, and leaving lowers it back to the
            ' scroller's setting, both at 0.01 per tick.
            If mbln_closing Then
                Me.Opacity = Me.Opacity - 0.01
                If Me.Opacity <= 0 Then
                    mbln_closing = False
                    Me.Close()
                End If
            Else
                If mbln_mouseHover Then
                    If Me.Opacity < 1 Then
                        Me.Opacity = Me.Opacity + 0.01
                    End If
                Else
                    If Me.Opacity > Me.scroller.opacity Then
                        Me.Opacity = Me.Opacity - 0.01
                    End If
                End If
            End If
            If MyBase.Visible Then
                Me.scroller.xml.updateOrder(mint_top)
            End If
        Catch
        End Try
    End Sub
    Private Sub setTrayIcon(ByVal aint_index As Integer)
        ' connect runs on its own thread: the tray icon is changed on the bar's thread, which paints it.
        Me.BeginInvoke(New MethodInvoker(Sub() mobj_notifyIconScroller.Icon = mobj_icon(aint_index)))
    End Sub
    ''' <summary>
    ''' Each round syndicates every ticker under the busy tray icon, does the one-time update check,
    ''' then sleeps refreshTime + 1 seconds (0 To refreshTime, so 61 s for 60). During that sleep,
    ''' any message waiting to be syndicated is handled each second. Clearing mbln_httpThread ends
    ''' the loop within about a second, and an exception in a round is swallowed before the next
    ''' round starts.
    ''' </summary>
    Private Sub connect()
        While mbln_httpThread
            Try
                setTrayIcon(1)
                Me.scroller.syndicateAllTickers()
                If MyBase.Visible And Not Me.scroller.direction = Direction.E_LEFT Then
                    setTrayIcon(0)
                Else
                    setTrayIcon(2)
                End If

                Dim lint_boucle As Integer
                Dim lstr_synValue As String
                Dim lobj_image As Image
                Dim lstr_messages() As String

                If mbln_needToCheckUpdate Then
                    Try
                        ' The flag is cleared before the request, so a failed check isn't
                        ' repeated.
                        mbln_needToCheckUpdate = False
                        lstr_synValue = Me.scroller.readWebValue(constants.UPDATE_URL, "", "")
                        If lstr_synValue.Length > 0 Then
                            ' Any non-empty reply other than this exact version queues an alert,
                            ' formatted with the server's message text and the returned value. The
                            ' alert is shown later on the UI thread.
                            If lstr_synValue <> constants.VERSION Then
                                Me.alert = String.Format(Me.scroller.readWebValue(constants.UPDATE_URL & "?message", "", ""), lstr_synValue)
                            End If
                            ' A splash image fetched from the host replaces the current one, which
                            ' is disposed; the current splash is then written as PNG to its file
                            ' either way.
                            lobj_image = Me.scroller.readWebImage(constants.HOST & constants.SPLASH_SCREEN_FILE, "", "")
                            If Not lobj_image Is Nothing Then
                                constants.SPLASH_SCREEN.Dispose()
                                constants.SPLASH_SCREEN = lobj_image
                            End If

                            constants.SPLASH_SCREEN.Save(constants.SPLASH_SCREEN_FILE, System.Drawing.Imaging.ImageFormat.Png)
                            Try
                                ' Messages come as a '|'-separated list read three fields at a
                                ' time, so 'a|b|c|d|e|f' gives two insertMessage calls. An
                                ' incomplete last group raises an index error, which is caught
                                ' here after the full groups have been inserted.
                                lstr_messages = Me.scroller.readWebValue(constants.UPDATE_URL & "?msg&mac=" & mstr_macAddress, "", "").Split("|"c)
                                For lint_boucle = 0 To lstr_messages.Length - 1 Step 3
                                    Me.scroller.insertMessage(lstr_messages(lint_boucle), lstr_messages(lint_boucle + 1), lstr_messages(lint_boucle + 2), True)
                                Next
                            Catch
                            End Try
                        End If
                    Catch
                    End Try
                End If

                For lint_boucle = 0 To Me.scroller.refreshTime
                    Thread.Sleep(1000)
                    If Not Me.scroller.messageToBeSyndicated Is Nothing Then
                        Me.scroller.messageToBeSyndicated.syndicate()
                    End If
                    If mbln_httpThread = False Then Exit For
                Next
            Catch
            End Try
        End While

        ' Set on loop exit; the httpThread setter polls this.
        mbln_httpThreadHasEnded = True
    End Sub
    ''' <summary>
    ''' Registration failures are swallowed, leaving the bar without that hot key.
    ''' </summary>
    Public Sub addHotKey(ByVal astr_name As String, ByVal aobj_keys As Keys, ByVal aobj_modifier As HotKey.HotKeyModifiers)
        Try
            Me.HotKeys.Add(New HotKey(astr_name, aobj_keys, aobj_modifier))
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Without an index, the item goes four places from the end, between the two adjacent
    ''' separators above About; that default needs at least four items in the menu.
    ''' </summary>
    Public Sub addMenu(ByVal aobj_menu As MenuItem, Optional ByVal aint_index As Integer = -1)
        If Not aobj_menu Is Nothing Then
            If aint_index = -1 Then
                mobj_contextMenu.MenuItems.Add(mobj_contextMenu.MenuItems.Count - 4, aobj_menu)
            Else
                mobj_contextMenu.MenuItems.Add(aint_index, aobj_menu)
            End If
        End If
    End Sub
    Public Sub removeMenu(ByVal aobj_menu As MenuItem)
        mobj_contextMenu.MenuItems.Remove(aobj_menu)
    End Sub
    ''' <summary>
    ''' The Disabled values item exists only after main_Load has created it; adding a subitem shows
    ''' it.
    ''' </summary>
    Public Sub addDisabledValueMenu(ByVal aobj_menu As MenuItem)
        mobj_menuItemDisabledValues.Visible = True
        mobj_menuItemDisabledValues.MenuItems.Add(aobj_menu)
    End Sub
    ''' <summary>
    ''' After the flip the item stays visible while it has subitems, and it is hidden once its
    ''' submenu is empty.
    ''' </summary>
    Public Sub removeDisabledValueMenu(ByVal aobj_menu As MenuItem)
        mobj_menuItemDisabledValues.MenuItems.Remove(aobj_menu)
        mobj_menuItemDisabledValues.Visible = False
        mobj_menuItemDisabledValues.Visible = True
        If mobj_menuItemDisabledValues.MenuItems.Count = 0 Then
            mobj_menuItemDisabledValues.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' A hidden bar is shown, starting its slide in, before the menu opens at the pointer.
    ''' </summary>
    Public Sub showContextMenu()
        If Not Me.visible Then
            Me.visible = True
        End If
        ' The menu takes the pointer, so the bar leaves as Windows has it (Mono raises no MouseLeave
        ' here) and keeps the right-clicked message selected while the menu is open.
        Me.OnMouseLeave(EventArgs.Empty)
        mobj_contextMenu.Show(Me, Me.PointToClient(Cursor.Position))
    End Sub
End Class

''' <summary>
''' A certificate policy that accepts a server certificate only when the reported problem code is 0.
''' </summary>
Friend Class MyCertificateValidation
    Implements System.Net.ICertificatePolicy
    Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal problem As Integer) _
    As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
        Return problem = 0
    End Function
End Class
