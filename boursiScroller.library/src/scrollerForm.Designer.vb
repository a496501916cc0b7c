Partial Class scrollerForm
    Inherits HotKeyForm

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not mobj_httpThread Is Nothing Then
            Me.httpThread = False
        End If
        Me.paintThread = False

        Try
            Me.scroller.Dispose()
            mobj_contextMenu.Dispose()
            mobj_timerPaint.Dispose()
            mobj_notifyIconScroller.Dispose()
            Me.HotKeys.Clear()
            mobj_menuItemQuit.Dispose()
            mobj_menuItemOnTop.Dispose()
            mobj_menuItemLockSpeed.Dispose()
            mobj_menuItemLockFontSize.Dispose()
            mobj_menuItemAutoMove.Dispose()
            mobj_menuItemDeleteMessage.Dispose()
        Catch
        End Try

        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(8, 8)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "main"
        Me.ShowInTaskbar = False
    End Sub

End Class
