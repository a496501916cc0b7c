Imports System.IO

''' <summary>Jobs 5 to 8, 10 to 13 and 16 as a user does them: keys, mouse, tray, menu and panels.</summary>
<Collection("program")>
Public Class DesktopTests

    ''' <summary>
    ''' Runs the xdotool command directly, without a shell, and blocks until it exits, so the keys
    ''' or pointer moves it was given have been sent before the caller starts waiting on the bar.
    ''' </summary>
    Private Shared Sub XDoTool(ByVal arguments As String)
        Using lobj_process As Process = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False})
            lobj_process.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Looks up the named child of the panel and presses it on the program's thread; a missing name
    ''' gives Nothing from Field, and the click then throws and fails the test.
    ''' </summary>
    Private Shared Sub Click(ByVal panel As Control, ByVal button As String)
        OnUI(Sub() CType(Field(panel, button), Button).PerformClick())
    End Sub

    ''' <summary>
    ''' Reads the settings file that ResetSettings writes in the test folder, so the assertions see
    ''' what the program saved there.
    ''' </summary>
    Private Shared Function SavedSettings() As String
        Return File.ReadAllText(Path.Combine(Folder, "boursiScroller.xml"))
    End Function

    <Fact>
    Public Sub TheHotKeyHidesAndShowsTheBarAndTheTrayIconShowsItAgain()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ' The hot key is sent only once the bar sits at its left position of 0, and the same
            ' position is checked again after each show.
            WaitFor(Function() lobj_bar.Left = 0)
            ' The same key combination is sent twice: the first press must hide the bar and the
            ' second must show it again.
            XDoTool("key ctrl+shift+Down")
            WaitFor(Function() Not lobj_bar.Visible)
            XDoTool("key ctrl+shift+Down")
            WaitFor(Function() lobj_bar.Visible AndAlso lobj_bar.Left = 0)
            ' Double-click hides the bar; a left click on the tray icon shows it.
            OnUI(Sub() GetType(Form).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lobj_bar, {EventArgs.Empty}))
            ' The bar must be hidden before the tray icon is clicked, or the click could not show
            ' that the icon brings it back.
            WaitFor(Function() Not lobj_bar.Visible)
            ' The icon is the only one in the tray that stubs/test.sh starts at the bottom right.
            XDoTool("mousemove 1267 708 sleep 0.3 click 1")
            WaitFor(Function() lobj_bar.Visible AndAlso lobj_bar.Left = 0)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub DraggingSetsSpeedAndSizeUnlessLockedAndHoverRaisesOpacity()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            WaitFor(Function() lobj_bar.Left = 0)
            ' Drags from x 600 to 680 and from y 10 to 40 with the left button held; the test
            ' expects the horizontal part to set the speed to 5 and the vertical part to raise the
            ' font size above 12.
            XDoTool("mousemove 600 10 sleep 0.3 mousedown 1 sleep 0.3 mousemove 640 10 sleep 0.3 mousemove 680 40 sleep 0.3 mouseup 1")
            WaitFor(Function() lobj_bar.scroller.speed = 5 AndAlso lobj_bar.scroller.fontSize > 12)
            ClickMenu(lobj_bar, "Lock Speed")
            ClickMenu(lobj_bar, "Lock size")
            ' The font size is read after both locks, as the value that the next drag must leave
            ' unchanged.
            Dim lint_size As Integer = OnUI(Function() lobj_bar.scroller.fontSize)
            ' A drag the other way, left by 40 and down by 50, which the locks must ignore.
            XDoTool("mousemove 600 10 sleep 0.3 mousedown 1 sleep 0.3 mousemove 560 10 sleep 0.3 mousemove 560 60 sleep 0.3 mouseup 1")
            ' There is no change to wait for, so a fixed half second gives the drag time to act
            ' before the values are checked.
            Threading.Thread.Sleep(500)
            OnUI(Sub()
                     Assert.Equal(5.0F, lobj_bar.scroller.speed)
                     Assert.Equal(lint_size, lobj_bar.scroller.fontSize)
                 End Sub)
            ' The pointer rests a second on the bar and then moves a little, and the test expects
            ' this hover to raise the opacity above 0.95.
            XDoTool("mousemove 600 10 sleep 1 mousemove 610 10")
            WaitFor(Function() lobj_bar.Opacity > 0.95)
        Finally
            ' The pointer leaves the bar, so that it selects nothing in the next tests.
            XDoTool("mousemove 600 400")
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub TheMenuSavesAChangeDeletesMessagesShowsDisabledValuesAndQuits()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ClickMenu(lobj_bar, "Stay on top")
            ClickMenu(lobj_bar, "Save configuration")
            ' One toggle followed by a save gives False, so this assertion relies on the shipped
            ' settings having the bar on top.
            Assert.Contains("ontop=""False""", SavedSettings())
            SelectMessage(lobj_bar, "Welcome")
            ClickMenu(lobj_bar, "Delete message")
            OnUI(Sub()
                     Assert.DoesNotContain(lobj_bar.scroller.OfType(Of scrollMessage)(), Function(m) m.name.StartsWith("Welcome"))
                     ' BETA is disabled directly, so the menu must then offer "Show Beta", visible
                     ' and enabled as ClickMenu asserts, and clicking it must clear the flag.
                     lobj_bar.scroller.tickers("BETA").disabled = True
                 End Sub)
            ClickMenu(lobj_bar, "Show Beta")
            OnUI(Sub() Assert.False(lobj_bar.scroller.tickers("BETA").disabled))
            ClickMenu(lobj_bar, "Quit")
            ' Quit must dispose the bar before a second copy is started on the same settings.
            WaitFor(Function() lobj_bar.IsDisposed)
            ' Started without waiting for quotes, since only the settings file it loaded is
            ' checked.
            Dim lobj_next = StartBar(False)
            OnUI(Sub() Assert.Equal("boursiScroller.xml", lobj_next.scroller.xml.xmlFile))
            CloseBar(lobj_next)
            ' Started from another folder, the bar saves into the settings file it read.
            ResetSettings()
            ' Other tests and SavedSettings rely on the current directory being Folder, so it is
            ' set back in the Finally even when a step fails.
            Environment.CurrentDirectory = Path.GetTempPath()
            Try
                lobj_next = StartBar(False)
                ClickMenu(lobj_next, "Stay on top")
                ClickMenu(lobj_next, "Save configuration")
            Finally
                Environment.CurrentDirectory = Folder
                CloseBar(lobj_next)
            End Try
            ' SavedSettings reads the file in Folder, so False here shows that the save went there
            ' and not into the temporary folder.
            Assert.Contains("ontop=""False""", SavedSettings())
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub TheMenuActsOnTheRightClickedMessageWhileTheBarScrollsOn()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            WaitFor(Function() lobj_bar.Left = 0)
            ' The pointer rests on the bar until the plain message starts to scroll under it.
            XDoTool("mousemove 600 10")
            ' The two waits make sure the Welcome message is selected afresh, right after another
            ' message was; each allows 60 seconds instead of the default 30.
            WaitFor(Function() lobj_bar.scroller.selectedMessage IsNot Nothing AndAlso Not lobj_bar.scroller.selectedMessage.name.StartsWith("Welcome"), 60)
            WaitFor(Function() lobj_bar.scroller.selectedMessage.name.StartsWith("Welcome"), 60)
            ' A right click, the menu stays open while the bar scrolls on, then "Delete message",
            ' second below "New", is picked.
            XDoTool("click 3 sleep 3 mousemove 650 42 sleep 0.3 click 1")
            WaitFor(Function() Not lobj_bar.scroller.OfType(Of scrollMessage)().Any(Function(m) m.name.StartsWith("Welcome")))
            OnUI(Sub()
                     ' Both tickers and the Portfolio message remain, so only the right-clicked
                     ' message was deleted.
                     Assert.Equal(2, lobj_bar.scroller.OfType(Of scrollTicker)().Count())
                     Assert.Contains(lobj_bar.scroller.OfType(Of scrollMessage)(), Function(m) m.name.StartsWith("Portfolio"))
                 End Sub)
        Finally
            ' Escape closes the menu if an earlier failure left it open, and the pointer is moved
            ' off the bar.
            XDoTool("key Escape mousemove 600 400")
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub AnAlertRaisedFromAnotherThreadOpensTheAlertWindow()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ' The alert is set from a thread-pool thread, and Wait makes sure that assignment has
            ' returned; the window must still open, as AlertTexts reads it on the program's
            ' thread.
            Threading.Tasks.Task.Run(Sub() lobj_bar.alert = "from a worker").Wait()
            WaitFor(Function() AlertTexts().Contains("from a worker"))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub SetupChangesTheBarAndSavesIt()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ClickMenu(lobj_bar, "Setup")
            Dim lobj_panel As Control = Panel("globalSetup")
            OnUI(Sub()
                     ' Black is the back colour in the shipped settings, so the edit below is a
                     ' real change.
                     Assert.Equal("Black", Field(lobj_panel, "TextBoxBackColor").Text)
                     ' These three edits run in one call on the program's thread, and the asserts
                     ' after them show that the bar follows each field at once, before any save.
                     Field(lobj_panel, "TextBoxBackColor").Text = "navy"
                     Field(lobj_panel, "TextBoxColorOk").Text = "green"
                     CType(Field(lobj_panel, "CheckBoxVarImg"), CheckBox).Checked = False
                     ' Colours are compared by ToArgb because Color equality also compares whether
                     ' a colour is named, so a named Navy does not equal the same ARGB value.
                     Assert.Equal(Color.Navy.ToArgb(), lobj_bar.BackColor.ToArgb())
                     Assert.Equal(Color.Green.ToArgb(), lobj_bar.scroller.colorOk(False).ToArgb())
                     Assert.Equal("", lobj_bar.scroller.showVariationImages)
                 End Sub)
            ' Only after Save does the settings file hold the new colour and an empty image
            ' setting.
            Click(lobj_panel, "ButtonSave")
            Assert.Contains("color=""navy""", SavedSettings())
            Assert.Contains("imagevariation=""""", SavedSettings())
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub TheAlertsPanelArmsAndSavesAThreshold()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ClickMenu(lobj_bar, "Alerts")
            Dim lobj_panel As Control = Panel("dataAlert")
            OnUI(Sub()
                     Dim lobj_list As ListBox = CType(Field(lobj_panel, "ListBoxData"), ListBox)
                     ' The list holds ticker objects, so the BETA ticker itself is selected, not
                     ' its text.
                     lobj_list.SelectedItem = lobj_bar.scroller.tickers("BETA")
                     CType(Field(lobj_panel, "CheckBoxAlertUp"), CheckBox).Checked = True
                     Field(lobj_panel, "TextBoxUp").Text = "60"
                 End Sub)
            Click(lobj_panel, "ButtonSave")
            ' Takes the first line of the saved file that mentions code="BETA", so both alert
            ' attributes must be written on that ticker's own line.
            Dim lstr_beta As String = File.ReadAllLines(Path.Combine(Folder, "boursiScroller.xml")).First(Function(l) l.Contains("code=""BETA"""))
            Assert.Contains("upAlert=""60""", lstr_beta)
            Assert.Contains("upAlertOk=""True""", lstr_beta)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub TheQuotePageAndAboutLinksOpenTheBrowser()
        ResetSettings()
        ' The log is deleted so that only the two launches made by this test are counted.
        File.Delete(BrowserLog)
        Dim lobj_bar = StartBar()
        Try
            SelectMessage(lobj_bar, "Alpha")
            ClickMenu(lobj_bar, "Voir la fiche Boursorama de Alpha")
            ClickMenu(lobj_bar, "About")
            Dim lobj_about As Control = Panel("about")
            ' OnLinkClicked is protected, so it is invoked by reflection with an event that
            ' carries no link, as a click on the web link would raise it.
            OnUI(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Field(lobj_about, "LinkLabelWeb"), {New LinkLabelLinkClickedEventArgs(Nothing)}))
            WaitFor(Function() File.Exists(BrowserLog) AndAlso File.ReadAllLines(BrowserLog).Length = 2)
            ' The lines must come in click order: first the quote page for ALPHA, then the About
            ' link's constants.WEB.
            Assert.Equal({"http://www.boursorama.com/resultat_recherche_code.phtml?code=ALPHA", constants.WEB}, File.ReadAllLines(BrowserLog))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

End Class
