' A scroller plugin whose constructor registers a setup menu entry; each click on that entry opens
' a globalSetupForm built on this plugin's scroller.
Imports boursiScroller
Imports boursiScroller.library


Public Class globalSetup : Inherits boursiScrollerPlugin

  Private mobj_menuItemGlobalSetup As MenuItem


  Public Shared MENU_SETUP As String = "Setup"

  Public Shared LABEL_VARIATIONIMAGES As String = "show variation pictures"


  Public Sub New(ByVal aobj_scroller As scroller)
    MyBase.New(aobj_scroller)
    initString("label_showvariationpictures", LABEL_VARIATIONIMAGES)

    initString("menu_setup", MENU_SETUP)
    mobj_menuItemGlobalSetup = initMenu(MENU_SETUP, AddressOf MenuItemGlobalSetup_Click, -1)
  End Sub


  Private Sub MenuItemGlobalSetup_Click(ByVal sender As Object, ByVal e As EventArgs)
    ' Each click builds a new form rather than reusing an earlier one.
    fnc.showForm(New globalSetupForm(scroller))
  End Sub

End Class
