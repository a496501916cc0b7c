' Keeps a rolling queue of recent values for each enabled ticker and opens graph windows on them
' from a context-menu item. After each syndication round, each ticker's value is appended to a
' queue stored in its additionalData under "miniGraph". Every open window is then told to
' recompute its points. Windows stay in a list from the moment they open until their closing
' handler calls deleteForm.
Option Explicit On 

Public Class miniGraph
    Inherits boursiScrollerPlugin

#Region "Declares"
    Public Shared COUNT As Integer = 60
    Public Shared MENU_MINIGRAPH As String = "Voir la courbe des {0} dernieres valeurs {1}"
#End Region

    Private mobj_scroller As scroller
    Private mobj_formList As New ArrayList()

    Private mobj_menuItemMiniGraph As MenuItem
    Public Sub New(ByVal aobj_scroller As scroller)
        MyBase.New(aobj_scroller)
        ' COUNT is shared, so this setting applies to every queue and to every window's grid; a
        ' non-numeric setting makes Convert.ToInt32 throw here.
        COUNT = Convert.ToInt32(Me.initSpecificString("max_count", COUNT.ToString))
        MENU_MINIGRAPH = Me.initSpecificString("menu_minigraph", MENU_MINIGRAPH)
        mobj_menuItemMiniGraph = initMenu(MENU_MINIGRAPH, AddressOf MenuMiniGraphClick, -1)
    End Sub

    Private Sub MenuMiniGraphClick(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me.scroller.selectedMessage Is Nothing AndAlso TypeOf (Me.scroller.selectedMessage) Is scrollTicker Then
            Dim lobj_graphForm As New miniGraphForm(Me, DirectCast(Me.scroller.selectedMessage, scrollTicker))
            mobj_formList.Add(lobj_graphForm)
            lobj_graphForm.Text = Me.scroller.selectedMessage.name
            lobj_graphForm.Show()
        End If
    End Sub
    ''' <summary>
    ''' Called from the window's closing handler, so the resets after syndication only reach windows
    ''' that are still open.
    ''' </summary>
    Public Sub deleteForm(ByVal aobj_form As miniGraphForm)
        mobj_formList.Remove(aobj_form)
    End Sub
    Public Sub onSyndicationEnd() Handles scroller.syndicationEnd

        Dim lator_messageEnumerator As IEnumerator = Me.scroller.GetEnumerator()
        Dim lobj_message As scrollTicker = Nothing
        While lator_messageEnumerator.MoveNext()
            If TypeOf (lator_messageEnumerator.Current) Is scrollTicker Then
                lobj_message = lator_messageEnumerator.Current
                If lobj_message.disabled = False Then
                    If lobj_message.additionalData("miniGraph") Is Nothing Then
                        ' A new queue is seeded with the current value and the enqueue below adds
                        ' it again, so a ticker's first round already holds the two entries a
                        ' window needs to draw.
                        lobj_message.additionalData("miniGraph") = New Queue
                        DirectCast(lobj_message.additionalData("miniGraph"), Queue).Enqueue(lobj_message.value)
                    End If
                    Dim q As Queue = DirectCast(lobj_message.additionalData("miniGraph"), Queue)
                    ' Dropping the oldest value before enqueuing bounds the queue length to COUNT.
                    If q.Count >= COUNT Then
                        q.Dequeue()
                    End If
                    q.Enqueue(lobj_message.value)
                    Dim lobj_form As miniGraphForm
                    ' Every open window is reset once per enabled ticker, whichever ticker it
                    ' shows.
                    For Each lobj_form In mobj_formList
                        lobj_form.resetPixels()
                    Next
                End If
            End If
        End While

    End Sub

    Public Sub onPopupMenu(ByVal abln_trayIcon As Boolean) Handles scroller.menuPopup
        ' The item shows only for a ticker in the message context menu, never in the tray icon menu.
        If TypeOf Me.scroller.selectedMessage Is scrollTicker And Not abln_trayIcon Then
            Me.mobj_menuItemMiniGraph.Visible = True
            ' With the default settings and a ticker named X, this reads "Voir la courbe des 60
            ' dernieres valeurs X".
            mobj_menuItemMiniGraph.Text = String.Format(MENU_MINIGRAPH, COUNT, Me.scroller.selectedMessage.name)
        Else
            Me.mobj_menuItemMiniGraph.Visible = False
        End If
    End Sub
End Class
