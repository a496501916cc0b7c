' Represents one item of the scrolling strip: it keeps a raw name, the displayed name derived from
' it, a color, a font, an optional error text and a cached pixel width, and draws itself at a
' given x on the scroller's form. Setting the name stores it raw and runs update, which copies it
' to the displayed name, passes that to the scroller's replacePatterns and marks the width stale,
' so width remeasures on its next read. The scroller reference must be set before the name,
' because update and mustBeReloaded both use it, and the constructor keeps that order. A font
' built from a non-empty name is created and disposed here, while an empty font name shares the
' scroller's default font.
Imports Microsoft.Win32

Public Class scrollMessage
    Implements IDisposable

    ''' <summary>
    ''' The scroller used for measuring, spacing, colors and the form size; Dispose sets it to
    ''' Nothing.
    ''' </summary>
    Protected WithEvents mobj_scroll As scroller
    Protected mstr_name As String
    Protected mstr_code As String
    Protected mstr_internalName As String
    Protected mobj_color As Color
    Protected mobj_font As Font
    Protected mstr_error As String
    ''' <summary>
    ''' Set whenever a non-Nothing error text is assigned; the ticker subclass checks it to show the
    ''' error instead of its captions.
    ''' </summary>
    Protected mbln_error As Boolean = False
    ''' <summary>
    ''' Cached result of width, valid only while mustBeReloaded is False.
    ''' </summary>
    Protected mdbl_width As Single = 0
    ''' <summary>
    ''' While True, draw fills the message's slot with the neutral highlight color; drawing the
    ''' message as selected clears it.
    ''' </summary>
    Protected mbln_mustBeFlashed As Boolean = False
    ''' <summary>
    ''' Starts True so the first read of width measures the text.
    ''' </summary>
    Private mbln_mustBeReloaded As Boolean = True
    ''' <summary>
    ''' Empty when mobj_font is the scroller's shared default font, non-empty when mobj_font was
    ''' created here and is disposed here.
    ''' </summary>
    Private mstr_fontName As String
    Private mobj_additionalData As New Hashtable

    Public Property errorMessage() As String
        Get
            Return mstr_error
        End Get
        Set(ByVal Value As String)
            ' Any assignment, including Nothing, marks the width stale, because the ticker shows
            ' the error text in place of its captions.
            Me.mustBeReloaded = True
            ' Nothing only lowers the flag; mstr_error keeps the previous text, which the getter
            ' still returns.
            If (Value Is Nothing) Then
                mbln_error = False
            Else
                mstr_error = Value
                mbln_error = True
            End If
        End Set
    End Property
    Public Property mustBeFlashed() As Boolean
        Get
            Return mbln_mustBeFlashed
        End Get
        Set(ByVal Value As Boolean)
            mbln_mustBeFlashed = Value
        End Set
    End Property
    Public Property mustBeReloaded() As Boolean
        Get
            Return mbln_mustBeReloaded
        End Get
        Set(ByVal Value As Boolean)
            mbln_mustBeReloaded = Value
            ' Only True is forwarded to the scroller's mustBeReloaded(False); the False set after
            ' remeasuring in width stays on this message.
            If (Value) Then
                scroll.mustBeReloaded(False) = Value
            End If
        End Set
    End Property
    Public ReadOnly Property scroll() As scroller
        Get
            Return mobj_scroll
        End Get
    End Property
    Public Property name() As String
        Get
            Return mstr_name
        End Get
        Set(ByVal Value As String)
            ' The value is stored as the raw name and the displayed name is rebuilt from it, so
            ' name can read back differently once the scroller's patterns apply.
            Me.unParsedName = Value
        End Set
    End Property
    Public Property code() As String
        Get
            Return mstr_code
        End Get
        Set(ByVal value As String)
            mstr_code = value
        End Set
    End Property
    Public Property unParsedName() As String
        Get
            Return mstr_internalName
        End Get
        Set(ByVal Value As String)
            mstr_internalName = Value
            Me.update()
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return Me.name
    End Function
    Public Property color() As Color
        Get
            Return mobj_color
        End Get
        Set(ByVal Value As Color)
            mobj_color = Value
        End Set
    End Property
    Public Property colorName() As String
        Get
            Return mobj_color.Name
        End Get
        Set(ByVal Value As String)
            Me.color = fnc.parseColor(Value)
        End Set
    End Property
    Public Property fontName() As String
        Get
            Return mstr_fontName
        End Get
        Set(ByVal value As String)
            ' An empty name falls back to the scroller's default font. Either way the size comes
            ' from the scroller.
            ' A font of its own is disposed when replaced; the scroller's default font is shared.
            If (mstr_fontName <> "" AndAlso mobj_font IsNot Nothing) Then mobj_font.Dispose()
            If (value.Length > 0) Then
                mstr_fontName = value
                ' The size is taken from scroll.fontSize when the font is built, so a later size
                ' change needs reloadFont to take effect.
                mobj_font = New Font(value, scroll.fontSize, FontStyle.Regular, GraphicsUnit.Point)
            Else
                mstr_fontName = ""
                mobj_font = scroll.defaultTextFont
            End If
        End Set
    End Property
    ''' <summary>
    ''' The width is the measured displayed name plus scroll.interSpace; e.g. text measuring 80 with
    ''' interSpace 20 gives 100, cached until mustBeReloaded is set again.
    ''' </summary>
    Public ReadOnly Property width() As Single
        Get
            If (Me.mustBeReloaded) Then
                mdbl_width = scroll.measureString(Me.name, mobj_font)
                mdbl_width += scroll.interSpace
                Me.mustBeReloaded = False
            End If
            Return mdbl_width
        End Get
    End Property
    Public ReadOnly Property font() As Font
        Get
            Return mobj_font
        End Get
    End Property
    Default Public Property additionalData(ByVal astr_key As String) As Object
        Get
            ' Returns Nothing for an unknown key or any lookup error.
            Try
                Return mobj_additionalData.Item(astr_key)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Object)
            Try
                ' Hashtable.Add throws on an existing key and the empty Catch swallows it, so the
                ' first value stored under a key is kept.
                mobj_additionalData.Add(astr_key, Value)
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The scroller is assigned first because setting the name runs update, which calls into the
    ''' scroller.
    ''' </summary>
    Public Sub New(ByVal aobj_scroll As scroller, ByVal astr_name As String)
        mobj_scroll = aobj_scroll
        Me.name = astr_name
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If (mstr_fontName <> "" AndAlso mobj_font IsNot Nothing) Then mobj_font.Dispose()
        mobj_scroll = Nothing
    End Sub
    Public Sub reloadFont()
        ' Reassigning the same name disposes an own font and rebuilds it at the current fontSize;
        ' the setter does not mark the width stale, so the next line does.
        Me.fontName = Me.fontName
        Me.mustBeReloaded = True
    End Sub
    ''' <summary>
    ''' Draws top and bottom lines over the slot, which starts half a gap left of x; e.g. x 100,
    ''' width 100, interSpace 20 spans 90 to 190, where draw places the separator.
    ''' </summary>
    Public Sub drawSelectBorder(ByVal aobj_graphics As Graphics, ByVal adbl_x As Single)
        ' redall acolorNeutral al element que es seleccionat
        Using lobj_pen As New Pen(scroll.colorNeutral(False))
            aobj_graphics.DrawLine(lobj_pen, adbl_x - (scroll.interSpace / 2), 0, adbl_x + Me.width - (scroll.interSpace / 2), 0)
            aobj_graphics.DrawLine(lobj_pen, adbl_x - (scroll.interSpace / 2), scroll.form.height - 1, adbl_x + Me.width - (scroll.interSpace / 2), scroll.form.height - 1)
        End Using
    End Sub
    Public Sub draw(ByVal aobj_graphics As Graphics, ByVal adbl_x As Single, Optional ByVal abln_selected As Boolean = False)
        '#
        ' selecció de la posició x(esquerra) en la que s'inicia el dibuix del missatge tal i com es rep
        ' si el missatge es visible
        If (adbl_x + Me.width > 0 And adbl_x < scroll.form.Width) Then
            If (Me Is scroll.focusedMessage AndAlso scroll.direction = Direction.E_NONE) Then
                ' com que no es el seleccionat, ens l'hem trobat per aqui per dibuixar-lo, i cal desactivar-ho
                ' forçosament el missatge seleccionat, perque en la posició inicial el missatge fou
                scroll.focusedMessage = Nothing
            End If
            ' dibuixem la seleccio
            If (abln_selected) Then
                Me.drawSelectBorder(aobj_graphics, adbl_x)
                mbln_mustBeFlashed = False
            End If
            '#
            ' ens serveix per canviar el fons quan es crea un missatge Hi ha alguna cosa desapareguda en les pantalles
            If (mbln_mustBeFlashed) Then
                Using lobj_brush As New SolidBrush(scroll.colorNeutral(True))
                    aobj_graphics.FillRectangle(lobj_brush, adbl_x - (scroll.interSpace / 2), 0, Me.width, scroll.form.height)
                End Using
            End If
            '#
            ' dibuixem el missatge
            Using lobj_brush As New SolidBrush(Me.color)
                aobj_graphics.DrawString(Me.name, Me.font, lobj_brush, adbl_x, constants.OFFSETY_TEXT)
            End Using
            ' Width includes interSpace, so the separator below lands in the middle of the
            ' trailing gap.
            adbl_x += Me.width
            ' dibuixem una linea
            Dim ldbl_lineX As Single = adbl_x - (scroll.interSpace / 2)
            Using lobj_pen As New Pen(scroll.colorNeutral(False), 2)
                aobj_graphics.DrawLine(lobj_pen, ldbl_lineX, 0, ldbl_lineX, scroll.form.height)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' The displayed name always restarts from the raw name before the scroller's patterns are
    ''' applied, and the width is then marked stale.
    ''' </summary>
    Public Sub update()
        mstr_name = mstr_internalName
        scroll.replacePatterns(mstr_name)
        Me.mustBeReloaded = True
    End Sub
End Class
