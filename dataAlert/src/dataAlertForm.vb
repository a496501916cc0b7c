' Provides the dialog for editing alert settings on each ticker. Picking a ticker in the list
' copies its tickerAlert values into the controls. Any edit enables Save. Save writes the values
' back through the tickerAlert setters, which update the ticker's xml, and then calls the
' scroller's xml save.
Imports scroller.data
Imports scroller.message
Imports scroller.xml
Imports scroller.library.form
Imports scroller.library.constants
Imports System.Windows.Forms

Public Class dataAlertForm : Inherits boursiScrollerFormPlugin

    ''' <summary>
    ''' The ticker whose settings the controls currently show; Save does nothing until one is
    ''' picked.
    ''' </summary>
    Private mobj_selectedMessage As scrollTicker

    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Private Sub dataAlertForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ButtonSave.Text = BTN_SAVE
        CheckBoxAlertDown.Text = dataAlert.LABEL_DOWNALERT
        CheckBoxAlertUp.Text = dataAlert.LABEL_UPALERT
        CheckBoxAlertPopup.Text = dataAlert.LABEL_POPUPALERT

        Dim lobj_message As scrollMessage
        ' Only scrollTicker messages are listed, since only they carry alert data.
        For Each lobj_message In Me.scroller
            If TypeOf lobj_message Is scrollTicker Then
                Me.ListBoxData.Items.Add(lobj_message)
            End If
        Next

    End Sub

    Private Sub ListBoxData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxData.SelectedIndexChanged
        Me.loadData(CType(Me.ListBoxData.SelectedItem, scrollTicker))
    End Sub

    Private Sub loadData(ByVal aobj_ticker As scrollTicker)

        Dim lobj_data As tickerAlert = CType(aobj_ticker.additionalData(tickerAlert.ALERT_DATA), tickerAlert)

        ' Thresholds are shown with ToString, and save reads them back with Double.Parse.
        Me.TextBoxUp.Text = lobj_data.upAlert.ToString
        Me.TextBoxDown.Text = lobj_data.downAlert.ToString
        Me.CheckBoxAlertDown.Checked = lobj_data.downAlertOk
        Me.CheckBoxAlertUp.Checked = lobj_data.upAlertOk
        Me.CheckBoxAlertPopup.Checked = lobj_data.popupAlertOk

        ' Setting the controls above raises AlertSettings_Changed, which enables Save, so it is
        ' disabled only after they are all set.
        Me.ButtonSave.Enabled = False
        Me.CheckBoxAlertDown.Enabled = True
        Me.CheckBoxAlertUp.Enabled = True
        Me.CheckBoxAlertPopup.Enabled = True
        ' A threshold box can be edited only while its alert is turned on.
        Me.TextBoxUp.Enabled = lobj_data.upAlertOk
        Me.TextBoxDown.Enabled = lobj_data.downAlertOk
        Me.mobj_selectedMessage = aobj_ticker

    End Sub

    ''' <summary>
    ''' Both values are parsed before any is applied, so one that fails to parse changes nothing.
    ''' Returns False on failure and shows the error message.
    ''' </summary>
    Private Function save() As Boolean

        Dim lbln_result As Boolean = False

        Try

            Dim lobj_data As tickerAlert = CType(Me.mobj_selectedMessage.additionalData(tickerAlert.ALERT_DATA), tickerAlert)
            Dim ldbl_downAlert As Double = Double.Parse(TextBoxDown.Text)
            ' A bad up value raises before any assignment, and the Catch shows the parse error as
            ' the alert text.
            lobj_data.upAlert = Double.Parse(TextBoxUp.Text)
            lobj_data.downAlert = ldbl_downAlert
            lobj_data.downAlertOk = CheckBoxAlertDown.Checked
            lobj_data.upAlertOk = CheckBoxAlertUp.Checked
            lobj_data.popupAlertOk = CheckBoxAlertPopup.Checked

            lbln_result = True

        Catch lobj_exception As Exception

            Me.scroller.form.alert = lobj_exception.Message

        End Try

        Return (lbln_result)
    End Function

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click

        If Me.mobj_selectedMessage Is Nothing Then Exit Sub
        If Me.scroller Is Nothing Then Exit Sub

        Try

            If save() Then

                ' The scroller's xml is saved only after every field has been applied to the
                ' ticker.
                Me.scroller.xml.save()

            End If

            ' Save is disabled whether or not saving worked; any further edit enables it again.
            Me.ButtonSave.Enabled = False

        Catch lobj_exception As Exception

            Me.scroller.form.alert = lobj_exception.Message

        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all five controls, so any change enables Save and keeps each threshold
    ''' box matching its checkbox.
    ''' </summary>
    Private Sub AlertSettings_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAlertPopup.CheckedChanged, CheckBoxAlertUp.CheckedChanged, TextBoxUp.TextChanged, CheckBoxAlertDown.CheckedChanged, TextBoxDown.TextChanged

        Me.ButtonSave.Enabled = True
        Me.TextBoxUp.Enabled = Me.CheckBoxAlertUp.Checked
        Me.TextBoxDown.Enabled = Me.CheckBoxAlertDown.Checked

    End Sub

End Class
