' Adds price alerts to the scroller as a plugin. Each ticker gets a tickerAlert, stored in its
' additionalData under ALERT_DATA and filled from the ticker's xml values; this happens at startup
' and whenever the scroller raises newTickerCreation. On each newTickerValue the stored high and
' low thresholds are checked, and a crossing flashes and focuses the ticker and can set the form's
' alert text. Firing an alert clears its flag, so it stays silent until it is turned on again in
' dataAlertForm, reached through the Alerts menu.
Imports scroller.data
Imports scroller.message
Imports scroller.xml
Imports scroller.library.form
Imports scroller.library.constants
Imports scroller.library.fnc
Imports System.Windows.Forms


''' <summary>
''' Hooks the scroller's ticker events and creates the per-ticker alert data that both handlers and
''' the form read.
''' </summary>
Public Class dataAlert : Inherits boursiScrollerPlugin

    Public Shared LABEL_UPALERT As String = "alert when high value is reached"
    Public Shared LABEL_DOWNALERT As String = "alert when low value is reached"
    Public Shared LABEL_POPUPALERT As String = "show popup when alert is triggered"
    Public Shared MSG_UP_ALERT As String = "The value '{0}' has reached the high value {2}{3} with {1}{3} !"
    Public Shared MSG_DOWN_ALERT As String = "The value '{0}' has reached the low value {2}{3} with {1}{3} !"
    Public Shared MENU_ALERTS As String = "Alerts"

    Private mobj_menuItemAlerts As MenuItem

    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)

        initString("menu_alerts", MENU_ALERTS)
        initString("msg_upalert", MSG_UP_ALERT)
        initString("msg_downalert", MSG_DOWN_ALERT)
        initString("label_upalert", LABEL_UPALERT)
        initString("label_downalert", LABEL_DOWNALERT)
        initString("label_popupalert", LABEL_POPUPALERT)

        Dim i As Integer
        ' Only tickers that already exist get alert data here; tickers created later get it
        ' through onNewTickerCreation, so every ticker reaching onNewTickerValue can be cast
        ' without a null check.
        For i = 1 To Me.scroller.Count
            ' Empty slots in the ticker array are skipped.
            If Not Me.scroller.tickers(i - 1) Is Nothing Then
                Me.linkAlertDataToTicker(Me.scroller.tickers(i - 1))
            End If
        Next i

        mobj_menuItemAlerts = Me.initMenu(MENU_ALERTS, AddressOf MenuItemAlerts_Click, -1)

    End Sub

    Private Sub MenuItemAlerts_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        showForm(New dataAlertForm(Me.scroller))

    End Sub

    Public Sub linkAlertDataToTicker(ByVal aobj_scrollTicker As scrollTicker)
        ' Any earlier alert data on the ticker is replaced.
        aobj_scrollTicker.additionalData(tickerAlert.ALERT_DATA) = New tickerAlert(aobj_scrollTicker)
        ' Each property setter below writes its value back into the ticker's xml, so loading also
        ' rewrites the same values there.
        Dim lobj_tickerAlert As tickerAlert = CType(aobj_scrollTicker.additionalData(tickerAlert.ALERT_DATA), tickerAlert)
        ' A missing value defaults to 0, so a threshold never saved acts as 0.
        lobj_tickerAlert.upAlert = Double.Parse(aobj_scrollTicker.xmlValue("upAlert", "0"))
        lobj_tickerAlert.downAlert = Double.Parse(aobj_scrollTicker.xmlValue("downAlert", "0"))
        ' Only the exact text "True" enables an alert; any other stored text counts as off.
        lobj_tickerAlert.downAlertOk = aobj_scrollTicker.xmlValue("downAlertOk", "False").Equals("True")
        lobj_tickerAlert.upAlertOk = aobj_scrollTicker.xmlValue("upAlertOk", "False").Equals("True")
        ' Popups default to on, unlike the two alert flags, which default to off.
        lobj_tickerAlert.popupAlertOk = aobj_scrollTicker.xmlValue("popupAlertOk", "True").Equals("True")
    End Sub

    'If a new ticker is created, then the plugin
    ' links an alert data to it 
    Public Sub onNewTickerCreation(ByVal aobj_scrollTicker As scrollTicker) Handles scroller.newTickerCreation

        Me.linkAlertDataToTicker(aobj_scrollTicker)

    End Sub

    'If a new ticker gives a new value, then the plugin
    ' checks it the alert values are reached, 
    ' and in this case it stores information in the ticker and the form.
    ' no alert message will be shown as long as the user has
    ' not reactivated the alert with the dataAlert form.
    Public Sub onNewTickerValue(ByVal aobj_scrollTicker As scrollTicker, ByRef adbl_value As Double) Handles scroller.newTickerValue

        ' Disabled tickers never trigger alerts and keep their flags unchanged.
        If aobj_scrollTicker.disabled Then Exit Sub
        Dim lobj_tickerAlert As tickerAlert = CType(aobj_scrollTicker.additionalData(tickerAlert.ALERT_DATA), tickerAlert)

        ' For example, with upAlert 100 and upAlertOk True, a value of 101 fires the alert,
        ' showing 101 and 100 with the currency; a later 102 does not fire, because the flag is
        ' cleared below.
        If lobj_tickerAlert.upAlertOk AndAlso adbl_value >= lobj_tickerAlert.upAlert Then
            If lobj_tickerAlert.popupAlertOk Then
                Me.scroller.form.alert = String.Format(MSG_UP_ALERT, aobj_scrollTicker.name, adbl_value, lobj_tickerAlert.upAlert, aobj_scrollTicker.currency)
            End If
            ' Flashing, showing and focusing happen even when the popup is off; the popup flag
            ' controls only the message text.
            aobj_scrollTicker.mustBeFlashed = True
            Me.scroller.form.visible = True
            Me.scroller.focusedMessage = aobj_scrollTicker
            ' The cleared flag is also written to the ticker's xml through the property setter.
            lobj_tickerAlert.upAlertOk = False
        End If

        ' Both checks run on every value, so when downAlert is at or above upAlert a single value
        ' can fire both, and the low message replaces the high one in the alert text.
        If lobj_tickerAlert.downAlertOk AndAlso adbl_value <= lobj_tickerAlert.downAlert Then
            If lobj_tickerAlert.popupAlertOk Then
                Me.scroller.form.alert = String.Format(MSG_DOWN_ALERT, aobj_scrollTicker.name, adbl_value, lobj_tickerAlert.downAlert, aobj_scrollTicker.currency)
            End If
            aobj_scrollTicker.mustBeFlashed = True
            Me.scroller.form.visible = True
            Me.scroller.focusedMessage = aobj_scrollTicker
            lobj_tickerAlert.downAlertOk = False
        End If

    End Sub

