Imports boursiScroller.library

Partial Public Class main
    Inherits scrollerForm

#Region "Designer"
    Private Sub InitializeComponent()
        '
        'main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1280, 24)
        height = 24
        Me.Name = "main"
        Me.TopMost = True
        visible = True

    End Sub
#End Region

End Class
