Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' Runs the program as Sub Main does, on one thread with its own message loop, from bin/ with a
''' fresh copy of the shipped settings, the quote stand-in on the settings' port and the browser
''' stand-in on PATH.
''' </summary>
Public Module Program

    ''' <summary>
    ''' The test assembly's folder, which is also the current directory and holds the program's
    ''' settings file and the browser log.
    ''' </summary>
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Named after the process id, so separate runs do not share quote files; SetQuote edits the
    ''' copy here.
    ''' </summary>
    Public ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "boursiScroller-site-" & Process.GetCurrentProcess().Id)
    Public ReadOnly BrowserLog As String = Path.Combine(Folder, "browser.log")
    ''' <summary>
    ''' A bare control made on the program's thread; Invoke on it runs work on that thread.
    ''' </summary>
    Private mobj_marshal As Control
    Private mobj_server As QuoteServer

    Sub New()
        ' Set first, so that relative paths such as "boursiScroller.xml" resolve to the test
        ' folder.
        Environment.CurrentDirectory = Folder
        Dim lstr_stubs As String = Path.Combine(Folder, "..", "stubs")
        Environment.SetEnvironmentVariable("PATH", Path.Combine(lstr_stubs, "browser") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("BROWSER_LOG", BrowserLog)
        Directory.CreateDirectory(Site)
        ' Files are copied with overwrite, so a folder left behind under the same process id is
        ' refreshed.
        For Each lstr_file As String In Directory.GetFiles(Path.Combine(lstr_stubs, "site"))
            File.Copy(lstr_file, Path.Combine(Site, Path.GetFileName(lstr_file)), True)
        Next
        ' 18642 is also the port that QuoteServer.Main uses by default.
        mobj_server = New QuoteServer(18642, Site)
        mobj_server.Start()
        ' The new thread signals once its control exists or has failed; a failure is rethrown
        ' here, so the first test fails at once instead of hanging on the wait.
        Dim lobj_ready As New ManualResetEvent(False)
        Dim lobj_marshal As Control = Nothing
        Dim lobj_failure As Exception = Nothing
        Dim lobj_thread As New Thread(Sub()
                                          Try
                                              lobj_marshal = New Control()
                                              lobj_marshal.CreateControl()
                                          Catch ex As Exception
                                              lobj_failure = ex
                                          End Try
                                          lobj_ready.Set()
                                          ' Application.Run with no form keeps a message loop
                                          ' going on this thread for every bar and panel made
                                          ' through OnUI.
                                          If lobj_failure Is Nothing Then Application.Run()
                                      End Sub)
        ' Background, so the thread does not keep the test process alive; Windows Forms needs the
        ' single-threaded apartment.
        lobj_thread.IsBackground = True
        lobj_thread.SetApartmentState(ApartmentState.STA)
        lobj_thread.Start()
        lobj_ready.WaitOne()
        If lobj_failure IsNot Nothing Then Throw lobj_failure
        mobj_marshal = lobj_marshal
    End Sub

    ''' <summary>
    ''' Control.Invoke blocks until the work has run on the program's thread and passes back its
    ''' result as Object, which DirectCast turns back into T; an exception thrown by the work, such
    ''' as a failed assert, reaches the caller.
    ''' </summary>
    Public Function OnUI(Of T)(ByVal work As Func(Of T)) As T
        Return DirectCast(mobj_marshal.Invoke(work), T)
    End Function

    Public Sub OnUI(ByVal work As Action)
        mobj_marshal.Invoke(work)
    End Sub

    ''' <summary>Waits until the condition, read on the program's thread, holds.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        ' Polls every 100 ms, each check running on the program's thread; a condition still false
        ' after the deadline throws TimeoutException, while an exception from the condition itself
        ' ends the wait at once.
        Dim lobj_end As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not OnUI(condition)
            If DateTime.Now > lobj_end Then Throw New TimeoutException("condition not met")
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Shipped settings, with quotes every second; edit changes the text first.</summary>
    Public Sub ResetSettings(Optional ByVal edit As Func(Of String, String) = Nothing)
        Dim lstr_xml As String = File.ReadAllText(Path.Combine(Folder, "..", "boursiScroller", "src", "boursiScroller.xml"))
        ' The shipped refresh of 30 becomes 1; if the shipped text differs, the replace silently
        ' does nothing.
        lstr_xml = lstr_xml.Replace("refreshtime=""30""", "refreshtime=""1""")
        ' The edit sees the text after the refresh change.
        If edit IsNot Nothing Then lstr_xml = edit(lstr_xml)
        File.WriteAllText(Path.Combine(Folder, "boursiScroller.xml"), lstr_xml)
    End Sub

    Public Sub SetQuote(ByVal code As String, ByVal line As String)
        Dim lstr_file As String = Path.Combine(Site, "quotes.txt")
        Dim lobj_lines As New List(Of String)(File.ReadAllLines(lstr_file))
        lobj_lines.RemoveAll(Function(l) l.StartsWith(code & ";"))
        lobj_lines.Add(line)
        File.WriteAllLines(lstr_file, lobj_lines.ToArray())
    End Sub

    ''' <summary>Starts one copy of the program as Sub Main does, and waits for its first quotes.</summary>
    Public Function StartBar(Optional ByVal waitForQuotes As Boolean = True) As boursiScroller.main
        ' The form is built and shown on the program's thread, which owns it from then on.
        Dim lobj_bar As boursiScroller.main = OnUI(Function()
                                                        Dim lobj_main As New boursiScroller.main()
                                                        lobj_main.Show()
                                                        Return lobj_main
                                                    End Function)
        ' A nonzero ALPHA value shows that a first quote has been read; StartBar(False) skips this
        ' when quotes do not matter.
        If waitForQuotes Then WaitFor(Function() lobj_bar.scroller.tickers("ALPHA") IsNot Nothing AndAlso lobj_bar.scroller.tickers("ALPHA").value <> 0)
        Return lobj_bar
    End Function

    Public Sub CloseBar(ByVal bar As Form)
        OnUI(Sub()
                 bar.Close()
                 ' OpenForms is copied first because each Close removes a form from it while it is
                 ' walked; closing every form leaves no panel or alert to the next test.
                 For Each lobj_form As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                     If lobj_form IsNot mobj_marshal Then lobj_form.Close()
                 Next
             End Sub)
    End Sub

    ''' <summary>Makes the message under test the one under the cursor, as the bar's paint does,
    ''' letting the bar scroll on until the message is on screen.</summary>
    Public Sub SelectMessage(ByVal bar As scrollerForm, ByVal name As String)
        WaitFor(Function()
                    ' Scrolling is paused so the messages stay put while the strip is drawn, and
                    ' it stays paused once the message is found.
                    bar.scroller.paused = True
                    Using lobj_bitmap As New Bitmap(bar.Width, 24), lobj_graphics As Graphics = Graphics.FromImage(lobj_bitmap)
                        ' Draws into an off-screen strip at x = 0, 4, 8 and so on up to the bar's
                        ' width, and after each draw checks which message that draw selected.
                        For lint_x As Integer = 0 To bar.Width Step 4
                            bar.scroller.draw(lobj_graphics, lint_x)
                            If bar.scroller.selectedMessage IsNot Nothing AndAlso bar.scroller.selectedMessage.name.StartsWith(name) Then
                                ' The cursor rests there, as a hover leaves it, so the next paints keep it selected.
                                GetType(scrollerForm).GetField("mint_lastKnownX", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(bar, lint_x)
                                Return True
                            End If
                        Next
                    End Using
                    ' Not found: scrolling resumes until the next poll, 100 ms later, brings other
                    ' messages on screen; the wait allows 60 seconds.
                    bar.scroller.paused = False
                    Return False
                End Function, 60)
    End Sub

    ''' <summary>Opens the context menu as a right click on the bar does, and clicks an item.</summary>
    Public Sub ClickMenu(ByVal bar As scrollerForm, ByVal text As String, Optional ByVal trayIcon As Boolean = False)
        OnUI(Sub()
                 ' The menu is built as for a right click (or the tray icon when asked), then read
                 ' from the bar's private field.
                 bar.scroller.raisePopupMenu(trayIcon)
                 Dim lobj_menu As ContextMenu = CType(GetType(scrollerForm).GetField("mobj_contextMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(bar), ContextMenu)
                 Dim lobj_item As MenuItem = FindItem(lobj_menu.MenuItems, text)
                 ' An item that is missing, hidden or disabled fails the test with the searched
                 ' text as the message.
                 Assert.True(lobj_item IsNot Nothing AndAlso lobj_item.Visible AndAlso lobj_item.Enabled, text)
                 lobj_item.PerformClick()
             End Sub)
    End Sub

    Private Function FindItem(ByVal items As Menu.MenuItemCollection, ByVal text As String) As MenuItem
        For Each lobj_item As MenuItem In items
            ' Depth first: an item is checked before its submenu, and the first text that starts
            ' with the given text wins, so the given text need only be an unambiguous start.
            If lobj_item.Text.StartsWith(text) Then Return lobj_item
            Dim lobj_found As MenuItem = FindItem(lobj_item.MenuItems, text)
            If lobj_found IsNot Nothing Then Return lobj_found
        Next
        Return Nothing
    End Function

    ''' <summary>The alert windows open now: their texts, or the panel that one of them holds.</summary>
    Public Function AlertTexts() As List(Of String)
        ' Only alert windows that hold LabelAlert count, which leaves out the ones holding a
        ' panel; their captions are returned.
        Return OnUI(Function() Application.OpenForms.OfType(Of formAlert)().Where(Function(f) f.Controls.ContainsKey("LabelAlert")).Select(Function(f) f.caption).ToList())
    End Function

    Public Function Panel(ByVal name As String) As Control
        ' Waits for an alert window holding a child control of that name, then returns that
        ' control from the first such window.
        WaitFor(Function() Application.OpenForms.OfType(Of formAlert)().Any(Function(f) f.Controls.ContainsKey(name)))
        Return OnUI(Function() Application.OpenForms.OfType(Of formAlert)().First(Function(f) f.Controls.ContainsKey(name)).Controls(name))
    End Function

    Public Function Field(ByVal panel As Control, ByVal name As String) As Control
        ' Looks only at the panel's direct children and gives Nothing for an unknown name.
        Return panel.Controls(name)
    End Function

End Module
