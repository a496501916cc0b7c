Imports System.Windows.Forms

''' <summary>
''' Edits the selected ticker: the one under the cursor, or the new one that prepareTicker made.
''' </summary>
Public Class dataEditForm : Inherits boursiScrollerFormPlugin

    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Private Sub dataEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LabelName.Text = constants.LABEL_NAME
        LabelCode.Text = constants.LABEL_CODE
        LabelType.Text = constants.LABEL_TYPE
        LabelCurrency.Text = constants.LABEL_CURRENCY
        LabelValue.Text = constants.LABEL_VALUE
        LabelQt.Text = constants.LABEL_QT
        LabelFont.Text = constants.LABEL_FONT
        LabelColor.Text = constants.LABEL_COLOR
        CheckBoxDisable.Text = constants.LABEL_DISABLE
        ButtonApply.Text = constants.BTN_APPLY
        ButtonSave.Text = constants.BTN_SAVE
        ButtonDelete.Text = constants.BTN_DELETE

        For Each lstr_type As String In Me.scroller.xml.syndications.Keys
            ComboBoxType.Items.Add(lstr_type)
        Next
        ' Item 0 is the bar's own font, which a ticker stores as an empty font name.
        FontComboBoxFont.Populate(Me.scroller.defaultTextFont)

        If Me.selectedTicker Is Nothing Then
            Me.Enabled = False
            Exit Sub
        End If

        With Me.selectedTicker
            TextBoxName.Text = .name
            TextBoxCode.Text = .code
            ComboBoxType.SelectedItem = .type
            TextBoxCurrency.Text = .currency
            TextBoxValue.Text = .myValue.ToString
            TextBoxQty.Text = .qty.ToString
            If .fontName.Length > 0 Then FontComboBoxFont.SelectedIndex = Math.Max(0, FontComboBoxFont.FindStringExact(.fontName))
            TextBoxColor.Text = .colorName
            CheckBoxDisable.Checked = .disabled
            ' A new ticker is not in the bar yet, so there is nothing to delete.
            ButtonDelete.Enabled = .loaded
        End With

    End Sub

    ''' <summary>
    ''' Writes the fields into the ticker, whose setters write the settings. Value and quantity are
    ''' parsed first, so a bad number changes nothing and shows the alert. Returns False on failure.
    ''' </summary>
    Private Function apply() As Boolean

        Try
            Dim ldbl_value As Double = Double.Parse(TextBoxValue.Text)
            Dim ldbl_qty As Double = Double.Parse(TextBoxQty.Text)

            With Me.selectedTicker
                .name = TextBoxName.Text
                .code = TextBoxCode.Text
                .type = ComboBoxType.Text
                .currency = TextBoxCurrency.Text
                .myValue = ldbl_value
                .qty = ldbl_qty
                If FontComboBoxFont.SelectedIndex > 0 Then .fontName = FontComboBoxFont.Text Else .fontName = ""
                .colorName = TextBoxColor.Text
                If .disabled <> CheckBoxDisable.Checked Then .disabled = CheckBoxDisable.Checked
                If Not .loaded Then
                    Me.scroller.addTicker(Me.selectedTicker)
                    .loaded = True
                    ButtonDelete.Enabled = True
                End If
                ' Fetched again at the next second of the quote thread.
                .mustBeSyndicated = True
            End With
            Return True

        Catch lobj_exception As Exception

            Me.scroller.form.alert = lobj_exception.Message
            Return False

        End Try

    End Function

    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        apply()
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            If apply() Then Me.scroller.xml.save()
        Catch lobj_exception As Exception
            Me.scroller.form.alert = lobj_exception.Message
        End Try
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        If MessageBox.Show(constants.MSG_ARE_YOU_SURE, constants.SIMPLE_TITLE, MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Me.scroller.deleteTicker(Me.selectedTicker)
            Me.scroller.form.saveIsAllowed = True
            Me.ParentForm.Close()
        End If
    End Sub

End Class
