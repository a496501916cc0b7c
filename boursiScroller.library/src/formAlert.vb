''' <summary>
''' An alert window that shows a message label over a stretched splash image, with a close button.
''' On load it shifts itself by a random offset, its window procedure blocks maximizing and lets the
''' user drag it by any point of its surface, and addControl can swap the label for a custom user
''' control.
''' </summary>
Public Class formAlert

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Property caption() As String
        Get
            Return LabelAlert.Text
        End Get
        Set(ByVal Value As String)
            LabelAlert.Text = Value
        End Set
    End Property

    Public Property alertFont() As Font
        Get
            Return LabelAlert.Font
        End Get
        Set(ByVal Value As Font)
            LabelAlert.Font = Value
        End Set
    End Property

    Public Property alertColor() As Color
        Get
            Return LabelAlert.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelAlert.ForeColor = Value
        End Set
    End Property

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub formAlert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ButtonClose.Text = constants.BTN_CLOSE
        Dim lobj_random As New Random()

        ' NextDouble()*100 rounds to 0..100, minus 50 gives an offset of -50..50; e.g. 0.73 gives
        ' 73 - 50 = 23 pixels.
        Me.Left = Me.Left + (Convert.ToInt32((lobj_random.NextDouble() * 100)) - 50)
        Me.Top = Me.Top + (Convert.ToInt32((lobj_random.NextDouble() * 100)) - 50)

        Me.Invalidate()
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Listen for operating system messages
        ' SysCommand message with Maximize from the caption
        If m.Msg = &H112 Then
            Select Case m.WParam.ToInt32()
                Case 61490 ' Maximize command
                    ' Returning before MyBase.WndProc drops the command, so the window keeps its
                    ' size.
                    Return
            End Select
        End If

        'Return window as caption showing to allow moving
        If m.Msg = &H84 Then
            ' The base handler is skipped for hit tests, so the form's own surface behaves as a
            ' title bar and dragging anywhere moves the window.
            m.Result = New IntPtr(2)
        Else
            MyBase.WndProc(m)
        End If
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Try
            ' Any drawing error is swallowed, leaving the background unpainted.
            pevent.Graphics.DrawImage(constants.SPLASH_SCREEN, New Rectangle(0, 0, Me.Width, Me.Height))
        Catch
        End Try
    End Sub
    Public Sub addControl(ByVal aobj_control As System.Windows.Forms.UserControl)
        If Not LabelAlert Is Nothing Then
            LabelAlert.Dispose()
            LabelAlert = Nothing
        End If
        aobj_control.Parent = Me
        aobj_control.Top = 112
        ' Centres horizontally: a 300-wide form and 200-wide control give Left = 50.
        aobj_control.Left = Convert.ToInt32((Me.Width - aobj_control.Width) / 2)
    End Sub
End Class
