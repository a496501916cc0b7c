''' <summary>
''' About dialog hosted by the scroller, showing the title and web link taken from constants. The
''' constructor subscribes to the scroller's drawing event, so each bitmap the scroller raises is
''' copied at one-third size into a preview picture box.
''' </summary>
Public Class about
    Inherits boursiScrollerFormPlugin

    Public Sub New( _
            ByVal aobj_scroller As scroller _
        )
        MyBase.New(aobj_scroller)
        Me.InitializeComponent()
        ' The preview is a third of the scroller form's size so that the one-third-scaled frame
        ' from onDrawing fills it; it is then centred horizontally.
        Me.PictureBoxScroll.Width = aobj_scroller.form.Width \ 3
        Me.PictureBoxScroll.Height = aobj_scroller.form.height \ 3
        Me.PictureBoxScroll.Left = (Me.Width - Me.PictureBoxScroll.Width) \ 2
        AddHandler Me.scroller.drawing, AddressOf onDrawing
    End Sub

    Private Sub about_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LinkLabelWeb.Text = constants.WEB
        Me.LabelTitle.Text = constants.TITLE
    End Sub

    Private Sub LinkLabelWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelWeb.LinkClicked
        System.Diagnostics.Process.Start(constants.WEB)
    End Sub

    Private Sub onDrawing( _
            ByVal aobj_bitmap As System.Drawing.Bitmap, ByRef abln_abort As Boolean _
        )
        ' Any exception while painting is swallowed here so it does not propagate to whoever
        ' raised the drawing event.
        Try
            Dim lobj_graphics As System.Drawing.Graphics
            lobj_graphics = Me.PictureBoxScroll.CreateGraphics
            ' Integer division scales the frame to a third, e.g. 900x60 becomes 300x20, drawn from
            ' the box's top-left corner.
            lobj_graphics.DrawImage(aobj_bitmap, 0, 0, aobj_bitmap.Width \ 3, aobj_bitmap.Height \ 3)
            lobj_graphics.Dispose()
            lobj_graphics = Nothing
        Catch
        End Try
    End Sub

End Class
