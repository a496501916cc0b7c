Imports System.Windows.Forms


''' <summary>
''' La classe boursoramaWebLink ajoute au menu du scroller un lien
''' vers le site de boursorama. L'url est composée 
''' avec les informations récupérées.
''' </summary>
Public Class boursoramaWebLink
    Inherits boursiScrollerPlugin

#Region " Déclaration des propriétés "

    ' Libellé du menu, initialisé par initString
    Public Shared MENU_BOURSORAMA_LINK As String = "Voir la fiche Boursorama de "

    Private mobj_menuItemBoursorama As MenuItem

#End Region

#Region " URL de la fiche d'un ticker "

    ''' <summary>URL pour accéder à la fiche boursorama d'un ticker</summary>
    ''' <remarks>
    ''' The URL for ticker file is composed with this prefix + the ticker code.
    ''' ie. : http://www.boursorama.com/resultat_recherche_code.phtml?code=<code> 
    ''' eg. : http://www.boursorama.com/resultat_recherche_code.phtml?code=1rPACTI
    ''' </remarks>
    Public Const BOURSORAMA_URL As String = "http://www.boursorama.com/resultat_recherche_code.phtml?code="

#End Region

#Region " Menu "
    ''' <summary>
    ''' Constructor for class boursoramaWebLink
    ''' </summary>
    ''' <param name="aobj_scroller">scroller object reference</param>
    ''' <remarks>Defines menu.</remarks>
    Public Sub New(ByVal aobj_scroller As scroller)

        MyBase.New(aobj_scroller)

        ' Menu
        initString("menu_boursoramalink", MENU_BOURSORAMA_LINK)
        ' Runs after initString so the menu is built with the label it sets.
        mobj_menuItemBoursorama = initMenu(MENU_BOURSORAMA_LINK, AddressOf MenuBoursoramaClick, 0)

    End Sub

    ''' <summary>
    ''' Ouvre la fiche boursorama du ticker sélectionné dans un navigateur.
    ''' </summary>
    ''' <param name="sender">Menu sender</param>
    ''' <param name="e"></param>
    ''' <remarks>If the selected message is a ticker, browser is launched.</remarks>
    Private Sub MenuBoursoramaClick(ByVal sender As Object, ByVal e As EventArgs)

        If TypeOf scroller.selectedMessage Is scrollTicker Then
            ' Opens Internet Explorer explicitly, not the default browser.
            Process.Start("IEXPLORE.EXE", BOURSORAMA_URL & scroller.selectedMessage.code)
        End If

    End Sub

#End Region

#Region " Proriétés/champs "

    ''' <summary>
    ''' Runs on every menu popup, so the label and visibility always reflect the current selection.
    ''' </summary>
    Public Sub onPopupMenu(ByVal abln_trayIcon As Boolean) Handles scroller.menuPopup

        If TypeOf scroller.selectedMessage Is scrollTicker And Not abln_trayIcon Then

            mobj_menuItemBoursorama.Text = MENU_BOURSORAMA_LINK & scroller.selectedMessage.name
            ' Only tickers of type "action" (shares) show the item; other ticker types keep it
            ' hidden even though its label was just updated.
            mobj_menuItemBoursorama.Visible = CType(scroller.selectedMessage, scrollTicker).type = "action"

        Else

            ' Hidden for tray-icon popups and non-ticker messages, so a label set by an earlier
            ' popup never shows.
            mobj_menuItemBoursorama.Visible = False

        End If

    End Sub

#End Region

End Class
