''' <summary>
''' Shared declarations: a flags enum of file-mapping access rights and the delegate signatures used
''' for the library's events. Many signatures carry a ByRef Boolean or String, so a handler can hand
''' a changed value back to the code raising the event, such as an abort flag, a retry request or
''' rewritten HTML, pattern or ticker value.
''' </summary>
<Flags()> _
Friend Enum Win32FileMapAccess As Integer
    FILE_MAP_COPY = &H1
    FILE_MAP_WRITE = &H2
    FILE_MAP_READ = &H4
    ''' <summary>
    ''' Combines the standard-rights mask &amp;HF0000 with the low bits 1 through &amp;H10, so it
    ''' includes COPY, WRITE and READ.
    ''' </summary>
    FILE_MAP_ALL_ACCESS = _
                      (&HF0000 Or _
                      &H1 Or _
                      &H2 Or _
                      &H4 Or _
                      &H8 Or _
                      &H10)
End Enum
Public Delegate Sub HotKeyPressedEventHandler(ByVal sender As Object, ByVal e As HotKeyPressedEventArgs)
Public Delegate Sub onClosingEventHandler()
''' <summary>
''' abln_abort is ByRef so a handler can set it and the raiser sees the change; about.onDrawing only
''' reads the bitmap.
''' </summary>
Public Delegate Sub onDrawingEventHandler( _
        ByVal aobj_bitmap As System.Drawing.Bitmap, _
        ByRef abln_abort As Boolean _
    )
Public Delegate Sub onHotKeyEventHandler( _
    ByVal sender As Object, _
    ByVal e As HotKeyPressedEventArgs _
)
Public Delegate Sub onHttpConnectionEventHandler( _
        ByVal aobj_webRequest As System.Net.WebRequest, _
        ByRef abln_abort As Boolean _
    )
Public Delegate Sub onHttpHtmlResponseEventHandler( _
        ByVal aobj_webRequest As System.Net.WebRequest, _
        ByRef astr_html As String _
    )
Public Delegate Sub onMenuPopupEventHandler( _
        ByVal abln_trayIcon As Boolean _
    )
''' <summary>
''' Pattern and value are both ByRef, so a handler may replace either one before the raiser
''' continues.
''' </summary>
Public Delegate Sub onNewPatternChangeEventHandler( _
        ByVal aobj_scrollTicker As scrollTicker, _
        ByRef astr_pattern As String, _
        ByRef astr_value As String _
    )
Public Delegate Sub onNewTickerCreationEventHandler( _
        ByVal aobj_scrollTicker As scrollTicker _
    )
Public Delegate Sub onNewTickerValueEventHandler( _
        ByVal aobj_scrollTicker As scrollTicker, _
        ByRef adbl_value As Double _
    )
Public Delegate Sub onScrollClickEventHandler( _
        ByVal aobj_scrollMessage As scrollMessage _
    )
''' <summary>
''' A double-click handler can set abln_hideScroller to pass a request to hide the scroller back to
''' the raiser.
''' </summary>
Public Delegate Sub onScrollDoubleClickEventHandler( _
        ByVal aobj_scrollMessage As scrollMessage, _
        ByRef abln_hideScroller As Boolean _
    )
Public Delegate Sub onSyndicationEndEventHandler()
Public Delegate Sub onSyndicationStartEventHandler()
Public Delegate Sub onTickerSyndicationEventHandler( _
        ByVal aobj_scrollTicker As scrollTicker, _
        ByRef abln_abort As Boolean _
    )
''' <summary>
''' The handler receives the failing pattern, the HTML fetched and the retry count, and sets
''' abln_retry to report whether another attempt is wanted.
''' </summary>
Public Delegate Sub onTickerSyndicationErrorEventHandler( _
        ByVal aobj_scrollTicker As scrollTicker, _
        ByVal aobj_pattern As syndication.Pattern, _
        ByVal astr_html As String, _
        ByVal aint_retryCount As Integer, _
        ByRef abln_retry As Boolean _
    )
Public Delegate Sub PrintDesktopPressedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
Public Delegate Sub PrintWindowPressedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
