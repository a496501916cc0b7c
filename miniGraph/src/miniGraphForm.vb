' Draws one ticker's queued values as a smoothed curve over a dotted grid, with the current
' maximum and minimum printed at the right. Point and mark coordinates are computed lazily, on the
' first read of pixels or rectangles, and cached until resetPixels clears them on resize or after
' a syndication round. The Invalidate call then raises the picture box's Paint event, whose
' drawing reads the properties again and recomputes them against the current size and queue.
Option Explicit On 

Imports System.Drawing.Drawing2D

Public Class miniGraphForm

    Private mobj_miniGraph As miniGraph
    Private mobj_ticker As scrollTicker
    Private mobj_pixels As Point() = Nothing
    Private mobj_rects As Rectangle() = Nothing
    Private mdbl_max As Double = 0
    Private mdbl_min As Double = 999999

    Public Sub New(ByVal aobj_miniGraph As miniGraph, ByVal aobj_ticker As scrollTicker)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mobj_miniGraph = aobj_miniGraph
        mobj_ticker = aobj_ticker
    End Sub

    Public ReadOnly Property pixels() As Point()
        Get
            ' resetPixels clears only mobj_pixels, but computePixels refills both arrays, so
            ' reading pixels first keeps the marks in step with the curve.
            If mobj_pixels Is Nothing Then
                computePixels()
            End If
            Return mobj_pixels
        End Get
    End Property
    Public ReadOnly Property rectangles() As Rectangle()
        Get
            If mobj_rects Is Nothing Then
                computePixels()
            End If
            Return mobj_rects
        End Get
    End Property
    Public Sub resetPixels()
        mobj_pixels = Nothing
        PictureBoxCurve.Invalidate()
    End Sub
    Private Sub computePixels()
        Try
            Dim larr_messages() As Object = DirectCast(mobj_ticker.additionalData("miniGraph"), Queue).ToArray()
            ' With fewer than two values, mobj_pixels stays Nothing and drawGraph draws nothing;
            ' the spacing below also divides by Length - 1.
            If larr_messages.Length > 1 Then
                ReDim mobj_pixels(larr_messages.Length - 1)
                ReDim mobj_rects(larr_messages.Length - 1)
                Dim lint_index As Integer = 0
                Dim ldbl_value As Double
                ' The extremes are those of the values held now, so one that left the queue no
                ' longer scales the curve.
                mdbl_max = Convert.ToDouble(larr_messages(0))
                mdbl_min = mdbl_max
                For lint_index = 0 To larr_messages.Length - 1
                    ldbl_value = Convert.ToDouble(larr_messages(lint_index))
                    If ldbl_value > mdbl_max Then mdbl_max = ldbl_value
                    If ldbl_value < mdbl_min Then mdbl_min = ldbl_value
                Next

                For lint_index = 0 To larr_messages.Length - 1
                    ' Points spread evenly over the full width: a width of 200 with five values
                    ' gives X = 0, 50, 100, 150, 200.
                    mobj_pixels(lint_index).X = Convert.ToInt32(PictureBoxCurve.Width / (larr_messages.Length - 1) * lint_index)
                    ' A flat series would divide by zero, so every point is placed at mid-height.
                    If mdbl_max - mdbl_min = 0 Then
                        mobj_pixels(lint_index).Y = Convert.ToInt32(PictureBoxCurve.Height / 2)
                    Else
                        ' Y is inverted so that higher values sit higher: height 100, min 10, max
                        ' 20 and value 15 give 100 - 50 = 50; the maximum lands on 0.
                        mobj_pixels(lint_index).Y = PictureBoxCurve.Height - Convert.ToInt32(PictureBoxCurve.Height / (mdbl_max - mdbl_min) * (Convert.ToDouble(larr_messages(lint_index)) - mdbl_min))
                    End If

                    ' Each mark is a 2 by 2 square starting one pixel above and to the left of its
                    ' point.
                    mobj_rects(lint_index).X = mobj_pixels(lint_index).X - 1
                    mobj_rects(lint_index).Y = mobj_pixels(lint_index).Y - 1
                    mobj_rects(lint_index).Width = 2
                    mobj_rects(lint_index).Height = 2

                Next

            End If
        Finally
        End Try
    End Sub
    Private Sub drawGraph(ByVal g As Graphics)
        Try
            If mobj_ticker Is Nothing Then Exit Sub
            ' This check comes before reading pixels because computePixels needs the queue to
            ' exist.
            If mobj_ticker.additionalData("miniGraph") Is Nothing Then Exit Sub
            If pixels Is Nothing Then Exit Sub
            Dim lpen As New Pen(Color.Gray, 1)
            lpen.DashStyle = DashStyle.Dot
            With g
                .Clear(Color.White)
                Dim i As Integer
                For i = 25 To 75 Step 25
                    .DrawLine(lpen, 0, Convert.ToInt32(PictureBoxCurve.Height * i / 100), PictureBoxCurve.Width, Convert.ToInt32(PictureBoxCurve.Height * i / 100))
                Next
                ' Vertical lines are placed from COUNT, not from the number of values: with COUNT
                ' 60 they fall at each sixth of the width.
                For i = 10 To miniGraph.COUNT Step 10
                    .DrawLine(lpen, Convert.ToInt32(PictureBoxCurve.Width * i / miniGraph.COUNT), 0, Convert.ToInt32(PictureBoxCurve.Width * i / miniGraph.COUNT), PictureBoxCurve.Height)
                Next
                ' The curve is drawn as a dotted gray line with default tension, then again in
                ' blue with tension 0.5, and the marks go on top.
                .DrawCurve(lpen, Me.pixels)
                Using lobj_curvePen As New Pen(Color.Blue, 2), lobj_markPen As New Pen(Color.Black, 2)
                    .DrawCurve(lobj_curvePen, Me.pixels, 0.5F)
                    .DrawRectangles(lobj_markPen, Me.rectangles)
                End Using
                .DrawString(mdbl_max.ToString() & " " & mobj_ticker.currency, Me.Font, Brushes.Red, PictureBoxCurve.Width - 50, 10)
                .DrawString(mdbl_min.ToString() & " " & mobj_ticker.currency, Me.Font, Brushes.Red, PictureBoxCurve.Width - 50, PictureBoxCurve.Height - 30)
            End With
            lpen.Dispose()
        Finally
        End Try
    End Sub
    Private Sub miniGraphForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        PictureBoxCurve.Invalidate()
    End Sub

    Private Sub PictureBoxCurve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxCurve.Paint
        Me.drawGraph(e.Graphics)
    End Sub

    Private Sub miniGraphForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Point coordinates come from the picture box size, so they are recomputed after a resize.
        Me.resetPixels()
    End Sub

    Private Sub miniGraphForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Leaving the plugin's list stops later syndication rounds from resetting this window.
        mobj_miniGraph.deleteForm(Me)
    End Sub
End Class