End Class

''' <summary>
''' Holds one ticker's thresholds and flags, keeping each value in a field and in the ticker's xml
''' under the same key.
''' </summary>
Friend Class tickerAlert

    Public Const ALERT_DATA As String = "alert_data"

    Public Property upAlert() As Double
        Set(Value As Double)
            ' The ticker's xml is written before the cached field; getters read only the field.
            Me.mobj_ticker.xmlValue("upAlert", Nothing) = Value.ToString

            mdbl_upAlert = Value
        End Set
        Get
            Return mdbl_upAlert
        End Get
    End Property

    Public Property downAlert() As Double
        Set(Value As Double)
            Me.mobj_ticker.xmlValue("downAlert", Nothing) = Value.ToString
            mdbl_downAlert = Value
        End Set
        Get
            Return mdbl_downAlert
        End Get
    End Property

    Public Property downAlertOk() As Boolean
        Set(Value As Boolean)
            Me.mobj_ticker.xmlValue("downAlertOk", Nothing) = Value.ToString
            mbln_downAlertOk = Value
        End Set
        Get
            Return mbln_downAlertOk
        End Get
    End Property

    Public Property upAlertOk() As Boolean
        Set(Value As Boolean)
            Me.mobj_ticker.xmlValue("upAlertOk", Nothing) = Value.ToString
            mbln_upAlertOk = Value
        End Set
        Get
            Return (mbln_upAlertOk)
        End Get
    End Property

    Public Property popupAlertOk() As Boolean
        Set(Value As Boolean)
            Me.mobj_ticker.xmlValue("popupAlertOk", Nothing) = Value.ToString
            mbln_popupAlertOk = Value
        End Set
        Get
            Return (mbln_popupAlertOk)
        End Get
    End Property

    Private mdbl_upAlert As Double = 0
    Private mdbl_downAlert As Double = 0
    Private mbln_downAlertOk As Boolean = False
    Private mbln_upAlertOk As Boolean = False
    Private mbln_popupAlertOk As Boolean = False
    Private mobj_ticker As scrollTicker

    ''' <summary>
    ''' Fields keep their defaults until linkAlertDataToTicker assigns them from the xml.
    ''' </summary>
    Public Sub New(ByVal aobj_ticker As scrollTicker)
        mobj_ticker = aobj_ticker
    End Sub

End Class
