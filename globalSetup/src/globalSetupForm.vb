' Edits a shared scroller object live: the constructor fills the controls from its speed, opacity,
' colours and variation-image setting, and each handler writes its change straight back to the
' scroller and enables the save button. Saving goes through the scroller's xml object, and any
' error is shown through the scroller form's alert. A flag set at the end of Load stops the colour
' boxes, filled by the constructor, from writing back.
Option Explicit On
Imports System.Drawing.Color
Imports ElneLin.Drawing

Public Class globalSetupForm
    ''' <summary>
    ''' Stays False while the constructor sets the colour boxes, so their TextChanged handlers only
    ''' recolour them. Load sets it True once the form is ready.
    ''' </summary>
    Dim mbln_canSave As Boolean = False
    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Try
            ' The bar holds speed scaled by 8, e.g. 1.5 becomes 12. A value outside the bar's
            ' range throws and is swallowed, which also skips the opacity line.
            Me.TrackBarSpeed.Value = CInt(Me.scroller.speed * 8)
            ' Opacity from 0 to 1 maps to a percentage, e.g. 0.75 becomes 75.
            Me.TrackBarOpacity.Value = CInt(Me.scroller.opacity * 100)
        Catch ex As Exception
            'Gerer l'exception et continuer
        End Try

        Me.TextBoxBackColor.Text = Me.scroller.color.Name
        Me.TextBoxColorOk.Text = Me.scroller.colorOk(False).Name
        Me.TextBoxColorNeutral.Text = Me.scroller.colorNeutral(False).Name
        Me.TextBoxColorAlert.Text = Me.scroller.colorAlert(False).Name
        Me.CheckBoxVarImg.Checked = Me.scroller.showVariationImages.Length > 0
    End Sub

    Private Sub globalSetupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LabelBackColor.Text = LABEL_COLOR
        Me.LabelColorAlert.Text = LABEL_COLORALERT
        Me.LabelColorOk.Text = LABEL_COLOROK
        Me.LabelColorNeutral.Text = LABEL_COLORNEUTRAL
        Me.LabelSpeed.Text = LABEL_SPEED
        Me.LabelOpacity.Text = LABEL_OPACITY
        Me.CheckBoxVarImg.Text = globalSetup.LABEL_VARIATIONIMAGES
        Me.ButtonSave.Text = BTN_SAVE
        ' The constructor's CheckBoxVarImg assignment can already have enabled the button, because
        ' that handler ignores the flag, so it is reset here.
        Me.ButtonSave.Enabled = False
        Me.mbln_canSave = True
    End Sub

    Private Sub TrackBarSpeed_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarSpeed.Scroll
        ' Value / 8 is floating division, so position 12 gives 1.5.
        Me.scroller.speed = CSng(Me.TrackBarSpeed.Value / 8)
        Me.ButtonSave.Enabled = True
    End Sub

    Private Sub TrackBarOpacity_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarOpacity.Scroll
        Me.scroller.opacity = Me.TrackBarOpacity.Value / 100
        Me.ButtonSave.Enabled = True
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            Me.scroller.xml.save()
            Me.ButtonSave.Enabled = False
        Catch excep As Exception
            ' On failure the button stays enabled, so the save can be retried.
            Me.scroller.form.alert = excep.Message
        End Try

    End Sub

    Private Sub TextBoxBackColor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxBackColor.TextChanged
        If Me.mbln_canSave = True Then
            Me.ButtonSave.Enabled = True
            Me.scroller.colorName = Me.TextBoxBackColor.Text
        End If

        ' This runs whatever the flag's value, so the boxes are also coloured during construction.
        Me.initColors()
    End Sub

    Private Sub TextBoxColor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColorOk.TextChanged, TextBoxColorNeutral.TextChanged, TextBoxColorAlert.TextChanged
        Dim colorTextBox As TextBox = CType(sender, TextBox)
        colorTextBox.ForeColor = fnc.parseColor(colorTextBox.Text)
        If Me.mbln_canSave = True Then

            ' All three colours are written back whenever any one of them changes.
            Me.scroller.colorNeutral = Me.TextBoxColorNeutral.Text
            Me.scroller.colorOk = Me.TextBoxColorOk.Text
            Me.scroller.colorAlert = Me.TextBoxColorAlert.Text
            Me.ButtonSave.Enabled = True
        End If

        Me.initColors()
    End Sub

    Private Sub initColors()
        Me.TextBoxBackColor.ForeColor = Me.scroller.colorNeutral(False)
        Me.TextBoxColorOk.ForeColor = Me.scroller.colorOk(False)
        Me.TextBoxColorNeutral.ForeColor = Me.scroller.colorNeutral(False)
        Me.TextBoxColorAlert.ForeColor = Me.scroller.colorAlert(False)

        Me.TextBoxColorOk.BackColor = Me.scroller.color
        Me.TextBoxColorNeutral.BackColor = Me.scroller.color
        Me.TextBoxColorAlert.BackColor = Me.scroller.color
        Me.TextBoxBackColor.BackColor = Me.scroller.color
    End Sub

    Private Sub TextBoxColor_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBoxBackColor.MouseDown, TextBoxColorNeutral.MouseDown, TextBoxColorOk.MouseDown, TextBoxColorAlert.MouseDown
        If Me.ColorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Setting Text raises the box's TextChanged handler, which applies the chosen colour.
            CType(sender, TextBox).Text = Me.ColorDialog.Color.Name
        End If
    End Sub

    Private Sub CheckBoxVarImg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVarImg.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            ' The constructor treats any non-empty value as checked.
            Me.scroller.showVariationImages = "variation_day"
        Else
            Me.scroller.showVariationImages = ""
        End If
        Me.ButtonSave.Enabled = True
    End Sub

End Class
