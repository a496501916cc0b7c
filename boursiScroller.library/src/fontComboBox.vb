' Owner-drawn drop-down list that shows each font name in its own typeface, with a caller-supplied
' default font as the first entry. Populate must run before any item is measured or drawn, because
' index 0 is rendered with the stored default font. OnMeasureItem sizes each row and records the
' widest name, and OnDropDown later widens the list to fit it.
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Public Class fontComboBox
    Inherits ComboBox

    Private nFont As Font
    ''' <summary>
    ''' Widest measured item width in pixels; it only grows and is read by OnDropDown.
    ''' </summary>
    Private maxWid As Integer = 0
    Private mobj_defaultFont As Font
    Private defSize As Integer = 10
    Public Property FontSize() As Integer
        Get
            Return defSize
        End Get
        Set(ByVal Value As Integer)
            defSize = Value
        End Set
    End Property

    Public Sub New()

        MaxDropDownItems = 20
        IntegralHeight = False
        Sorted = False
        DropDownStyle = ComboBoxStyle.DropDownList
        ' Variable owner drawing makes the control call OnMeasureItem for each item, and Sorted
        ' stays False so the default font remains at index 0.
        DrawMode = DrawMode.OwnerDrawVariable


    End Sub

    Public Sub Populate(ByVal aobj_defaultFont As Font)
        Dim lcl_font As FontFamily
        Me.mobj_defaultFont = aobj_defaultFont
        ' The default font's name goes first and may appear again among the installed families;
        ' only families with a Regular style follow.
        Items.Add(aobj_defaultFont.Name)
        For Each lcl_font In FontFamily.Families
            If lcl_font.IsStyleAvailable(FontStyle.Regular) Then _
               Items.Add(lcl_font.Name)
        Next
        If Items.Count > 0 Then SelectedIndex = 0
    End Sub


    ' measure item height will be called on Font height but not more than 20
    ' the width will be measured for the largest Font string 

    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        If e.Index > -1 Then
            Dim wid As Integer = 0
            Dim fname As String = Items(e.Index).ToString
            Dim tFont As Font
            ' Index 0 reuses the caller's font, so only the temporary fonts created for other
            ' indexes are disposed after measuring.
            If e.Index = 0 Then
                tFont = mobj_defaultFont
            Else
                tFont = New Font(fname, FontSize)
            End If
            Dim gr As Graphics = Me.CreateGraphics
            Dim sf As SizeF = gr.MeasureString(fname, tFont)
            e.ItemHeight = CInt(sf.Height)
            wid = CInt(sf.Width)
            maxWid = Math.Max(maxWid, wid)
            ' Rows follow the font's text height but are capped at 20 pixels, so a name measuring
            ' 26 pixels high gets a 20-pixel row.
            e.ItemHeight = Math.Min(e.ItemHeight, 20)
            gr.Dispose()
            If e.Index <> 0 Then tFont.Dispose()

        End If
        MyBase.OnMeasureItem(e)
    End Sub

    ' owner paint draws the text of the ComboBox item in each relevent Font
    ' the text may be larger than the available box
    ' the saved max width is used to set the DropDownWidth of the combo
    ' max width + margin

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        If (e.Index > -1) Then
            Dim tFontName As String = Items(e.Index).ToString
            Dim thisFont As Font
            If (e.Index = 0) Then
                thisFont = mobj_defaultFont
            Else
                thisFont = New Font(tFontName, defSize)
            End If

            ' A focused item is painted with the system highlight colors, any other item with the
            ' window colors.
            If (CInt(e.State) And CInt(DrawItemState.Focus)) = 0 Then
                e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
                e.Graphics.DrawString(tFontName, thisFont, SystemBrushes.WindowText, e.Bounds.X * 2, e.Bounds.Y)
            Else
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
                e.Graphics.DrawString(tFontName, thisFont, SystemBrushes.HighlightText, e.Bounds.X * 2, e.Bounds.Y)
            End If
            If (e.Index <> 0) Then thisFont.Dispose()
        End If
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        ' Adds a 30-pixel margin, so a widest name of 180 pixels gives a 210-pixel list.
        DropDownWidth = maxWid + 30
        MyBase.OnDropDown(e)
    End Sub

End Class
