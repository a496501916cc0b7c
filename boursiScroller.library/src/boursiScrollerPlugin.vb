Imports System.Windows.Forms

''' <summary>
''' Class to extend basic functionalities
''' 
''' A boursiScrollerPlugin is an object with access to a boursiScroller whose goal is to add some functionalities
''' like languages, appearance, etc...
''' </summary>
Public MustInherit Class boursiScrollerPlugin
    ''' <value>
    ''' Object used to retrieve basic information
    ''' </value>
    Public WithEvents scroller As scroller

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Constructor with link to scroller
    ''' </summary>
    ''' <param name="aobj_scroller">Scroller to want to link</param>
    Public Sub New(ByVal aobj_scroller As scroller)
        scroller = aobj_scroller
    End Sub

    ''' <summary>
    ''' Access to scroller parameters from XML config file
    ''' </summary>
    Default Public Property specificString(ByVal astr_string As String) As String
        Get
            Return scroller.xml("//" & Me.GetType().Name, astr_string, Nothing)
        End Get
        Set(ByVal Value As String)
            scroller.xml("//" & Me.GetType().Name, astr_string, Nothing) = Value
        End Set
    End Property

    ''' <summary>
    ''' Read a string from XML config file
    ''' </summary>
    ''' <param name="astr_string">Name of the parameters</param>
    ''' <param name="astr_defaultValue">Default value</param>
    Public Function initString(ByVal astr_string As String, Optional ByRef astr_defaultValue As String = Nothing) As String
        Return scroller.xml.readString(astr_string, astr_defaultValue)
    End Function

    ''' <summary>
    ''' Read a string from XML config file
    ''' </summary>
    ''' <param name="astr_string">Name of the parameters</param>
    ''' <param name="astr_defaultValue">Default value</param>
    Public Function initSpecificString(ByVal astr_string As String, ByVal astr_defaultValue As String) As String
        Return scroller.xml.readXmlAttribute("//" & Me.GetType().Name, astr_string, astr_defaultValue)
    End Function

    ''' <summary>
    ''' Ajoute un menu au form
    ''' </summary>
    ''' <param name="astr_label">Libelle du menu</param>
    ''' <param name="aobj_onClick">Evenement associ? au menu</param>
    ''' <returns>L'objet menu cr??</returns>
    Public Function initMenu(ByVal astr_label As String, ByVal aobj_onClick As System.EventHandler, Optional ByVal aint_position As Integer = -1) As System.Windows.Forms.MenuItem
        Dim lobj_menuItem As New System.Windows.Forms.MenuItem(astr_label, aobj_onClick)
        scroller.form.addMenu(lobj_menuItem, aint_position)
        Return lobj_menuItem
    End Function
End Class
