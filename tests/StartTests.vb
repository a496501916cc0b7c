Imports System.IO

''' <summary>Jobs 1, 2 and 9: the start, the plugins, and several bars sharing the settings files.</summary>
<Collection("program")>
Public Class StartTests

    <Fact>
    Public Sub StartClaimsTheSettingsFileAndLoadsItsMessagesTickersAndPlugins()
        ResetSettings()
        Dim lobj_bar = StartBar(False)
        Try
            OnUI(Sub()
                     ' The error message is passed as the assertion text, so a load failure shows
                     ' its cause.
                     Assert.False(lobj_bar.scroller.hasError, lobj_bar.scroller.errorMessage)
                     Assert.Equal("boursiScroller.xml", lobj_bar.scroller.xml.xmlFile)
                     ' A freshly loaded bar holds four scroller items, the welcome message first.
                     Assert.Equal(4, lobj_bar.scroller.Count)
                     Assert.Equal("Welcome to the quote bar", CType(lobj_bar.scroller, IList)(0).ToString())
                     Assert.NotNull(lobj_bar.scroller.tickers("BETA"))
                     ' Sorting the keys makes the check independent of the order in which plugins
                     ' load.
                     Assert.Equal({"boursoramaWebLink", "dataAlert", "dataEdit", "globalSetup", "miniGraph", "myRealGain", "syndicationUpdate"},
                                  lobj_bar.scroller.plugins.Keys.Cast(Of String)().OrderBy(Function(k) k).ToArray())
                 End Sub)
            ' Until its first quote, a ticker shows the loading text.
            WaitFor(Function() lobj_bar.scroller.tickers("ALPHA").caption(0).StartsWith("Synchronizing Alpha") OrElse lobj_bar.scroller.tickers("ALPHA").value <> 0)
            ' The bar is expected to settle at the left edge of the screen.
            WaitFor(Function() lobj_bar.Left = 0)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub ASettingsFileThatFailsToLoadShowsItsErrorInTheBarWithQuit()
        ' Removing the culture attribute makes the settings fail to load.
        ResetSettings(Function(x) x.Replace(" cultureinfo=""en-US""", ""))
        Dim lobj_bar = StartBar(False)
        Try
            OnUI(Sub()
                     Assert.True(lobj_bar.scroller.hasError)
                     Assert.Equal(24, lobj_bar.height)
                 End Sub)
            WaitFor(Function() lobj_bar.Left = 0)
            ' The Quit menu item stays reachable from the error bar.
            ClickMenu(lobj_bar, constants.MENU_QUIT)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub ASecondCopyStacksBelowOnTheNextFileAndAThirdFindsNone()
        ResetSettings()
        ' A copy of the settings gives a second start its own file to claim.
        File.Copy(Path.Combine(Folder, "boursiScroller.xml"), Path.Combine(Folder, "second.xml"), True)
        Dim lobj_first = StartBar(False)
        Dim lobj_second = StartBar(False)
        Dim lobj_third = StartBar(False)
        Try
            OnUI(Sub()
                     Assert.NotEqual(lobj_first.scroller.xml.xmlFile, lobj_second.scroller.xml.xmlFile)
                     ' With both files claimed, the third bar gets no file and the "no XML found"
                     ' error.
                     Assert.Null(lobj_third.scroller.xml.xmlFile)
                     Assert.Equal(constants.ERROR_NO_XML_FOUND, lobj_third.scroller.errorMessage)
                 End Sub)
            ' The second bar stacks directly below the first, by the first bar's height.
            WaitFor(Function() lobj_second.Top = lobj_first.height)
            ' A closed bar frees its file for the next start.
            Dim lstr_freed As String = OnUI(Function() lobj_first.scroller.xml.xmlFile)
            OnUI(Sub() lobj_first.Close())
            lobj_first = StartBar(False)
            OnUI(Sub() Assert.Equal(lstr_freed, lobj_first.scroller.xml.xmlFile))
        Finally
            CloseBar(lobj_first)
            File.Delete(Path.Combine(Folder, "second.xml"))
        End Try
    End Sub

End Class
