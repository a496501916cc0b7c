Partial Public Class about
    Inherits boursiScrollerFormPlugin

    Friend WithEvents LinkLabelWeb As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents PictureBoxScroll As System.Windows.Forms.PictureBox

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        RemoveHandler Me.scroller.drawing, AddressOf onDrawing
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LinkLabelWeb = New System.Windows.Forms.LinkLabel
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.PictureBoxScroll = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'LinkLabelWeb
        '
        Me.LinkLabelWeb.ActiveLinkColor = System.Drawing.Color.Black
        Me.LinkLabelWeb.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabelWeb.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LinkLabelWeb.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LinkLabelWeb.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelWeb.LinkColor = System.Drawing.Color.Black
        Me.LinkLabelWeb.Location = New System.Drawing.Point(0, 80)
        Me.LinkLabelWeb.Name = "LinkLabelWeb"
        Me.LinkLabelWeb.Size = New System.Drawing.Size(376, 24)
        Me.LinkLabelWeb.TabIndex = 0
        Me.LinkLabelWeb.TabStop = True
        Me.LinkLabelWeb.Text = "web"
        Me.LinkLabelWeb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LinkLabelWeb.VisitedLinkColor = System.Drawing.Color.Black
        '
        'LabelTitle
        '
        Me.LabelTitle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelTitle.Location = New System.Drawing.Point(0, 48)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(376, 32)
        Me.LabelTitle.TabIndex = 1
        Me.LabelTitle.Text = "title"
        Me.LabelTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBoxScroll
        '
        Me.PictureBoxScroll.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBoxScroll.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxScroll.Name = "PictureBoxScroll"
        Me.PictureBoxScroll.Size = New System.Drawing.Size(376, 48)
        Me.PictureBoxScroll.TabIndex = 2
        Me.PictureBoxScroll.TabStop = False
        '
        'about
        '
        Me.Controls.Add(Me.PictureBoxScroll)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.LinkLabelWeb)
        Me.Name = "about"
        Me.Size = New System.Drawing.Size(376, 104)
        Me.ResumeLayout(False)

    End Sub

End Class
