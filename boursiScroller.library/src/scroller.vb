Imports boursiDrawUtils
Imports System.Drawing.Text.FontCollection
Imports System.Xml
Imports syndication

Public Enum colorTypes
  e_neutral
  e_alert
  e_ok
End Enum

''' <summary>
''' The collection holds scrollTicker and scrollMessage objects. Every loop treats any item that is
''' not a scrollTicker as a scrollMessage.
''' </summary>
Public Class scroller
  Inherits CollectionBase
  Implements IDisposable

#Region " public events "
  Public Event tickerSyndication As onTickerSyndicationEventHandler
  Public Event closing As onClosingEventHandler
  Public Event hotKey As onHotKeyEventHandler
  Public Event httpHtmlResponse As onHttpHtmlResponseEventHandler
  Public Event httpConnection As onHttpConnectionEventHandler
  Public Event syndicationStart As onSyndicationStartEventHandler
  Public Event tickerSyndicationError As onTickerSyndicationErrorEventHandler
  Public Event newTickerCreation As onNewTickerCreationEventHandler
  Public Event syndicationEnd As onSyndicationEndEventHandler
  Public Event newPatternChange As onNewPatternChangeEventHandler
  Public Event scrollDoubleClick As onScrollDoubleClickEventHandler
  Public Event scrollClick As onScrollClickEventHandler

  Public Event newTickerValue As onNewTickerValueEventHandler
  Public Event drawing As onDrawingEventHandler
  Public Event menuPopup As onMenuPopupEventHandler
#End Region

#Region " member variables "
  Private mobj_fntFC As System.Drawing.Text.PrivateFontCollection
  Private mobj_defaultFont As Font = Nothing
  ' holds the reference to the scrollerForm
  Private mobj_form As scrollerForm
  ' if an error condition is ON, hasError becomes true. 
  ' The member ERROR specifies the error message.
  Private mbln_error As Boolean = False
  Private mstr_error As String
  ' X position
  Private mdbl_X As Single
  Private mdbl_interSpace As Single = 0
  Private mint_fontSize As Integer = 0
  Private mdbl_ScrollSpeed As Single = 0
  Private mdbl_ScrollOpacity As Double = 0

  Private mdbl_totalWidth As Single = 0
  Private mbln_mustBeReloaded As Boolean = True

  Private mobj_patterns As New Hashtable

  Private mobj_bitmap As Bitmap
  Private mobj_buffer As Graphics

  Private mobj_xml As xmlConf = Nothing

  Private mobj_selectedMessage As scrollMessage = Nothing
  Private mobj_focusedMessage As scrollMessage = Nothing
  Private mobj_messageToBeSyndicated As scrollTicker = Nothing
  Private mbln_paused As Boolean

  Private menm_moveDirection As Direction = Direction.E_RIGHT
  Private mobj_colorAlert As New Color
  Private mobj_colorok As New Color
  Private mobj_colorneutral As New Color
  Private mint_ticker As Integer = 0

  Private mstr_showVariation As String = Nothing

