' Builds a stock ticker on top of the base message: its settings come from the attributes of a
' linked XML node, and each setter writes the new value back to that node and into a pattern
' table. syndicate downloads the page at the syndication's URL, matches each search pattern's
' regular expression against it and stores the first captured group under that pattern's name.
' update then turns the patterns into the value, the displayed name and one caption per display
' mask. width and draw lay the captions out left to right, optionally after an up, down or stable
' image chosen from a pattern's sign. type must be set before init runs, because init sizes the
' pattern and caption tables from the syndication that type selects.
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class scrollTicker

    Inherits scrollMessage

    ''' <summary>
    ''' Reference value read from the node's "value" attribute; variation and gain are measured
    ''' against it.
    ''' </summary>
    Private mdbl_myValue As Double
    ''' <summary>
    ''' Latest value, parsed from the "value" pattern in update.
    ''' </summary>
    Private mdbl_value As Double
    Private mdbl_variation As Double
    Private mdbl_gain As Double
    Private mstr_currency As String
    Private mdbl_qty As Double
    Private mstr_type As String
    ''' <summary>
    ''' Selected by type; supplies the URL, credentials, search patterns and display masks.
    ''' </summary>
    Private mobj_syndication As syndication
    Private mobj_captions As New Specialized.StringCollection()
    ''' <summary>
    ''' Measured caption widths, filled by width and read by draw through textWidth.
    ''' </summary>
    Private marr_captionWidths() As Single
    Private mbln_disabled As Boolean = True
    ''' <summary>
    ''' Menu entry offering to show this ticker again; it is set only while the ticker is disabled.
    ''' </summary>
    Private mobj_menu As MenuItem = Nothing
    Private mbln_loaded As Boolean = False
    ''' <summary>
    ''' Stays False until syndicate has fetched once; until then draw shows the loading text.
    ''' </summary>
    Private mbln_syndicatedAtLeastOne As Boolean = False
    ''' <summary>
    ''' Placeholder values keyed by name: each search pattern name, seeded with "0" by init, plus
    ''' the keys set by the setters below. update substitutes each one where the text holds {key}.
    ''' </summary>
    Private mobj_patterns As New Hashtable
    Private mobj_linkedNode As XmlNode

    ''' <summary>
    ''' The getter returns Nothing for a key that is not in the table. The setter raises the
    ''' scroller's pattern-change event only for a new key or changed text, and never when
    ''' abln_noEvent is True.
    ''' </summary>
    Default Public Property pattern(ByVal astr_name As String, Optional ByVal abln_noEvent As Boolean = False) As String
        Get
            If (mobj_patterns(astr_name) IsNot Nothing) Then
                Return mobj_patterns(astr_name).ToString
            End If
        End Get
        Set(ByVal value As String)
            If (mobj_patterns(astr_name) IsNot Nothing) Then
                If (mobj_patterns(astr_name).ToString <> value) Then
                    mobj_patterns(astr_name) = value
                    If (Not abln_noEvent) Then
                        scroll.raisePatternChange(Me, astr_name, value)
                    End If
                End If
            Else
                mobj_patterns.Add(astr_name, value)
                If (Not abln_noEvent) Then
                    scroll.raisePatternChange(Me, astr_name, value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the named attribute through the scroller's XML helper, with a default; with no linked
    ''' node, reading returns Nothing and writing does nothing.
    ''' </summary>
    Public Property xmlValue(ByVal astr_name As String, Optional ByVal astr_defaultValue As String = Nothing) As String
        Get
            Dim lobj_node As XmlNode = Me.linkedNode()
            If (lobj_node IsNot Nothing) Then
                Return scroll.xml.readNodeAttribute(lobj_node, astr_name, astr_defaultValue)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            Dim lobj_node As XmlNode = Me.linkedNode()
            If (lobj_node IsNot Nothing) Then
                ' The attribute must already exist on the node, since Attributes(name) gives
                ' Nothing for a missing one.
                lobj_node.Attributes(astr_name).InnerText = Value
                scroll.form.saveIsAllowed = True
            End If
        End Set
    End Property

    Public ReadOnly Property linkedNode() As XmlNode
        Get
            Return mobj_linkedNode
        End Get
    End Property
    Public Property loaded() As Boolean
        Get
            Return mbln_loaded
        End Get
        Set(ByVal Value As Boolean)
            mbln_loaded = Value
        End Set
    End Property
    ''' <summary>
    ''' True clears the error flag and puts this ticker in the scroller's single
    ''' messageToBeSyndicated slot; False empties that slot whichever ticker it holds.
    ''' </summary>
    Public WriteOnly Property mustBeSyndicated() As Boolean
        Set(ByVal value As Boolean)
            If (value) Then
                Me.errorMessage = Nothing
                scroll.messageToBeSyndicated = Me
            Else
                scroll.messageToBeSyndicated = Nothing
            End If
        End Set
    End Property
    Public Property disabled() As Boolean
        Get
            Return mbln_disabled
        End Get
        Set(ByVal Value As Boolean)
            ' Stored through Boolean.ToString as "True" or "False", the exact text the constructor
            ' compares against.
            Me.xmlValue("disabled") = Value.ToString()
            mbln_disabled = Value
            If (Value) Then
                ' Each True assignment adds a new menu item labelled with the current name;
                ' clicking it runs MenuItemShow_Click.
                mobj_menu = New MenuItem(String.Format(constants.MENU_SHOW, Me.name), AddressOf Me.MenuItemShow_Click)
                scroll.form.addDisabledValueMenu(mobj_menu)
            Else
                If (mobj_menu IsNot Nothing) Then
                    scroll.form.removeDisabledValueMenu(mobj_menu)
                End If
                mobj_menu = Nothing
            End If
            ' Disabled tickers measure as 0, so the width is marked stale either way.
            mustBeReloaded = True
        End Set
    End Property


    Public Property value() As Double
        Get
            Return mdbl_value
        End Get
        Set(ByVal Value As Double)
            ' Variation is the percent change from myValue and gain the profit on qty; e.g.
            ' myValue 50, value 55 and qty 20 give variation 10 and gain 100. A myValue of 0 makes
            ' the Double division give Infinity or NaN.
            If (mdbl_value <> Value) Then
                mdbl_value = Value
                mdbl_variation = ((mdbl_value - mdbl_myValue) * 100) / mdbl_myValue
                mdbl_gain = (mdbl_qty * mdbl_value) - (mdbl_qty * mdbl_myValue)
                scroll.raiseNewTickerValue(Me, mdbl_value)
            End If
            ' These patterns are refreshed on every assignment, but the pattern setter raises its
            ' event only when the text differs.
            Me.pattern("my_variation") = Me.variation
            Me.pattern("my_gain") = Me.gain
        End Set
    End Property
    Public Property myValue() As Double
        Get
            Return mdbl_myValue
        End Get
        Set(ByVal Value As Double)
            ' Variation and gain are not recomputed here; they follow the new reference only at
            ' the next assignment of a different value.
            Me.xmlValue("value") = value.ToString
            mdbl_myValue = Value
            Me.pattern("my_value") = mdbl_myValue.ToString
        End Set
    End Property
    Public Property qty() As Double
        Get
            Return mdbl_qty
        End Get
        Set(ByVal Value As Double)
            Me.xmlValue("qty") = value.ToString
            mdbl_qty = Value
            Me.pattern("my_qty") = mdbl_qty.ToString
        End Set
    End Property
    Public ReadOnly Property variation() As String
        Get
            Return fnc.getFormattedValue(mdbl_variation)
        End Get
    End Property
    Public ReadOnly Property gain() As String
        Get
            Return fnc.getFormattedValue(mdbl_gain)
        End Get
    End Property
    ''' <summary>
    ''' Overloads shadows the base name, so base code calling Me.name gets the base version, which
    ''' writes neither the attribute nor the pattern.
    ''' </summary>
    Public Overloads Property name() As String
        Get
            Return MyBase.name
        End Get
        Set(ByVal Value As String)
            MyBase.name = Value
            Me.xmlValue("name") = Value
            Me.pattern("name") = Value
        End Set
    End Property
    ''' <summary>
    ''' Used as a format string, with {0} the name and {1} the code, when fetching.
    ''' </summary>
    Public ReadOnly Property url() As String
        Get
            Return mobj_syndication.url
        End Get
    End Property
    Public Property currency() As String
        Get
            Return mstr_currency
        End Get
        Set(ByVal Value As String)
            Me.xmlValue("currency") = Value
            mstr_currency = Value
            Me.pattern("currency") = mstr_currency
        End Set
    End Property
    Public Property type() As String
        Get
            Return mstr_type
        End Get
        Set(ByVal Value As String)
            Me.xmlValue("type") = Value
            ' The syndication is looked up here, so type must be set before init, width, draw or
            ' syndicate, which all use it.
            mobj_syndication = scroll.xml.syndications(Value)
            mstr_type = Value
            Me.pattern("type") = mstr_type
        End Set
    End Property

    Public Overloads Property code() As String
        Get
            Return MyBase.code
        End Get
        Set(ByVal value As String)
            Me.xmlValue("code") = value
            Me.pattern("code") = value
            MyBase.code = value
        End Set
    End Property

    ''' <summary>
    ''' Picks one mask's color: mask color text that parses to a color is used as is; other
    ''' non-empty text names a pattern whose sign picks the alert, ok or neutral color; an empty
    ''' mask color gives the ticker's own color. A pattern that fails to convert to a number ends in
    ''' the Catch, which also returns the ticker's own color.
    ''' </summary>
    Public ReadOnly Property color(ByVal aint_index As Integer) As System.Drawing.Color
        Get
            Dim lstr_pattern As String = mobj_syndication.displayMask(aint_index).color
            If (lstr_pattern.Length > 0) Then
                Try
                    Dim lobj_color As Drawing.Color = fnc.parseColor(lstr_pattern)
                    If (lobj_color.ToString <> Drawing.Color.Empty.ToString) Then
                        Return lobj_color
                    End If

                    ' e.g. a pattern holding -2 gives colorAlert, 3 gives colorOk and 0 gives
                    ' colorNeutral, each with the mask's blinking flag passed on.
                    Dim ldbl_value As Double = mobj_patterns(lstr_pattern)
                    If (ldbl_value < 0) Then
                        Return scroll.colorAlert(mobj_syndication.displayMask(aint_index).blinking)
                    End If
                    If (ldbl_value > 0) Then
                        Return scroll.colorOk(mobj_syndication.displayMask(aint_index).blinking)
                    End If
                    If (ldbl_value = 0) Then
                        Return scroll.colorNeutral(mobj_syndication.displayMask(aint_index).blinking)
                    End If
                Catch ex As Exception
                    Return mobj_color
                End Try
            Else
                ' A blinking mask without a color is drawn in the form's background color while
                ' timeTicker is strictly between 85 and 171, so that text disappears for that
                ' stretch.
                If (mobj_syndication.displayMask(aint_index).blinking And scroll.timeTicker > 85 And scroll.timeTicker < 171) Then
                    Return scroll.form.BackColor
                End If
                Return mobj_color
            End If
        End Get
    End Property
    Public WriteOnly Property color() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            MyBase.color = Value
        End Set
    End Property
    Public Overloads Property colorName() As String
        Get
            Return MyBase.colorName
        End Get
        Set(ByVal Value As String)
            MyBase.colorName = Value
            Me.xmlValue("color") = Value
        End Set
    End Property
    Public Overloads Property fontName() As String
        Get
            Return MyBase.fontName
        End Get
        Set(ByVal Value As String)
            Me.xmlValue("font") = Value
            MyBase.fontName = Value
        End Set
    End Property
    Public ReadOnly Property maskCount() As Integer
        Get
            Return mobj_syndication.maskCount
        End Get
    End Property
    Public ReadOnly Property patternCount() As Integer
        Get
            Return mobj_syndication.patternCount
        End Get
    End Property

    ''' <summary>
    ''' Only current after width has remeasured; indexes run from 0 to maskCount - 1.
    ''' </summary>
    Public ReadOnly Property textWidth(ByVal aint_index As Integer) As Single
        Get
            Return marr_captionWidths(aint_index)
        End Get
    End Property
    ''' <summary>
    ''' Disabled tickers take no space. Otherwise the width is the caption widths plus interSpace,
    ''' plus form height and fontSize when an image is shown; e.g. captions 40 and 60, interSpace
    ''' 20, height 16 and fontSize 10 give 146.
    ''' </summary>
    Public Overloads ReadOnly Property width() As Single
        Get
            If (Me.disabled) Then
                Return 0
            End If
            If (Me.mustBeReloaded) Then
                mdbl_width = 0
                For lint_index As Integer = 0 To mobj_syndication.maskCount - 1
                    ' Measured with this message's font, so a font change needs the width marked
                    ' stale, as reloadFont does.
                    marr_captionWidths(lint_index) = scroll.measureString(Me.caption(lint_index), mobj_font)
                    mdbl_width += marr_captionWidths(lint_index)
                Next
                mdbl_width += scroll.interSpace
                If (scroll.showVariationImages.Length > 0) Then
                    mdbl_width += scroll.form.height + scroll.fontSize
                End If
                Me.mustBeReloaded = False
            End If
            Return mdbl_width
        End Get
    End Property

    ''' <summary>
    ''' While an error is set, the error text takes the first caption's place and the other captions
    ''' are empty, so width and draw follow the error text.
    ''' </summary>
    Public ReadOnly Property caption(ByVal aint_index As Integer) As String
        Get
            If (mbln_error) Then
                If (aint_index = 0) Then
                    Return mstr_error
                Else
                    Return ""
                End If
            Else
                Return mobj_captions.Item(aint_index)
            End If
        End Get
    End Property

    Public Sub New(ByVal aobj_scroll As scroller, ByVal aobj_linkedNode As XmlNode, ByVal astr_name As String)
        MyBase.new(aobj_scroll, astr_name)
        '#
        ' iniciacio de les propietats i valors
        Me.name = astr_name
        mobj_linkedNode = aobj_linkedNode
        mobj_scroll = aobj_scroll
        '#
        ' assignacio dels valors amb valors de l'xml
        Me.code = scroll.xml.readNodeAttribute(Me.linkedNode, "code", "")
        ' Double.ToString and Double.Parse both use the current culture, so a value written by
        ' this class reads back; non-numeric text throws out of the constructor.
        Me.myValue = Double.Parse(scroll.xml.readNodeAttribute(Me.linkedNode, "value", "0"))
        ' Parsed as a Double, as qty stores it, so a fractional quantity loads again.
        Me.qty = Double.Parse(scroll.xml.readNodeAttribute(Me.linkedNode, "qty", "0"))
        Me.currency = scroll.xml.readNodeAttribute(Me.linkedNode, "currency", "")
        ' Defaults to "action"; the syndication it selects must exist before init runs below.
        Me.type = scroll.xml.readNodeAttribute(Me.linkedNode, "type", "action")
        mdbl_variation = 0 ' s'actualitzara mes tard
        Me.fontName = scroll.xml.readNodeAttribute(Me.linkedNode, "font", "")
        Me.colorName = scroll.xml.readNodeAttribute(Me.linkedNode, "color", "red")
        ' Only the exact text "True" disables the ticker.
        Me.disabled = scroll.xml.readNodeAttribute(Me.linkedNode, "disabled", "False").Equals("True")
        init()
    End Sub
    Private Sub init()
        ' Each search pattern name is seeded with "0", so colors and the variation image read
        ' neutral or stable before the first fetch. Hashtable.Add throws if a search pattern name
        ' is already a key, including keys set by the setters above.
        For lint_index As Integer = 0 To Me.patternCount - 1
            mobj_patterns.Add(mobj_syndication.searchPattern(lint_index).name, "0")
        Next
        For lint_index As Integer = 0 To Me.maskCount - 1
            mobj_captions.Add("")
        Next
        ' ReDim takes an upper bound, so the array holds maskCount + 1 entries, of which indexes 0
        ' to maskCount - 1 are used.
        ReDim marr_captionWidths(Me.maskCount)
    End Sub
    Public Sub Dispose()
        ' Removing the ticker also removes its stored settings from the XML, and its show entry.
        scroll.xml.deleteDataNode(Me.linkedNode)
        If (mobj_menu IsNot Nothing) Then
            scroll.form.removeDisabledValueMenu(mobj_menu)
        End If
        mobj_captions = Nothing
        ' The base Dispose runs last because it clears the scroller reference that the removals
        ' above use.
        MyBase.Dispose()
    End Sub
    Private Sub MenuItemShow_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Re-enabling removes this menu item and writes the attribute before the ticker takes
        ' focus.
        Me.disabled = False
        scroll.focusedMessage = Me
    End Sub
    Public Overloads Sub draw(ByVal aobj_graphics As System.Drawing.Graphics, ByVal adbl_x As Single, Optional ByVal abln_selected As Boolean = False)
        If (Me.disabled) Then
            Return
        End If
        If (Not mbln_syndicatedAtLeastOne) Then
            ' Each call reassigns the error text, which marks the width stale, so the width is
            ' remeasured on every draw until the first fetch.
            Me.errorMessage = String.Format(constants.MSG_LOADING, Me.name)
        End If
        If (adbl_x + Me.width > 0 And adbl_x < scroll.form.Width) Then
            ' The starting x is kept for the selection border, because adbl_x advances as each
            ' part is drawn.
            Dim ldbl_x As Single = adbl_x
            ' Unlike the base draw, focus is cleared whenever this ticker is drawn, whatever the
            ' scroll direction.
            If (Me Is scroll.focusedMessage) Then
                scroll.focusedMessage = Nothing
            End If
            If (mbln_mustBeFlashed) Then
                Using lobj_brush As New SolidBrush(scroll.colorNeutral(True))
                    aobj_graphics.FillRectangle(lobj_brush, adbl_x - (scroll.interSpace / 2), 0, Me.width, scroll.form.height)
                End Using
            End If
            If (scroll.showVariationImages.Length > 0) Then
                Try
                    ' The image follows the sign of the pattern named by showVariationImages. A
                    ' value that does not convert skips the image but keeps its space, as width does.
                    Dim ldbl_value As Double = Convert.ToDouble(mobj_patterns(scroll.showVariationImages))
                    If (ldbl_value = 0) Then
                        aobj_graphics.DrawImage(constants.STABLE_IMG, New Rectangle(Convert.ToInt32(adbl_x), 0, scroll.form.height, scroll.form.height))
                    ElseIf (ldbl_value > 0) Then
                        aobj_graphics.DrawImage(constants.UP_IMG, New Rectangle(Convert.ToInt32(adbl_x), 0, scroll.form.height, scroll.form.height))
                    ElseIf (ldbl_value < 0) Then
                        aobj_graphics.DrawImage(constants.DOWN_IMG, New Rectangle(Convert.ToInt32(adbl_x), 0, scroll.form.height, scroll.form.height))
                    End If
                Catch
                End Try
                ' The image's square plus fontSize is skipped even when no image was drawn,
                ' matching width.
                adbl_x += scroll.form.height + scroll.fontSize
            End If
            For lint_index As Integer = 0 To Me.maskCount - 1
                Using lobj_brush As New SolidBrush(Me.color(lint_index))
                    aobj_graphics.DrawString(Me.caption(lint_index), Me.font, lobj_brush, adbl_x, constants.OFFSETY_TEXT)
                End Using
                adbl_x += Me.textWidth(lint_index)
            Next
            ' e.g. x 0, no image, captions 40 and 60, interSpace 20: the separator sits at 110,
            ' the middle of the gap width adds, where the selection border also ends.
            Dim ldbl_lineX As Single = adbl_x + (scroll.interSpace / 2)
            Using lobj_pen As New Pen(scroll.colorNeutral(False), 2)
                aobj_graphics.DrawLine(lobj_pen, ldbl_lineX, 0, ldbl_lineX, scroll.form.height)
            End Using
            If (abln_selected) Then
                Me.drawSelectBorder(aobj_graphics, ldbl_x)
                mbln_mustBeFlashed = False
            End If
        End If
    End Sub
    Public Overloads Sub update()
        '#
        ' demanem al publicador de dades (syndication) la fabricacio del texte per ensenyar
        ' el response es una cadena construida amb informacio syndicada mes la plantilla de visualitzacio
        Dim lint_index As Integer
        Dim lstr_response As String = ""
        ' calcular el text
        ' els valors sense syndicacio sino del millorist proper al canvi
        Try
            ' The value is set first so the my_variation and my_gain patterns are current before
            ' substitution; a "value" pattern that does not parse keeps the previous value.
            If (mobj_patterns("value") IsNot Nothing) Then
                Me.value = Double.Parse(mobj_patterns("value").ToString)
            End If
        Catch
        End Try
        ' The base update resets the displayed name from the raw name before placeholders are
        ' filled.
        MyBase.update()
        ' convertir tots els camps (syndicats) en valor, nomes composicions, ja que el resultat ha de servir de patró mes tard
        Dim lstr_compositedName As String = name
        For Each lstr_field As String In mobj_patterns.Keys
            ' e.g. "{code} {currency}" with code ABC and currency EUR becomes "ABC EUR".
            lstr_compositedName = lstr_compositedName.Replace("{" & lstr_field & "}", mobj_patterns(lstr_field).ToString)
        Next
        ' assignem el nom composat
        name = lstr_compositedName
        '#
        ' convertim patterns en valors
        For lint_index = 0 To Me.maskCount - 1
            Try
                ' A failing mask keeps its previous caption and sets an error text naming the mask
                ' index; the remaining masks are still processed.
                lstr_response = mobj_syndication.displayMask(lint_index).mask
                ' convertir tots els camps en valor
                For Each lstr_field As String In mobj_patterns.Keys
                    lstr_response = lstr_response.Replace("{" & lstr_field & "}", mobj_patterns(lstr_field).ToString)
                Next
                mobj_captions(lint_index) = lstr_response
            Catch ex As Exception
                ' cal dir quin camp és erroni. en la iteracio.
                Me.errorMessage = String.Format(constants.ERROR_MASK, Me.name, lint_index, mobj_syndication.name)
            End Try
        Next
    End Sub
    Public Overloads Sub syndicate()
        Try
            Dim lstr_response As String
            Dim lbln_retry As Boolean
            Dim lint_retryTimes As Integer
            Dim lobj_match As Match
            Dim lobj_regex As Regex
            Dim lstr_matchedValue As String

            ' si cap syndicacio ha retornat dades, cal intentar-ho de nou passat un temps.
            Dim lbln_canceled As Boolean = False
            scroll.raiseTickerSyndication(Me, lbln_canceled)
            ' When lbln_canceled comes back True nothing is fetched, but the slot is still cleared
            ' and update still runs.
            If Not lbln_canceled Then
                ' The URL is formatted with the name and code and fetched with the syndication's
                ' credentials; an exception here goes to the outer Catch, which skips clearing the
                ' slot and update.
                lstr_response = scroll.readWebValue(String.Format(Me.url, Me.name, Me.code), mobj_syndication.username, mobj_syndication.password)
                ' Set once the first fetch returns, so the loading text stops even when patterns
                ' later fail.
                mbln_syndicatedAtLeastOne = True
                For lint_index As Integer = 0 To Me.patternCount - 1
                    lbln_retry = False
                    lint_retryTimes = 0
                    ' Each pass tries one pattern; on no match the syndication-error handler gets
                    ' the response and attempt count and may set lbln_retry, which refetches the
                    ' whole page and tries the same pattern again.
                    Do
                        If (lbln_retry) Then
                            lstr_response = scroll.readWebValue(String.Format(Me.url, Me.name, Me.code), mobj_syndication.username, mobj_syndication.password)
                        End If
                        lbln_retry = False
                        ' The regex is built outside the inner Try, so an invalid pattern ends the
                        ' whole syndication in the outer Catch.
                        lobj_regex = New Regex(mobj_syndication.searchPattern(lint_index).pattern, RegexOptions.Multiline Or RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
                        lobj_match = lobj_regex.Match(lstr_response)
                        If (lobj_match.Success) Then
                            Try
                                lstr_matchedValue = System.Web.HttpUtility.HtmlDecode(lobj_match.Groups(1).Value)
                                Me.pattern(mobj_syndication.searchPattern(lint_index).name) = lstr_matchedValue
                                ' Each pattern clears or sets the error state in turn, so after
                                ' the loop it reflects the last pattern processed.
                                Me.errorMessage = Nothing
                            Catch ex As Exception
                                ' Errors from the pattern setter report the inner exception's
                                ' message when there is one.
                                If (ex.InnerException Is Nothing) Then
                                    Me.errorMessage = String.Format(constants.ERROR_PATTERN, Me.name, ex.Message)
                                Else
                                    Me.errorMessage = String.Format(constants.ERROR_PATTERN, Me.name, ex.InnerException.Message)
                                End If
                            End Try
                        Else
                            Me.errorMessage = String.Format(constants.ERROR_PATTERN, Me.name, "")
                            scroll.raiseTickerSyndicationError(Me, mobj_syndication.searchPattern(lint_index), lstr_response, lint_retryTimes, lbln_retry)
                        End If
                        lint_retryTimes += 1
                    Loop While lbln_retry
                Next
            End If

            ' The slot is cleared, then update rebuilds the value, name and captions from the new
            ' patterns.
            Me.mustBeSyndicated = False
            Me.update()
        Catch ex As Exception
            Me.errorMessage = String.Format(constants.ERROR_PATTERN, Me.name, ex.Message)
        End Try
    End Sub
End Class
