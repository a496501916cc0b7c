Imports System.IO

''' <summary>Job 14: the ticker editor of the dataEdit plugin.</summary>
<Collection("program")>
Public Class EditTests

    ''' <summary>
    ''' Fields come in pairs of control name and text: "TextBoxCode", "GAMMA", "TextBoxQty", "7.5"
    ''' sets two boxes and then presses the button; an odd count throws on the missing text, and no
    ''' fields at all only presses the button. Filling and pressing run in one call, so nothing else
    ''' runs on the program's thread between them.
    ''' </summary>
    Private Shared Sub Apply(ByVal panel As Control, ByVal button As String, ByVal ParamArray fields() As String)
        OnUI(Sub()
                 For lint_index As Integer = 0 To fields.Length - 1 Step 2
                     Field(panel, fields(lint_index)).Text = fields(lint_index + 1)
                 Next
                 CType(Field(panel, button), Button).PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub EditChangesCodeAndQuantityWhichTheBarAndARestartShow()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            SelectMessage(lobj_bar, "Beta")
            ClickMenu(lobj_bar, "Edit Beta")
            Dim lobj_panel As Control = Panel("dataEditForm")
            ' The editor opens filled in from the selected ticker, so its code box reads BETA.
            OnUI(Sub() Assert.Equal("BETA", Field(lobj_panel, "TextBoxCode").Text))
            Apply(lobj_panel, "ButtonSave", "TextBoxCode", "GAMMA", "TextBoxQty", "7.5")
            WaitFor(Function() lobj_bar.scroller.tickers("GAMMA") IsNot Nothing AndAlso lobj_bar.scroller.tickers("GAMMA").value = 10)
        Finally
            CloseBar(lobj_bar)
        End Try
        ' A restart reads the settings file again, so a quantity of 7.5 there shows that Save
        ' wrote the edit.
        lobj_bar = StartBar(False)
        Try
            OnUI(Sub() Assert.Equal(7.5, lobj_bar.scroller.tickers("GAMMA").qty))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub NewAddsATickerThatIsFetched()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            ClickMenu(lobj_bar, "New")
            Dim lobj_panel As Control = Panel("dataEditForm")
            ' Apply rather than Save; a name and a code are enough for the new ticker to be
            ' fetched.
            Apply(lobj_panel, "ButtonApply", "TextBoxName", "Gamma", "TextBoxCode", "GAMMA")
            WaitFor(Function() lobj_bar.scroller.tickers("GAMMA") IsNot Nothing AndAlso lobj_bar.scroller.tickers("GAMMA").value = 10)
            ' The two shipped tickers plus the new one give 3.
            OnUI(Sub() Assert.Equal(3, lobj_bar.scroller.OfType(Of scrollTicker)().Count()))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteConfirmedRemovesTheTicker()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            SelectMessage(lobj_bar, "Beta")
            ClickMenu(lobj_bar, "Edit Beta")
            Dim lobj_panel As Control = Panel("dataEditForm")
            ' The question is answered Yes as soon as it shows.
            OnUI(Sub()
                     ' A Windows Forms timer made on the program's thread ticks there even while
                     ' the modal question runs that thread's loop; it is started before Delete is
                     ' pressed, because Apply blocks until the press returns.
                     Dim lobj_timer As New Timer With {.Interval = 200}
                     AddHandler lobj_timer.Tick, Sub()
                                                     For Each lobj_form As Form In Application.OpenForms
                                                         ' The question is told apart by its type from the
                                                         ' alert and bar windows, which can carry the same
                                                         ' plain title.
                                                         If lobj_form.Text = constants.SIMPLE_TITLE AndAlso Not TypeOf lobj_form Is formAlert AndAlso Not TypeOf lobj_form Is scrollerForm Then
                                                             ' The timer stops first so that it answers only
                                                             ' once; setting DialogResult closes a form shown
                                                             ' with ShowDialog.
                                                             lobj_timer.Stop()
                                                             lobj_form.DialogResult = DialogResult.Yes
                                                             Exit For
                                                         End If
                                                     Next
                                                 End Sub
                     lobj_timer.Start()
                 End Sub)
            Apply(lobj_panel, "ButtonDelete")
            OnUI(Sub()
                     ' The asserts run as soon as Apply returns, so the deletion must already be
                     ' done: BETA is gone and one ticker remains.
                     Assert.Null(lobj_bar.scroller.tickers("BETA"))
                     Assert.Equal(1, lobj_bar.scroller.OfType(Of scrollTicker)().Count())
                 End Sub)
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

    <Fact>
    Public Sub AValueThatDoesNotParseRaisesTheAlertAndChangesNothing()
        ResetSettings()
        Dim lobj_bar = StartBar()
        Try
            SelectMessage(lobj_bar, "Alpha")
            ClickMenu(lobj_bar, "Edit Alpha")
            ' An empty value does not parse, and the code is changed to OTHER in the same apply.
            Apply(Panel("dataEditForm"), "ButtonApply", "TextBoxCode", "OTHER", "TextBoxValue", "")
            WaitFor(Function() AlertTexts().Any(Function(t) t.Contains("format")))
            ' ALPHA still exists, so the code change was not applied either.
            OnUI(Sub() Assert.NotNull(lobj_bar.scroller.tickers("ALPHA")))
        Finally
            CloseBar(lobj_bar)
        End Try
    End Sub

End Class