#End Region

  Private mobj_plugins As New Hashtable

  ''' <summary>This function gets/sets value of the given pattern name</summary>
  Default Public Property pattern( _
    ByVal astr_name As String, _
    Optional ByVal abln_noEvent As Boolean = False _
  ) As String
    Get
      ' A missing name falls through and returns Nothing.
      If mobj_patterns.Item(astr_name) IsNot Nothing _
      Then Return mobj_patterns.Item(astr_name).ToString
    End Get
    Set(ByVal Value As String)
      ' A change to an existing pattern always raises the event, whatever abln_noEvent says.
      ' Setting the same value raises nothing. abln_noEvent only silences the first insertion.
      If mobj_patterns.Item(astr_name) IsNot Nothing Then
        If mobj_patterns.Item(astr_name).ToString <> Value Then
          mobj_patterns.Item(astr_name) = Value
          raisePatternChange(Nothing, astr_name, Value)
        End If
      Else
        mobj_patterns.Add(astr_name, Value)
        If Not abln_noEvent Then raisePatternChange(Nothing, astr_name, Value)
      End If
    End Set
  End Property

  Public ReadOnly Property plugins() As Hashtable
    Get
      Return mobj_plugins
    End Get
  End Property

  Public Property showVariationImages() As String
    Get
      Try
        Return xml("//display", "imagevariation", "variation_day")
      Catch
        Return ""
      End Try
    End Get
    Set(ByVal Value As String)
      xml("//display", "imagevariation") = Value
      mstr_showVariation = Value
      ' Passing True makes every message remeasure itself, not just the total width.
      mustBeReloaded(True) = True
    End Set
  End Property

  ''' <summary>read the `timeTicker` property, which is a cursor in 0-255 positions</summary>
  Public ReadOnly Property timeTicker() As Integer
    Get
      Return mint_ticker
    End Get
  End Property



  ''' <summary> color to manage the colorAlert  </summary>
  Public WriteOnly Property colorAlert() As String
    Set(ByVal astr_value As String)
      If astr_value.Length = 0 Then Exit Property
      xml("//display", "coloralert") = astr_value
      ' The string is stored in the configuration even if it does not parse. In that case the
      ' colour already in use stays unchanged.
      Try
        mobj_colorAlert = fnc.parseColor(astr_value)
      Catch : End Try
    End Set
  End Property
  ''' <summary> color to manage the colorAlert  </summary>
  ''' <value>a .net color</value>
  ''' <returns>a .net color</returns>
  Public ReadOnly Property colorAlert(ByVal abln_blinking As Boolean) As Color
    Get
      ' if flashing is activated, and the blinking time is in this chars range, 
      ' the function returns the form's BackColor
      If abln_blinking And mint_ticker < 86 Then Return form.BackColor
      ' Color.Empty marks a colour not yet loaded. It is then read from the configuration, with
      ' Color.Red used when parsing fails.
      If mobj_colorAlert.Equals(Color.Empty) Then
        Try
          mobj_colorAlert = fnc.parseColor(xml("//display", "coloralert"))
        Catch e As Exception
          mobj_colorAlert = Color.Red
        End Try
      End If
      Return mobj_colorAlert
    End Get
  End Property


  ''' <summary> color to manage the colorOk  </summary>
  Public WriteOnly Property colorOk() As String
    Set(ByVal astr_value As String)
      If astr_value.Length = 0 Then Exit Property
      xml("//display", "colorok") = astr_value
      Try
        mobj_colorok = fnc.parseColor(astr_value)
      Catch : End Try
    End Set
  End Property
  ''' <summary> color to manage the colorOk </summary>
  ''' <returns>a .net color</returns>
  Public ReadOnly Property colorOk(ByVal abln_blinking As Boolean) As Color
    Get
      ' if flashing is activated, and the blinking time is in this chars range, 
      ' the function returns the form's BackColor
      If abln_blinking And mint_ticker > 170 Then Return form.BackColor
      ' When the configured value cannot be parsed, green is used and kept.
      If mobj_colorok.Equals(Color.Empty) Then
        Try
          mobj_colorok = fnc.parseColor(xml("//display", "colorok"))
        Catch : mobj_colorok = Color.Green
        End Try
      End If
      Return mobj_colorok
    End Get
  End Property


  ''' <summary> color to manage the colorNeutral  </summary>
  Public WriteOnly Property colorNeutral() As String
    Set(ByVal astr_value As String)
      If astr_value.Length = 0 Then Exit Property
      xml("//display", "colorneutral") = astr_value
      Try
        mobj_colorneutral = fnc.parseColor(astr_value)
      Catch : End Try
    End Set
  End Property
  ''' <summary> color to manage the colorNeutral </summary>
  ''' <value>the neutral color</value>
  ''' <returns>the neutral color</returns>
  Public ReadOnly Property colorNeutral(ByVal abln_blinking As Boolean) As Color
    Get
      ' if flashing is activated, and the blinking time is in this chars range, 
      ' the function returns the form's BackColor
      If abln_blinking And mint_ticker > 85 And mint_ticker < 171 Then Return form.BackColor
      ' When the configured value cannot be parsed, white is used and kept.
      If mobj_colorneutral.Equals(Color.Empty) Then
        Try
          mobj_colorneutral = fnc.parseColor(xml("//display", "colorneutral"))
        Catch e As Exception
          mobj_colorneutral = Color.White
        End Try
      End If
      Return mobj_colorneutral
    End Get
  End Property

  Public Property direction() As Direction
    Get
      Return menm_moveDirection
    End Get
    Set(ByVal value As Direction)
      menm_moveDirection = value
    End Set
  End Property

  Public Property paused() As Boolean
    Get
      Return mbln_paused
    End Get
    Set(ByVal abln_value As Boolean)
      mbln_paused = abln_value
    End Set
  End Property

  Public Property refreshTime() As Integer
    Get
      Try
        ' A missing or non-numeric value falls back to 60.
        Return Convert.ToInt32(xml("//syndications", "refreshtime"))
      Catch
        Return 60
      End Try
    End Get
    Set(ByVal value As Integer)
      xml("//syndications", "refreshtime") = value.ToString
    End Set
  End Property


  Public Property opacity() As Double
    Get
      ' Zero doubles as "not loaded yet", so a stored 0 is read from the configuration again on
      ' every call. The interspace, font size and speed getters follow the same rule.
      If mdbl_ScrollOpacity = 0 Then
        Try
          mdbl_ScrollOpacity = Double.Parse(xml("//display", "opacity"))
        Catch
          mdbl_ScrollOpacity = 1
        End Try
      End If
      Return mdbl_ScrollOpacity
    End Get
    Set(ByVal adbl_value As Double)
      mdbl_ScrollOpacity = adbl_value
      xml("//display", "opacity") = adbl_value.ToString
      ' The new opacity takes effect on the form at once, not on the next reload.
      form.Opacity = adbl_value
    End Set
  End Property

  Public WriteOnly Property colorName() As String
    Set(ByVal Value As String)
      Try
        xml("//display", "color") = Value
        ' The configuration is written before parsing, so an unparsable name is still saved, while
        ' the form keeps its current colour.
        form.BackColor = fnc.parseColor(Value)
      Catch
      End Try
    End Set
  End Property

  ''' <summary> background color  </summary>
  Public ReadOnly Property color() As Color
    Get
      Try
        Return fnc.parseColor(xml("//display", "color"))
      Catch
        Return Color.Black
      End Try
    End Get
  End Property

  Public Property speedLocked() As Boolean
    Get
      Try
        ' The stored text is compared exactly to "True", which is what Boolean.ToString writes. A
        ' missing value falls back to True.
        Return xml("//display", "speedLocked").Equals("True")
      Catch
        Return True
      End Try
    End Get
    Set(ByVal value As Boolean)
      xml("//display", "speedLocked") = value.ToString
    End Set
  End Property

  Public Property onTop() As Boolean
    Get
      Try
        Return xml("//display", "ontop").Equals("True")
      Catch
        Return True
      End Try
    End Get
    Set(ByVal value As Boolean)
      xml("//display", "ontop") = value.ToString
    End Set
  End Property

  Public Property fontSizeLocked() As Boolean
    Get
      Try
        Return xml("//display", "sizeLocked").Equals("True")
      Catch
        Return True
      End Try
    End Get
    Set(ByVal value As Boolean)
      xml("//display", "sizeLocked") = value.ToString
    End Set
  End Property

  Public Property autoMove() As Boolean
    Get
      Try
        ' A missing or unreadable value means the strip does not move by itself.
        Return xml("//display", "automove").Equals("True")
      Catch
        Return False
      End Try
    End Get
    Set(ByVal value As Boolean)
      xml("//display", "automove") = value.ToString
    End Set
  End Property

  Public Property messageToBeSyndicated() As scrollTicker
    Get
      Return mobj_messageToBeSyndicated
    End Get
    Set(ByVal Value As scrollTicker)
      mobj_messageToBeSyndicated = Value
    End Set
  End Property

  Public Property focusedMessage() As scrollMessage
    Get
      Return mobj_focusedMessage
    End Get
    Set(ByVal Value As scrollMessage)
      mobj_focusedMessage = Value
    End Set
  End Property

  ''' <summary>Just a reference to the current mouse over' message</summary>
  Public ReadOnly Property selectedMessage() As scrollMessage
    Get
      Return mobj_selectedMessage
    End Get
  End Property
  Public Property errorMessage() As String
    Get
      Return mstr_error
    End Get
    Set(ByVal value As String)
      ' Setting an error switches draw to error-only mode. The error text restarts from the right
      ' edge, and width is recomputed as the width of the error text.
      mbln_error = True
      mstr_error = value
      form.alert = value
      mdbl_X = form.Width
      mustBeReloaded = True
    End Set
  End Property

  Public ReadOnly Property xml() As xmlConf
    Get
      Return mobj_xml
    End Get
  End Property


  Public ReadOnly Property hasError() As Boolean
    Get
      Return mbln_error
    End Get
  End Property

  ''' <summary>
  ''' Only a True value with abln_reloadAll set is passed on to every message. Setting False touches
  ''' only the scroller's own flag.
  ''' </summary>
  Public Property mustBeReloaded(Optional ByVal abln_reloadAll As Boolean = False) As Boolean
    Get
      Return mbln_mustBeReloaded
    End Get
    Set(ByVal Value As Boolean)
      mbln_mustBeReloaded = Value
      If abln_reloadAll And Value Then
        For Each lo_message As Object In Me
          If TypeOf lo_message Is scrollTicker _
          Then DirectCast(lo_message, scrollTicker).mustBeReloaded = True Else DirectCast(lo_message, scrollMessage).mustBeReloaded = True
        Next
      End If
    End Set
  End Property

  Public Property interSpace() As Single
    Get
      If mdbl_interSpace = 0 Then
        Try
          ' A negative configured value is taken as positive, so "-20" becomes 20.
          mdbl_interSpace = Math.Abs(Int32.Parse(xml("//display", "interspace")))
        Catch
          mdbl_interSpace = 15
        End Try
      End If
      Return mdbl_interSpace
    End Get
    Set(ByVal adbl_interSpace As Single)
      mdbl_interSpace = adbl_interSpace
      xml("//display", "interspace") = adbl_interSpace.ToString
    End Set
  End Property

  Public Property fontSize() As Integer
    Get
      ' if mint_fontSize is not loaded
      If mint_fontSize = 0 Then
        Try
          mint_fontSize = Math.Abs(Int32.Parse(xml("//display", "fontsize")))
        Catch
          mint_fontSize = 12
        End Try
      End If
      Return mint_fontSize
    End Get
    Set(ByVal aint_fontSize As Integer)
      ' Sizes below 2 are raised to 2 before being stored, so a large negative mouse-wheel delta
      ' cannot produce a zero or negative font.
      If aint_fontSize < 2 Then aint_fontSize = 2
      mint_fontSize = aint_fontSize
      xml("//display", "fontsize") = aint_fontSize.ToString
    End Set
  End Property

  Public ReadOnly Property defaultTextFont() As Font
    Get
      ' The font is rebuilt whenever the stored size no longer matches fontSize, for example after
      ' changeFontSize.
      If mobj_defaultFont Is Nothing Then
        ' font is not loaded
        _readDigitalFont(mobj_defaultFont, fontSize)
      ElseIf fontSize <> mobj_defaultFont.Size Then
        ' a new font size has been inputted: let's reload the font with the new size
        _readDigitalFont(mobj_defaultFont, fontSize)
      End If
      Return mobj_defaultFont
    End Get
  End Property

  Public Property speed() As Single
    Get
      ' if mdbl_ScrollSpeed is not loaded
      If mdbl_ScrollSpeed = 0 Then
        Try
          mdbl_ScrollSpeed = Single.Parse(xml("//display", "speed"))
        Catch
          ' The default is negative, so mdbl_X decreases and text moves to the left. draw then
          ' wraps it back to width.
          mdbl_ScrollSpeed = -2
        End Try
      End If
      Return mdbl_ScrollSpeed
    End Get
    Set(ByVal adbl_ScrollSpeed As Single)
      mdbl_ScrollSpeed = adbl_ScrollSpeed
      xml("//display", "speed") = adbl_ScrollSpeed.ToString
    End Set
  End Property

  ''' <summary>the sum of every message width</summary>
  Public ReadOnly Property width() As Single
    Get
      ' The total width is cached until mustBeReloaded is set again. Reading it clears the flag.
      If mustBeReloaded Then
        If hasError Then
          ' se c'è un errore, la larghezza non può essere 0 altrimenti con l'effetto
          ' palindromo, il messaggio d'errore si sposta a sinistra senza sosta
          ' la larghezza totale viene valorizzata alla larghezza della frase di errore
          ' così nella property "draw" l'errore verrà appaiato a se stesso
          mdbl_totalWidth = measureString(errorMessage, defaultTextFont)
        Else
          Dim li_message As Object
          ' total width is the sum of every message width
          Dim lobj_enumerator As IEnumerator = Me.GetEnumerator
          mdbl_totalWidth = 0
          While (lobj_enumerator.MoveNext)
            li_message = lobj_enumerator.Current
            If TypeOf li_message Is scrollTicker _
            Then mdbl_totalWidth += CType(li_message, scrollTicker).width Else mdbl_totalWidth += CType(li_message, scrollMessage).width
          End While
        End If
        mustBeReloaded = False
      End If
      Return mdbl_totalWidth
    End Get
  End Property

  ''' <summary>form to being passed to the library (obj_scroller) as parameter</summary>
  Public ReadOnly Property form() As scrollerForm
    Get
      Return mobj_form
    End Get
  End Property

  Public Sub New(ByVal aobj_main As scrollerForm)
    mobj_form = aobj_main
    mdbl_X = 0
    mobj_xml = New xmlConf(Me)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Try
      ' Exceptions from disposing messages are swallowed so that plugins and configuration are
      ' still released. The list itself is not cleared.
      For Each lo_message As Object In Me
        If TypeOf lo_message Is scrollTicker _
        Then DirectCast(lo_message, scrollTicker).Dispose Else DirectCast(lo_message, scrollMessage).Dispose
      Next
    Catch

    End Try
    mobj_plugins.Clear()
    mobj_xml.Dispose()
  End Sub

  Private Sub _readDigitalFont(ByRef aobj_font As Font, ByVal aint_fontSize As Integer)
    Dim lobj_fntArray As String()
    lobj_fntArray = New String() {"digital_dream.ttf"}
    ' The collection, and the memory it reads, is loaded once; a new size only makes a new Font.
    If mobj_fntFC Is Nothing Then mobj_fntFC = fnc.getFont(lobj_fntArray)
    ' The font family comes from the first entry of the private collection, so getFont must return
    ' at least one family. It is taken by name: Mono's libgdiplus draws a private collection's
    ' family as boxes, and the name also finds the copy that AddFontMemResourceEx registered.
    aobj_font = New Font(mobj_fntFC.Families(0).Name, aint_fontSize, FontStyle.Regular, GraphicsUnit.Point)
  End Sub

  Public Sub raiseScrollDoubleClick(ByVal aobj_scrollMessage As scrollMessage, ByRef abln_hideScroller As Boolean)
    RaiseEvent scrollDoubleClick(aobj_scrollMessage, abln_hideScroller)
  End Sub
  Public Sub raiseScrollClick(ByVal aobj_scrollMessage As scrollMessage)
    RaiseEvent scrollClick(aobj_scrollMessage)
  End Sub
  Public Sub raiseNewTickerValue(ByVal aobj_scrollTicker As scrollTicker, ByRef adbl_value As Double)
    RaiseEvent newTickerValue(aobj_scrollTicker, adbl_value)
  End Sub
  Public Sub raisePopupMenu(ByVal abln_trayIcon As Boolean)
    RaiseEvent menuPopup(abln_trayIcon)
  End Sub
  Public Sub raisePatternChange(ByVal aobj_scrollTicker As scrollTicker, ByRef astr_pattern As String, ByRef astr_value As String)
    RaiseEvent newPatternChange(aobj_scrollTicker, astr_pattern, astr_value)
  End Sub
  Public Sub raiseNewTickerCreation(ByVal aobj_scrollTicker As scrollTicker)
    RaiseEvent newTickerCreation(aobj_scrollTicker)
  End Sub
  Public Sub raiseSyndicationStart()
    RaiseEvent syndicationStart()
  End Sub
  Public Sub raiseSyndicationEnd()
    RaiseEvent syndicationEnd()
  End Sub
  Public Sub raiseTickerSyndication(ByVal aobj_scrollTicker As scrollTicker, ByRef abln_abort As Boolean)
    RaiseEvent tickerSyndication(aobj_scrollTicker, abln_abort)
  End Sub
  Public Sub raiseTickerSyndicationError( _
  ByVal aobj_scrollTicker As scrollTicker, ByVal aobj_searchPattern As Pattern, ByVal astr_html As String, _
  ByVal aint_retryCount As Integer, ByRef abln_retry As Boolean)
    RaiseEvent tickerSyndicationError(aobj_scrollTicker, aobj_searchPattern, astr_html, aint_retryCount, abln_retry)
  End Sub
  Public Sub raiseHotKey(sender As Object, e As HotKeyPressedEventArgs)
    RaiseEvent hotKey(sender, e)
  End Sub
  Public Sub raiseClosing()
    RaiseEvent closing()
  End Sub

  ''' <summary>this function measure a font in the boundaries of the monitor</summary>
  ''' <param name="astr_text">text to be measured</param>
  ''' <param name="aobj_font">font</param><returns></returns>
  Public Function measureString(ByVal astr_text As String, ByVal aobj_font As Font) As Single
    ' Text is measured with the form's own Graphics, so widths are in the same units draw uses on
    ' the buffer.
    Dim lobj_graphics As Graphics = form.CreateGraphics
    measureString = lobj_graphics.MeasureString(astr_text, aobj_font).Width
    lobj_graphics.Dispose()
    lobj_graphics = Nothing
  End Function

  ''' <summary>delete the given message from the collection</summary>
  ''' <param name="aobj_message">message to be deleted</param>
  Public Sub deleteTicker(ByVal aobj_message As scrollTicker)
    ' The message is disposed once it leaves the list, so the caller must not use it afterwards.
    ' Only the total width is marked for recalculation.
    Me.List.Remove(aobj_message)
    aobj_message.Dispose()
    aobj_message = Nothing
    mustBeReloaded = True
  End Sub

  Public Sub deleteMessage(ByVal aobj_message As scrollMessage)
    Me.List.Remove(aobj_message)
    aobj_message.Dispose()
    aobj_message = Nothing
    mustBeReloaded = True
  End Sub

  ''' <summary>adds a new ticker `selectedMessage`</summary>
  Public Sub prepareTicker()
    ' The new ticker is not added to the list. It only becomes selectedMessage, which lets event
    ' handlers fill it in before it is added.
    mobj_selectedMessage = getNewTicker(constants.MSG_NEW_MESSAGE, "code", "action", "", "0", "0", "", "red", False, False)
    raiseNewTickerCreation(mobj_selectedMessage)
  End Sub

  ''' <summary>show a message in addition to stock exchange</summary>
  ''' <param name="astr_text">message to show</param>
  ''' <param name="astr_fontName">related font</param>
  ''' <param name="astr_colorName">related color</param>
  Public Sub insertMessage( _
  ByVal astr_text As String, ByVal astr_fontName As String, _
  ByVal astr_colorName As String, Optional ByVal abln_mustBeFlashed As Boolean = True _
  )
    Dim lobj_scrollMessage As scrollMessage

    Try
      ' Blank or whitespace-only text is ignored. Any exception becomes the scroller's error
      ' message.
      If astr_text.Trim.Length = 0 Then Exit Sub
      lobj_scrollMessage = New scrollMessage(Me, astr_text)
      lobj_scrollMessage.fontName = astr_fontName
      lobj_scrollMessage.colorName = astr_colorName
      Me.List.Add(lobj_scrollMessage)
      lobj_scrollMessage.mustBeFlashed = abln_mustBeFlashed
      ' A flashing message becomes the focused one, which makes scroll move ten times faster.
      If lobj_scrollMessage.mustBeFlashed Then focusedMessage = lobj_scrollMessage
      lobj_scrollMessage.mustBeReloaded = True
    Catch e As Exception
      errorMessage = e.Message
    End Try

  End Sub

  ''' <summary> initialize the buffer the scroller draws on </summary>
  Public Sub createBuffer()
    ' The old buffer and bitmap are released before new ones are made at the current form size.
    ' draw fails, and shows an error, until this has run once.
    If mobj_buffer IsNot Nothing Then mobj_buffer.Dispose()
    If mobj_bitmap IsNot Nothing Then mobj_bitmap.Dispose()
    mobj_bitmap = New Bitmap(form.Width, form.height)
    mobj_buffer = Graphics.FromImage(mobj_bitmap)
  End Sub

  Public Sub addTicker(ByVal aobj_ticker As scrollTicker)
    ' The ticker's data node is registered with the configuration before the ticker joins the
    ' list.
    xml.addDataNode(aobj_ticker.linkedNode)
    List.Add(aobj_ticker)
  End Sub
  Public Sub insertTicker(ByVal aobj_dataNode As XmlNode)
    Dim lobj_scrollTicker As scrollTicker

    lobj_scrollTicker = New scrollTicker(Me, aobj_dataNode, xml.readNodeAttribute(aobj_dataNode, "name"))
    ' raise the "new ticker creation" event to notice the external environment of the operation
    raiseNewTickerCreation(lobj_scrollTicker)
    lobj_scrollTicker.loaded = True
    addTicker(lobj_scrollTicker)
  End Sub

  ''' <summary>property to get a new ScrollTicker instance</summary>
  ''' <param name="astr_code">The ScrollTickerTag, linked to the scrollTicker. Generally, a stock marker.</param>
  ''' <returns>A new ScrollTicker instance</returns>
  Public Function getNewTicker( _
    ByVal astr_name As String, ByVal astr_code As String, _
    ByVal astr_type As String, ByVal astr_currency As String, _
    ByVal astr_value As String, ByVal astr_qty As String, _
    ByVal astr_fontName As String, ByVal astr_color As String, _
    ByVal abln_disabled As Boolean, ByVal abln_loaded As Boolean _
  ) As scrollTicker
    ' This needs at least one scrollTicker in the list, since its data node is the template.
    ' CloneNode(False) copies the element and its attributes but not its child nodes.
    Dim lobj_scrollTicker As New scrollTicker(Me, tickers(-1).linkedNode.CloneNode(False), astr_name)

    Try
      With lobj_scrollTicker
        .loaded = abln_loaded
        .name = astr_name
        .code = astr_code
        .type = astr_type
        .currency = astr_currency
        Try
          ' Text that does not parse in the current culture gives 0 instead of stopping ticker
          ' creation.
          .myValue = Double.Parse(astr_value)
        Catch e As Exception
          .myValue = 0
        End Try
        Try
          .qty = Double.Parse(astr_qty)
        Catch e As Exception
          .qty = 0
        End Try
        .fontName = astr_fontName
        .colorName = astr_color
        .disabled = abln_disabled
      End With
    Catch e As Exception
      ' Any other failure leaves a partly filled ticker, which is still returned. The error text
      ' is prefixed with the ticker name.
      errorMessage = astr_name & ":" & e.Message
    End Try

    Return lobj_scrollTicker
  End Function

  ''' <summary>This function return a ScrollTicker instance of a given stock code.</summary>
  ''' <param name="astr_code">stock code</param>
  ''' <returns>an instance of ScrollTicker</returns>
  Public ReadOnly Property tickers(ByVal Index As Integer) As scrollTicker
    Get
      Dim i As Integer
      i = -1
      ' Index -1 means the first scrollTicker in list order. Any other index is used as given, and
      ' Nothing is returned when that item is a plain message.
      If Index = -1 Then
        For Each li_iterator As Object In Me
          i += 1
          If TypeOf li_iterator Is scrollTicker Then Exit For
        Next
      Else
        i = Index
      End If
      If TypeOf Me.List.Item(i) Is scrollTicker _
      Then Return DirectCast(Me.List.Item(i), scrollTicker) Else Return Nothing
    End Get
  End Property
  ''' <summary>
  ''' When several tickers share a code, the loop does not stop early, so the last match wins. With
  ''' no match the result is Nothing.
  ''' </summary>
  Public ReadOnly Property tickers(ByVal astr_code As String) As scrollTicker
    Get
      Dim li_iterator As Object
      tickers = Nothing
      For Each li_iterator In Me
        If TypeOf li_iterator Is scrollTicker Then
          If astr_code = DirectCast(li_iterator, scrollTicker).code Then
            tickers = DirectCast(li_iterator, scrollTicker)
          End If
        End If
      Next
    End Get
  End Property


  ''' <summary>this function is called by the draw() function. It defines the
  ''' timer tick. It decrease/increase the scroller by the "ScrollSpeed" variable,
  ''' and just avoid, yes, it idles</summary>
  Public Sub scroll()
    ' second by second the ticktack cursor is increased, and so the value of the blinking color
    mint_ticker += 1
    ' The cursor wraps within 0..255 (255 + 1 = 256, and 256 And 255 = 0). The three colour
    ' getters use it to blink in turn: alert is hidden below 86, neutral from 86 to 170, ok above
    ' 170, so each colour disappears for about a third of the cycle.
    mint_ticker = mint_ticker And 255
    ' if mobj_focusedMessage variable is something different by Nothing,
    ' the scroller scrolls 10 times faster than with the only ticker at work
    If mobj_focusedMessage Is Nothing Then mdbl_X += speed Else mdbl_X += (speed * 10)
  End Sub

  ''' <summary>the scroller offset can be moved thanks to the mousewheel</summary>
  Public Sub move(ByVal adbl_xDelta As Single, Optional ByVal abln_changeSpeed As Boolean = False)
    mdbl_X += adbl_xDelta
    ' the "positon" value always moves by the delta; to change the speed value as well, the
    ' scroller must be called with the "abln_changeSpeed" boolean param setted to "True" value
    If abln_changeSpeed Then speed = adbl_xDelta / 8
  End Sub

  Public Sub changeFontSize(ByVal adbl_xDelta As Single)
    Dim lobj_message As Object

    fontSize += CInt(adbl_xDelta)
    ' The form is made twice the font height, so 12 gives 24. The buffer must then be rebuilt,
    ' because its bitmap is sized from the form.
    form.height = fontSize * 2
    ' initialize the buffer
    createBuffer()
    Try
      For Each lobj_message In Me
        If TypeOf lobj_message Is scrollTicker _
        Then DirectCast(lobj_message, scrollTicker).reloadFont() Else DirectCast(lobj_message, scrollMessage).reloadFont()
      Next
      ' total width is the sum of every message width; forcing to 0 means to force a width recalc
      mdbl_totalWidth = 0
      ' Clearing the flag lets draw show the messages again instead of the last error.
      mbln_error = False
    Catch e As Exception
      errorMessage = e.Message
    End Try

  End Sub

  ''' <summary>this is the core function of the library. It draws the background, 
  ''' the foreground content (obj_ticker, messages and errors) and increments X
  ''' to be passed to the class thanks to the main timer`s tick.</summary>
  ''' <param name="aobj_graphics">the given graphics to be drawn</param>
  ''' <param name="aint_lastKnownX">the last known mouse X position</param>
  Public Sub draw(ByVal aobj_graphics As Graphics, ByVal aint_lastKnownX As Integer)
    Dim li_iterator As Integer
    ' the global X location value: tipically, the scroll function increments/decrements
    ' the mdbl_X value to attain the moving effect

    Try
      ' clear the graphics
      mobj_buffer.Clear(form.BackColor)

      ' mdbl_x values ranges between 0 and width
      If hasError Then
        ' only error condition
        Using lobj_brush As New SolidBrush(colorAlert(False))
          mobj_buffer.DrawString( _
           errorMessage, defaultTextFont, _
           lobj_brush, mdbl_X, 5)
        End Using
        ' In error mode the wrap uses the form width instead, so the error text leaves on one side
        ' and comes back from the other edge of the form.
        If mdbl_X < -width Then mdbl_X = form.Width
        If mdbl_X > form.Width Then mdbl_X = -width
      Else

        ' The list is drawn twice per frame. The pass with -1 is shifted left by the total width,
        ' so the strip looks continuous while it wraps. For example, with width 800 and mdbl_X
        ' 100, the first pass starts at -700 and the second at 100.
        For li_iterator = -1 To 0 Step 1
          Dim ldbl_X As Single = 0
          Dim li_message As Object
          Dim lobj_enumerator As IEnumerator = Me.GetEnumerator
          While lobj_enumerator.MoveNext
            ' Each message starts at the global offset, plus the widths of the messages before it,
            ' plus the pass shift.
            Dim ldbl_tmpX As Single = mdbl_X + ldbl_X + (width * li_iterator)
            li_message = lobj_enumerator.Current
            If TypeOf li_message Is scrollTicker Then
              Dim lobj_ticker As scrollTicker
              lobj_ticker = DirectCast(li_message, scrollTicker)
              ' if class "OBJ_MESSAGE" is a ScrollTicker class, the function will draw every messages
              If aint_lastKnownX > ldbl_tmpX - (interSpace / 2) And _
                 aint_lastKnownX < ldbl_tmpX + lobj_ticker.width - (interSpace / 2) _
              Then
                ' if code is the mouse X position, the currently selected message is the current
                mobj_selectedMessage = lobj_ticker
                lobj_ticker.draw(mobj_buffer, ldbl_tmpX, True)
              Else
                lobj_ticker.draw(mobj_buffer, ldbl_tmpX, False)
              End If
              ldbl_X += lobj_ticker.width
            Else
              Dim lobj_scrollMessage As scrollMessage = DirectCast(li_message, scrollMessage)
              ' otherwise, a Scroller_Message : obj_message will be drawn
              If aint_lastKnownX > ldbl_tmpX - (interSpace / 2) And _
                 aint_lastKnownX < ldbl_tmpX + lobj_scrollMessage.width - (interSpace / 2) _
              Then
                ' if code is the mouse X position, the currently selected message is the current
                mobj_selectedMessage = lobj_scrollMessage
                lobj_scrollMessage.draw(mobj_buffer, ldbl_tmpX, True)
              Else
                lobj_scrollMessage.draw(mobj_buffer, ldbl_tmpX, False)
              End If
              ldbl_X += lobj_scrollMessage.width
            End If
          End While
        Next
        ' Normal scrolling keeps mdbl_X within 0..width. Together with the two passes, jumping
        ' from one end to the other leaves no visible jump.
        If mdbl_X < 0 Then mdbl_X = width
        If mdbl_X > width Then mdbl_X = 0
      End If ' HasError If code.EndIf

      Dim lbln_abort As Boolean = False
      ' Handlers get the buffer bitmap before it is copied to the screen. They may draw on it, or
      ' set abort so that nothing is copied at all.
      RaiseEvent drawing(mobj_bitmap, lbln_abort)
      ' if event's "abort" param is true, the form will not 
      ' handle the painting stuff. In this case, the form will allow
      ' plugins to draw their stuff rotting the library own content
      If Not lbln_abort Then aobj_graphics.DrawImageUnscaled(mobj_bitmap, 0, 0)

    Catch ex As InvalidOperationException
      ' this exception appens when the list is deleted in another thread.
    Catch e As Exception
      errorMessage = e.Message
    End Try
  End Sub


  ''' <summary>this function updates every messages by calling the original
  ''' update() function of the libaray. current ticker function, for instance,
  ''' will manage both its syndication, retrieval and parsing callings.</summary>
  Public Sub updateAllMessages()
    ' print an error or not ENTER to start some code
    If hasError Then Exit Sub
    Try
      ' sum of every ticker messages multiplied by the quantity is calculated here
      Dim li_tickersCount As Integer = 0
      Dim ldbl_totalValue As Double = 0
      Dim ldbl_currentTotalValue As Double = 0
      ' for each "message" founded in the global list
      For Each lobj_message As Object In Me
        ' we are enterind in the "number of tickers" function
        If TypeOf lobj_message Is scrollTicker Then
          ' if the current object is a ticker
          li_tickersCount += 1
          ldbl_totalValue += DirectCast(lobj_message, scrollTicker).myValue * DirectCast(lobj_message, scrollTicker).qty
          ldbl_currentTotalValue += DirectCast(lobj_message, scrollTicker).value * DirectCast(lobj_message, scrollTicker).qty
        End If
      Next
      ' after thet, if the object is a ticker, got his global instance
      ' and multiplicates the value with the quantity
      pattern("my_tickers_count") = li_tickersCount.ToString
      pattern("my_total_value") = fnc.getFormattedValue(ldbl_totalValue)
      pattern("my_current_total_value") = fnc.getFormattedValue(ldbl_currentTotalValue)

      For Each lobj_message As Object In Me
        If TypeOf lobj_message Is scrollTicker _
        Then DirectCast(lobj_message, scrollTicker).update() Else DirectCast(lobj_message, scrollMessage).update()
      Next

    Catch ex As InvalidOperationException
      ' this exception appens when the list is deleted in another thread.
    Catch e As Exception
      errorMessage = e.Message
    End Try

  End Sub

  ''' <summary>this function enters the loop to call the syndicateTicker 
  ''' functions for every Scroller_Ticker instance founded inside the 
  ''' Scroller List Collection. Once initialized the enumerator collection to
  ''' call the for next, this function calls the "update; update Scroller_Ticker occurrence</summary>
  Public Sub syndicateAllTickers()
    Dim lobj_message As Object

    ' While an error is shown nothing is downloaded, and neither start nor end is raised.
    If hasError Then Exit Sub
    raiseSyndicationStart()
    Try
      For Each lobj_message In Me
        If TypeOf lobj_message Is scrollTicker Then _
        DirectCast(lobj_message, scrollTicker).syndicate()
      Next
      ' A full round of downloads clears the error, and draw goes back to normal messages. It is
      ' cleared before the update, so an error that the update sets stays shown.
      mbln_error = False
      ' Updates run only after every ticker has downloaded, so the totals cover the new values
      ' together.
      updateAllMessages()
      mustBeReloaded = True
    Catch ex As InvalidOperationException
      ' the collection has been modified during the download phase
    Catch e As Exception
      errorMessage = e.Message
    End Try
    ' The end event is raised even when an exception ended the round.
    raiseSyndicationEnd()
  End Sub

  Public Function readWebValue(ByVal astr_url As String, _
                                Optional ByVal astr_userName As String = "", _
                                Optional ByVal astr_password As String = "") As String
    Dim lobj_webRequest As Net.WebRequest
    Dim lobj_myStreamReader As System.IO.StreamReader
    Dim lobj_Response As Net.WebResponse

    ' Any failure, or an abort from an httpConnection handler, returns an empty string.
    readWebValue = ""
    Try
      lobj_webRequest = getWebRequest(astr_url, astr_userName, astr_password)
      If lobj_webRequest IsNot Nothing Then
        lobj_Response = lobj_webRequest.GetResponse
        ' Closing the response, whatever happens, closes its stream and frees the connection.
        Using lobj_Response
          ' Encoding.Default is the system's ANSI code page, not UTF-8.
          lobj_myStreamReader = New System.IO.StreamReader(lobj_Response.GetResponseStream, System.Text.Encoding.Default)
          readWebValue = lobj_myStreamReader.ReadToEnd
        End Using
        ' Handlers receive the page by reference and may rewrite it before it is returned.
        RaiseEvent httpHtmlResponse(lobj_webRequest, readWebValue)
      End If
    Catch e As Exception
    End Try
  End Function

  Public Function readWebImage(ByVal astr_url As String, _
                                Optional ByVal astr_userName As String = "", _
                                Optional ByVal astr_password As String = "") As Image
    Dim lobj_webRequest As Net.WebRequest
    Dim lobj_Response As Net.WebResponse

    ' Any failure or abort returns Nothing.
    readWebImage = Nothing
    Try
      lobj_webRequest = getWebRequest(astr_url, astr_userName, astr_password)
      If lobj_webRequest IsNot Nothing Then
        lobj_Response = lobj_webRequest.GetResponse
        readWebImage = Image.FromStream(lobj_Response.GetResponseStream)
      End If
    Catch
    End Try
  End Function

  Public Function getWebRequest(ByVal astr_url As String, _
                        Optional ByVal astr_userName As String = "", _
                        Optional ByVal astr_password As String = "") As Net.WebRequest
    Dim lbln_abort As Boolean
    getWebRequest = Net.WebRequest.Create(astr_url)
    lbln_abort = False
    ' The header is sent only when a user name is given. The password may be empty, and
    ' "user:pass" is Base64-encoded as ASCII.
    If astr_userName.Length > 0 Then
      getWebRequest.Headers.Add("Authorization: Basic " + Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(astr_userName & ":" & astr_password)))
    End If
    ' A handler can change the request or set abort. An abort returns Nothing, which both readers
    ' check.
    RaiseEvent httpConnection(getWebRequest, lbln_abort)
    If lbln_abort Then getWebRequest = Nothing
  End Function

  ''' <summary>In the given string all occurrences of {PATTERN} will be replaced
  ''' by the related pattern bounded value in the pattern hashtable</summary>
  ''' <param name="astr_data">string to be processed</param>
  Public Sub replacePatterns(ByRef astr_data As String)
    Dim lstr_patternKey As String

    ' Each key is matched with its braces, as "{key}", case-sensitively. Hashtable key order is
    ' not fixed, so a value that itself contains another "{key}" may or may not be replaced.
    For Each lstr_patternKey In mobj_patterns.Keys
      astr_data = astr_data.Replace("{" & lstr_patternKey & "}", mobj_patterns(lstr_patternKey).ToString)
    Next
  End Sub

End Class
