Imports System.IO

''' <summary>Jobs 3, 4, 13, 15, 16 and 17 against the quote and update stand-in.</summary>
<Collection("program")>
Public Class QuoteTests

    <Fact>
    Public Sub QuotesFillCaptionsColoursGainsAndTotalsAndFollowTheSite()
        ' ALPHA starts at 21.50; later tests in this class rely on that, so every test that
        ' changes it puts it back in its Finally block.
        SetQuote("ALPHA", "ALPHA;21.50;+1.25")
        ' A "Nope" entry is inserted before Beta, so the settings hold a data entry whose caption
        ' is later expected to read "no data".
        ResetSettings(Function(x) x.Replace("<data name=""Beta"" code=""BETA""", "<data name=""Nope"" code=""NOPE"" type=""action"" /><data name=""Beta"" code=""BETA"""))
        Dim lobj_bar = StartBar()
        Try
            ' Beta's value turning non-zero is the signal that the bar has read its quotes, so the
            ' captions below can be checked.
            WaitFor(Function() lobj_bar.scroller.tickers("BETA").value <> 0)
            OnUI(Sub()
                     Dim lobj_alpha As scrollTicker = lobj_bar.scroller.tickers("ALPHA")
                     Dim lobj_beta As scrollTicker = lobj_bar.scroller.tickers("BETA")
                     Assert.Equal("21.50 EUR ", lobj_alpha.caption(1))
                     Assert.Equal("+7.50", lobj_alpha.variation)
                     ' The gain matches 100 shares at 21.50 bought at 20: (21.50 - 20) × 100 =
                     ' +150.00.
                     Assert.Equal("+150.00", lobj_alpha.gain)
                     ' Alpha is expected to show the OK colour and Beta the alert colour, each
                     ' read from the second caption part.
                     Assert.Equal(lobj_bar.scroller.colorOk(False), lobj_alpha.color(2))
                     Assert.Equal(lobj_bar.scroller.colorAlert(False), lobj_beta.color(2))
                     Assert.Contains("no data", lobj_bar.scroller.tickers("NOPE").caption(0))
                     ' The fifth item of the scroller, read as a list, is the portfolio summary
                     ' line.
                     Assert.Equal("Portfolio +2500.00 now +2632.00 (3 tickers)", CType(lobj_bar.scroller, IList)(4).ToString())
                 End Sub)
            ' Writing a new quote and waiting for 22 checks that the bar picks up site changes on
            ' a later round.
            SetQuote("ALPHA", "ALPHA;22.00;+1.75")
            WaitFor(Function() lobj_bar.scroller.tickers("ALPHA").value = 22)
        Finally
            CloseBar(lobj_bar)
            SetQuote("ALPHA", "ALPHA;21.50;+1.25")
        End Try
    End Sub

    <Fact>
    Public Sub ANewVersionQueuesTheServersMessageAndItsTriplesFlashInTheBar()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ' The update notice arrives as an alert text; the server's message is then queued as a
            ' sixth scroller item.
            WaitFor(Function() AlertTexts().Contains("Version 0.326 is available on the update site."))
            WaitFor(Function() lobj_bar.scroller.Count = 6)
            OnUI(Sub()
                     Dim lobj_news As scrollMessage = CType(CType(lobj_bar.scroller, IList)(5), scrollMessage)
                     Assert.Equal("Server news: quotes are delayed", lobj_news.name)
                     ' Colours are compared by ARGB value, so Magenta and an equal colour built
                     ' another way both pass.
                     Assert.Equal(Color.Magenta.ToArgb(), lobj_news.color.ToArgb())
                 End Sub)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub AnArmedThresholdCrossedAlertsOnceFlashesShowsTheBarAndDisarms()
        ' Alpha is armed above 21 and Beta below 49; the quotes of 21.5 and 48.2 cross both
        ' thresholds on the first round.
        ResetSettings(Function(x) x.Replace("code=""ALPHA""", "code=""ALPHA"" upAlert=""21"" upAlertOk=""True""").Replace("code=""BETA""", "code=""BETA"" downAlert=""49"" downAlertOk=""True"""))
        Dim lobj_bar = StartBar()
        Try
            WaitFor(Function() AlertTexts().Any(Function(t) t.Contains("Beta") AndAlso t.Contains("low value 49EUR with 48.2EUR")))
            ' Exactly one Alpha alert is expected, so the alert must not repeat while the price
            ' stays above the threshold.
            Assert.Single(AlertTexts().Where(Function(t) t.Contains("Alpha") AndAlso t.Contains("high value 21EUR with 21.5EUR")))
            OnUI(Sub()
                     ' After alerting, each armed flag is written back as "False", which is what
                     ' disarms it.
                     Assert.Equal("False", lobj_bar.scroller.tickers("ALPHA").xmlValue("upAlertOk"))
                     Assert.Equal("False", lobj_bar.scroller.tickers("BETA").xmlValue("downAlertOk"))
                     Assert.True(lobj_bar.Visible)
                 End Sub)
            ' Raising Alpha further to 23 still yields a single Alpha alert, because the threshold
            ' was disarmed.
            SetQuote("ALPHA", "ALPHA;23.00;+3.00")
            WaitFor(Function() lobj_bar.scroller.tickers("ALPHA").value = 23)
            Assert.Single(AlertTexts().Where(Function(t) t.Contains("Alpha")))
        Finally
            CloseBar(lobj_bar)
            SetQuote("ALPHA", "ALPHA;21.50;+1.25")
        End Try
    End Sub

    <Fact>
    Public Sub EachRoundAddsAValueThatTheMiniGraphDraws()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            SetQuote("ALPHA", "ALPHA;24.00;+4.50")
            WaitFor(Function() lobj_bar.scroller.tickers("ALPHA").value = 24)
            ' At least three values must be kept before the graph is opened.
            WaitFor(Function() CType(lobj_bar.scroller.tickers("ALPHA").additionalData("miniGraph"), Queue).Count >= 3)
            SelectMessage(lobj_bar, "Alpha")
            ClickMenu(lobj_bar, "Voir la courbe")
            ' The graph window is found by its type name among the open forms.
            Dim lobj_graph As Form = OnUI(Function() Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "miniGraphForm"))
            OnUI(Sub()
                     Assert.Equal("Alpha", lobj_graph.Text)
                     ' The drawn points are read by late binding through the form's "pixels"
                     ' property.
                     Dim larr_pixels() As Point = CType(CallByName(lobj_graph, "pixels", CallType.Get), Point())
                     ' One point is drawn per value held in the ticker's queue.
                     Assert.Equal(CType(lobj_bar.scroller.tickers("ALPHA").additionalData("miniGraph"), Queue).Count, larr_pixels.Length)
                     ' The newest, highest value is drawn at the top right.
                     Assert.Equal(0, larr_pixels.Last().Y)
                 End Sub)
        Finally
            CloseBar(lobj_bar)
        End Try
        ' With two values kept, the scale follows the values held: once 24 has left, the flat
        ' series of 23 is drawn at mid-height.
        ResetSettings(Function(x) x.Replace("<datas>", "<miniGraph max_count=""2"" /><datas>"))
        lobj_bar = StartBar()
        Try
            SelectMessage(lobj_bar, "Alpha")
            ClickMenu(lobj_bar, "Voir la courbe")
            Dim lobj_graph As Form = OnUI(Function() Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "miniGraphForm"))
            ' With two values kept, one new quote of 23 pushes 24 out of the queue and leaves a
            ' flat series.
            SetQuote("ALPHA", "ALPHA;23.00;+3.50")
            ' The wait ends only when the queue holds just 23s and every point sits at half the
            ' picture box height.
            WaitFor(Function() CType(lobj_bar.scroller.tickers("ALPHA").additionalData("miniGraph"), Queue).ToArray().All(Function(v) CDbl(v) = 23) AndAlso
                        CType(CallByName(lobj_graph, "pixels", CallType.Get), Point()).All(Function(p) p.Y = Convert.ToInt32(lobj_graph.Controls("PictureBoxCurve").Height / 2)))
        Finally
            CloseBar(lobj_bar)
            SetQuote("ALPHA", "ALPHA;21.50;+1.25")
        End Try
    End Sub

    <Fact>
    Public Sub TheRealGainPanelSetsEachFeeTypeAndTheGainFollows()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ' Alpha: 100 shares at 21.50 bought at 20, a gain of 150 on 2150.
            For Each lobj_case In {({"0", "5", "0", "0", "0"}, "+145.00", "+5.00"),
                                   ({"1", "5", "3000", "1", "0"}, "+145.00", "+5.00"),
                                   ({"1", "5", "1000", "1", "0"}, "+128.50", "+21.50"),
                                   ({"2", "5", "0", "0.5", "15"}, "+135.00", "+15.00")}
                ClickMenu(lobj_bar, "Cout de transaction")
                Dim lobj_panel As Control = Panel("myRealGainForm")
                OnUI(Sub()
                         Dim larr_values() As String = lobj_case.Item1
                         ' The first value chooses the fee type by index: 0 simple price, 1
                         ' threshold, 2 percentage.
                         CType(Field(lobj_panel, {"RadioButtonSimplePrice", "RadioButtonThresholdPrice", "RadioButtonPercentage"}(CInt(larr_values(0)))), RadioButton).Checked = True
                         Field(lobj_panel, "TextBoxPrice").Text = larr_values(1)
                         Field(lobj_panel, "TextBoxThreshold").Text = larr_values(2)
                         Field(lobj_panel, "TextBoxPercentage").Text = larr_values(3)
                         Field(lobj_panel, "TextBoxMinimum").Text = larr_values(4)
                         ' Saving recalculates the ticker at once, so its fields are checked in
                         ' the same UI call.
                         CType(Field(lobj_panel, "ButtonSave"), Button).PerformClick()
                         Dim lobj_alpha As scrollTicker = lobj_bar.scroller.tickers("ALPHA")
                         Assert.Equal(lobj_case.Item2, lobj_alpha("my_gain"))
                         Assert.Equal(lobj_case.Item3, lobj_alpha("my_cost"))
                         Assert.Equal("+2150.00", lobj_alpha("my_transaction"))
                         ' The panel is closed each round, so the next menu click opens it fresh.
                         lobj_panel.FindForm().Close()
                     End Sub)
            Next
            ' The last fee type saved, 2, must be written to the settings file and held by the
            ' plugin.
            Assert.Contains("brokerpricetype=""2""", File.ReadAllText(Path.Combine(Folder, "boursiScroller.xml")))
            OnUI(Sub() Assert.Equal("2", CType(lobj_bar.scroller.plugins("myRealGain"), boursiScrollerPlugin)("brokerpricetype")))
        Finally
            CloseBar(lobj_bar)
        End Try
        ' With a decimal comma, the default fee still reads as 5.
        ResetSettings(Function(x) x.Replace("cultureinfo=""en-US""", "cultureinfo=""fr-FR"""))
        lobj_bar = StartBar(False)
        Try
            ' Under fr-FR the stored default fee must still parse to 5, not to a wrongly scaled
            ' number.
            OnUI(Sub() Assert.Equal(5.0, CDbl(CallByName(lobj_bar.scroller.plugins("myRealGain"), "brokerPrice", CallType.Get))))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub APatternThatFindsNothingIsFixedFromTheUpdateSiteAndRetried()
        ' Replacing the price pattern with one that matches nothing forces the fetch to fail at
        ' first.
        ResetSettings(Function(x) x.Replace("&lt;span class=&quot;price&quot;&gt;", "&lt;b class=&quot;last&quot;&gt;"))
        Dim lobj_bar = StartBar()
        Try
            OnUI(Sub()
                     Assert.Equal(21.5, lobj_bar.scroller.tickers("ALPHA").value)
                     ' The recovered value and the restored price pattern show the pattern was
                     ' replaced and the fetch retried.
                     Assert.StartsWith("<span class=""price"">", CType(lobj_bar.scroller.xml.syndications("action"), syndication)("value").pattern)
                 End Sub)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

End Class
