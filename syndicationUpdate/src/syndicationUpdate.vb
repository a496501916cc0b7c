' Scroller plugin that repairs a failing syndication from a correction document, then asks the
' scroller to retry. The correction document is fetched on first need and cached. When the ticker
' error event fires, it patches the matching syndication's address, credentials, display masks and
' search patterns. The enabled property attaches or detaches the two scroller event handlers, and
' the end-of-syndication event turns the plugin off. The URL and message come from stored plugin
' settings, and URL writes are saved back to them.
Imports bourSi.scroller
Imports System.Xml

''' -----------------------------------------------------------------------------
''' Project	 : syndicationUpdate
''' Class	 : syndicationUpdate
''' 
''' -----------------------------------------------------------------------------
''' <remarks>
''' Classe principale
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class syndicationUpdate
    Inherits boursiScrollerPlugin
    Private mbln_enabled As Boolean
    ''' <summary>
    ''' Uses constants.UPDATE_URL when no "url" setting is stored.
    ''' </summary>
    Private mstr_url As String = initSpecificString("url", constants.UPDATE_URL)

    ''' <summary>
    ''' Shared by all instances, and each constructor overwrites it from its setting; {0} receives
    ''' the ticker name.
    ''' </summary>
    Public Shared MSG_FIXING As String = "'{0}:recherche correctif."
    Public Property URL() As String
        Get
            Return mstr_url
        End Get
        Set(ByVal value As String)
            ' Persists the setting as well as the cached field so both stay equal.
            specificString("url") = value
            mstr_url = value
        End Set
    End Property
    Public Property enabled() As Boolean
        Get
            Return mbln_enabled
        End Get
        Set(ByVal value As Boolean)
            mbln_enabled = value
            ' Setting true subscribes to both scroller events and setting false unsubscribes, so
            ' the handlers only run while enabled.
            If (value) Then
                AddHandler scroller.tickerSyndicationError, AddressOf scroller_TickerSyndicationError
                AddHandler scroller.syndicationEnd, AddressOf scroller_SyndicationEnd
            Else
                RemoveHandler scroller.tickerSyndicationError, AddressOf scroller_TickerSyndicationError
                RemoveHandler scroller.syndicationEnd, AddressOf scroller_SyndicationEnd
            End If
        End Set
    End Property
    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)
        ' Only the exact string "True" enables the plugin; going through the property attaches the
        ' handlers.
        enabled = (initSpecificString("enabled", "True") = "True")
        MSG_FIXING = initSpecificString("msg_fixing", MSG_FIXING)
    End Sub

    Private Sub scroller_SyndicationEnd()
        ' Once syndication ends, no further error fixing is attempted.
        enabled = False
    End Sub

    Private Sub scroller_TickerSyndicationError(ByVal aobj_scrollTicker As scrollTicker, ByVal aobj_searchPattern As syndication.Pattern, ByVal astr_html As String, ByVal aint_retryCount As Integer, ByRef abln_retry As Boolean)
        ' Keeps its contents across calls for this instance and holds names already patched, so
        ' each syndication is fixed at most once.
        Static lst_done As New ArrayList
        ' Only the first two attempts, with retry counts 0 and 1, trigger a fix.
        If enabled And aint_retryCount < 2 And Not lst_done.Contains(aobj_searchPattern.syndication.name) Then
            Try
                Static str_fixing As String = ""
                aobj_scrollTicker.errorMessage = String.Format(MSG_FIXING, aobj_scrollTicker.name)
                ' The download happens only while the cache is empty, so an empty response is
                ' requested again on the next error.
                If str_fixing.Length = 0 Then str_fixing = scroller.readWebValue(mstr_url & "?syndications", "", "")
                If str_fixing.Length > 0 Then
                    Dim xml As New XmlDocument
                    xml.XmlResolver = Nothing
                    xml.LoadXml(str_fixing)
                    ' Walks the children of the first syndications element; if that element is
                    ' missing the loop throws and the catch disables the plugin.
                    For Each nod_syndication As XmlNode In xml.SelectSingleNode("//syndications")
                        Dim xa_name As String = nod_syndication.Attributes("name").Value
                        If aobj_searchPattern.syndication.name.Equals(xa_name) Then
                            lst_done.Add(xa_name)
                            aobj_searchPattern.syndication.url = nod_syndication.Attributes("url").Value
                            aobj_searchPattern.syndication.username = nod_syndication.Attributes("username").Value
                            aobj_searchPattern.syndication.password = nod_syndication.Attributes("password").Value
                            Dim lint_maskIndex As Integer = 0
                            ' Masks are matched by position, so the third mask node updates
                            ' displayMask(2); masks without a counterpart are skipped.
                            For Each nod_mask As XmlNode In nod_syndication.SelectSingleNode(".//masks")
                                Dim l_mask As syndication.Mask = aobj_searchPattern.syndication.displayMask(lint_maskIndex)
                                If l_mask IsNot Nothing Then l_mask.mask = nod_mask.Attributes("value").Value
                                lint_maskIndex += 1
                            Next
                            For Each nod_pattern As XmlNode In nod_syndication.SelectSingleNode(".//patterns")
                                ' Patterns are matched by their name attribute rather than by
                                ' position.
                                Dim l_pattern As syndication.Pattern = aobj_searchPattern.syndication.searchPattern(nod_pattern.Attributes("name").Value)
                                If l_pattern IsNot Nothing Then l_pattern.pattern = nod_pattern.Attributes("value").Value
                            Next
                        End If
                    Next
                End If
                ' A retry is requested even when no matching syndication entry was found.
                abln_retry = True
            Catch ex As Exception
                ' Any failure, including a missing attribute, unhooks the handlers and stops
                ' further fixes.
                enabled = False
            End Try

        End If
    End Sub

End Class
