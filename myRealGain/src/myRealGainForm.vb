' A settings form for the plugin's broker fees. On load it sets its labels from plugin-specific
' strings, with French text as the fallback, and fills the controls from the plugin object's
' current values. Any edit to the pattern, the four amounts or the price type enables Save. Save
' parses the amounts, writes every setting back to the plugin object, calls save on the scroller's
' xml and refreshes all messages. Any failure is shown as an alert.
Imports System.Data.SqlClient
Imports boursiScroller.library


Public Class myRealGainForm
    Inherits boursiScrollerFormPlugin

    Private mobj_myRealGain As myRealGain

    Public Sub New(ByVal aobj_myRealGain As myRealGain)
        ' The base form is given the same scroller that the plugin object holds.
        MyBase.New(aobj_myRealGain.scroller)

        Me.mobj_myRealGain = aobj_myRealGain

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub myRealGainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ButtonSave.Text = constants.BTN_SAVE

        Me.LabelPrice.Text = Me.mobj_myRealGain.initSpecificString("label_brokerprice", "prix transaction")
        Me.LabelThreshold.Text = Me.mobj_myRealGain.initSpecificString("label_threshold", "seuil limite")
        Me.LabelPattern.Text = Me.mobj_myRealGain.initSpecificString("label_pattern", "pattern")
        Me.LabelPercentage.Text = Me.mobj_myRealGain.initSpecificString("label_percentage", "pourcentage")
        Me.LabelMinimum.Text = Me.mobj_myRealGain.initSpecificString("label_minimum", "cout minimum")

        Me.RadioButtonSimplePrice.Text = Me.mobj_myRealGain.initSpecificString("label_brokerpricesimpleprice", "prix fixe")
        Me.RadioButtonThresholdPrice.Text = Me.mobj_myRealGain.initSpecificString("label_brokerthreshold", "prix fixe puis pourcentage")
        Me.RadioButtonPercentage.Text = Me.mobj_myRealGain.initSpecificString("label_brokerpercentage", "pourcentage fixe de la transaction")

        Me.TextBoxPattern.Text = Me.mobj_myRealGain.impactedPattern
        Me.TextBoxPrice.Text = Me.mobj_myRealGain.brokerPrice.ToString
        Me.TextBoxThreshold.Text = Me.mobj_myRealGain.brokerThreshold.ToString
        Me.TextBoxPercentage.Text = Me.mobj_myRealGain.brokerPercentage.ToString
        Me.TextBoxMinimum.Text = Me.mobj_myRealGain.brokerMinimum.ToString
        ' Price types 0, 1 and 2 map to the three radio buttons. Any other value leaves no button
        ' checked.
        Select Case Me.mobj_myRealGain.brokerPriceType
            Case 0
                Me.RadioButtonSimplePrice.Checked = True
            Case 1
                Me.RadioButtonThresholdPrice.Checked = True
            Case 2
                Me.RadioButtonPercentage.Checked = True
        End Select
        ' Filling the controls above raises FeeSettings_Changed, which enables Save. Disabling it
        ' last means Save stays off until the user actually edits something.
        Me.ButtonSave.Enabled = False

    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            ' Every field is read before any is set, so a value that does not convert changes nothing.
            Dim ldbl_values() As Double = {Convert.ToDouble(Me.TextBoxPrice.Text), Convert.ToDouble(Me.TextBoxThreshold.Text), Convert.ToDouble(Me.TextBoxPercentage.Text), Convert.ToDouble(Me.TextBoxMinimum.Text)}
            Me.mobj_myRealGain.impactedPattern = Me.TextBoxPattern.Text
            Me.mobj_myRealGain.brokerPrice = ldbl_values(0)
            Me.mobj_myRealGain.brokerThreshold = ldbl_values(1)
            Me.mobj_myRealGain.brokerPercentage = ldbl_values(2)
            Me.mobj_myRealGain.brokerMinimum = ldbl_values(3)
            ' If no button is checked, brokerPriceType keeps its previous value.
            If (Me.RadioButtonSimplePrice.Checked) Then
                Me.mobj_myRealGain.brokerPriceType = 0
            End If
            If (Me.RadioButtonThresholdPrice.Checked) Then
                Me.mobj_myRealGain.brokerPriceType = 1
            End If
            If (Me.RadioButtonPercentage.Checked) Then
                Me.mobj_myRealGain.brokerPriceType = 2
            End If
            Me.mobj_myRealGain.scroller.xml.save()
            Me.mobj_myRealGain.scroller.updateAllMessages()
            ' Save is disabled only after saving and refreshing both succeed, so a failure leaves
            ' it enabled for another try.
            Me.ButtonSave.Enabled = False
        Catch ex As Exception
            Me.scroller.form.alert = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' One handler covers all eight inputs, so any edit enables Save.
    ''' </summary>
    Private Sub FeeSettings_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPattern.TextChanged, TextBoxPercentage.TextChanged, RadioButtonPercentage.CheckedChanged, TextBoxMinimum.TextChanged, RadioButtonThresholdPrice.CheckedChanged, RadioButtonSimplePrice.CheckedChanged, TextBoxThreshold.TextChanged, TextBoxPrice.TextChanged
        Me.ButtonSave.Enabled = True
    End Sub

End Class
