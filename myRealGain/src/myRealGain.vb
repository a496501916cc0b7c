' A scroller plugin that turns each ticker's "my_gain" value into a gain net of broker fees. The
' constructor loads six settings from persisted specific strings, with defaults, and adds a menu
' entry that opens the settings form. Each setter writes the persisted string and the field
' together, so both stay in step. On every "my_gain" change, the handler works out the position
' value and the broker cost, then writes three patterns back onto the ticker.
Imports boursiScroller.library


Public Class myRealGain
    Inherits boursiScrollerPlugin

    Public Shared MENU_REALGAIN As String = "Cout de transaction"
    ''' <summary>
    ''' Selects the fee scheme: 0 is a flat fee, 1 is a flat fee up to the threshold and a
    ''' percentage above it, and 2 is a percentage with a minimum.
    ''' </summary>
    Private mint_brokerPriceType As Integer
    Private mdbl_brokerPrice As Double
    Private mdbl_brokerPercentage As Double
    Private mdbl_brokerThreshold As Double
    Private mstr_impactedPattern As String
    Private mdbl_brokerMinimum As Double


    Public Property brokerPriceType() As Integer
        Get
            Return mint_brokerPriceType
        End Get
        Set(ByVal Value As Integer)
            Me.specificString("brokerpricetype") = Value.ToString
            mint_brokerPriceType = Value
        End Set
    End Property


    Public Property brokerPrice() As Double
        Get
            Return mdbl_brokerPrice
        End Get
        Set(ByVal Value As Double)
            Me.specificString("brokerprice") = Value.ToString
            mdbl_brokerPrice = Value
        End Set
    End Property

    Public Property impactedPattern() As String
        Get
            Return mstr_impactedPattern
        End Get

        Set(ByVal Value As String)
            Me.specificString("impactedpattern") = Value
            mstr_impactedPattern = Value
        End Set

    End Property

    Public Property brokerThreshold() As Double
        Get
            Return mdbl_brokerThreshold
        End Get
        Set(ByVal Value As Double)
            Me.specificString("brokerthreshold") = Value.ToString
            mdbl_brokerThreshold = Value
        End Set
    End Property


    Public Property brokerPercentage() As Double
        Get
            Return mdbl_brokerPercentage
        End Get
        Set(ByVal Value As Double)
            Me.specificString("brokerpercentage") = Value.ToString
            mdbl_brokerPercentage = Value
        End Set
    End Property
    Public Property brokerMinimum() As Double
        Get
            Return mdbl_brokerMinimum
        End Get
        Set(ByVal Value As Double)
            Me.specificString("brokerminimum") = Value.ToString
            mdbl_brokerMinimum = Value
        End Set
    End Property


    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)
        initSpecificString("menu_realgain", MENU_REALGAIN)
        mint_brokerPriceType = Convert.ToInt32(initSpecificString("brokerpricetype", "0"))
        ' The default is written in the current culture, as the setters write the values.
        mdbl_brokerPrice = Convert.ToDouble(initSpecificString("brokerprice", String.Format("{0:0.00}", 5)))
        mdbl_brokerPercentage = Convert.ToDouble(initSpecificString("brokerpercentage", "0"))
        mdbl_brokerThreshold = Convert.ToDouble(initSpecificString("brokerthreshold", "0"))
        mdbl_brokerMinimum = Convert.ToDouble(initSpecificString("brokerminimum", "0"))

        mstr_impactedPattern = initSpecificString("impactedpattern", "my_gain")
        initMenu(MENU_REALGAIN, AddressOf Me.MenuItemRealGain_Click, -1)
    End Sub

    Private Sub MenuItemRealGain_Click(ByVal sender As Object, ByVal e As EventArgs)
        fnc.showForm(New myRealGainForm(Me))
    End Sub

    ''' <summary>
    ''' Only the "my_gain" pattern is handled. Any exception, such as a value that does not convert
    ''' to a number, is swallowed, and any pattern not yet written keeps its old value.
    ''' </summary>
    Public Sub onMyGainChanged(ByVal aobj_scrollTicker As scrollTicker, ByRef astr_pattern As String, ByRef astr_value As String) Handles scroller.newPatternChange
        If astr_pattern = "my_gain" Then

            Try
                Dim ldbl_gain As Double = Convert.ToDouble(astr_value)
                Dim ldbl_realPrice As Double
                Dim ldbl_brokerCost As Double
                ' Position value, for example 12.5 × 100 = 1250.
                Dim ldbl_totalPrice As Double = aobj_scrollTicker.value * aobj_scrollTicker.qty

                ' There is no Case Else, so a type outside 0–2 leaves the cost at 0 and the real
                ' gain equal to the gain.
                Select Case mint_brokerPriceType
                    Case 0

                        ldbl_brokerCost = mdbl_brokerPrice


                    Case 1

                        ' With threshold 1000, 0.5 % and minimum 8, a total of 1250 gives 6.25,
                        ' which is raised to 8. A total of 900, or exactly 1000, uses the flat
                        ' brokerPrice.
                        If ldbl_totalPrice > mdbl_brokerThreshold Then
                            ldbl_brokerCost = ldbl_totalPrice * mdbl_brokerPercentage / 100
                            If ldbl_brokerCost < mdbl_brokerMinimum Then ldbl_brokerCost = mdbl_brokerMinimum
                        Else
                            ldbl_brokerCost = mdbl_brokerPrice
                        End If

                    Case 2

                        ' Same as the scheme above the threshold, but with no threshold at all.
                        ldbl_brokerCost = ldbl_totalPrice * mdbl_brokerPercentage / 100
                        If ldbl_brokerCost < mdbl_brokerMinimum Then ldbl_brokerCost = mdbl_brokerMinimum

                End Select

                ' For example, gain 40 − cost 8 = 32.
                ldbl_realPrice = ldbl_gain - ldbl_brokerCost

                aobj_scrollTicker.pattern("my_transaction", False) = fnc.getFormattedValue(ldbl_totalPrice)
                ' By default mstr_impactedPattern is "my_gain", so the net figure replaces the
                ' gross gain pattern itself.
                aobj_scrollTicker.pattern(mstr_impactedPattern, True) = fnc.getFormattedValue(ldbl_realPrice)
                aobj_scrollTicker.pattern("my_cost", False) = fnc.getFormattedValue(ldbl_brokerCost)

            Catch

            End Try
        End If

    End Sub


End Class
