' Holds application-wide texts and settings: name and version strings, image file names with
' Shared Image slots that start as Nothing, composite-format templates for errors and menus,
' button and label captions, messages, and update addresses. Const members are fixed when
' compiled, while the Shared fields are ordinary mutable fields that other code can reassign at
' run time, and the Image slots stay Nothing until other code assigns them, for example by passing
' the matching *_FILE name to fnc.readImage.
Imports System.Drawing
Public Class constants
    Public Const VERSION As String = "0.325"
    Public Const SIMPLE_TITLE As String = "Boursi Scroller"
    Public Const ROOT_TAG As String = "boursiscroller"
    ''' <summary>
    ''' TITLE repeats the VERSION literal instead of building on it, so both have to be edited
    ''' together.
    ''' </summary>
    Public Const TITLE As String = "Boursi Scroller 0.325"
    Public Const OFFSETY_TEXT As Integer = 2
#Region "images"
    Public Shared SPLASH_SCREEN_FILE As String = "background.png"
    Public Shared SPLASH_SCREEN As Image = Nothing
    Public Shared HK_HIDESHOW As String = "hk_hideshow"
    'up
    Public Shared UP_IMG_FILE As String = "up.png"
    Public Shared UP_IMG As Image = Nothing
    'down
    Public Shared DOWN_IMG_FILE As String = "down.png"
    Public Shared DOWN_IMG As Image = Nothing
    'stable
    Public Shared STABLE_IMG_FILE As String = "stable.png"
    Public Shared STABLE_IMG As Image = Nothing
#End Region

#Region "errors"
    ''' <summary>
    ''' Filled with String.Format and two arguments: String.Format(ERROR_PATTERN, "A", "x") gives "
    ''' 'A:no data. x", leading space included.
    ''' </summary>
    Public Shared ERROR_PATTERN As String = " '{0}:no data. {1}"
    Public Shared ERROR_ATTRIBUTE As String = "Attribute '{0}' is missing."
    Public Shared ERROR_TYPE As String = "Type '{0}' is unknown."
    ''' <summary>
    ''' Takes three arguments in order: the item, the mask, then what the mask was applied to.
    ''' </summary>
    Public Shared ERROR_MASK As String = "{0}:mask {1} of {2} raised an error."
    Public Shared ERROR_NO_XML_FOUND As String = "No XML file has been found."
    Public Shared ERROR_XML_DATAS_MISSING As String = "XML datas are missing in the file '{0}'."
    Public Shared ERROR_BAD_DATA As String = "Bad data : {0}"

#End Region

#Region "menus"
    Public Shared MENU_ONTOP As String = "Stay on top"
    Public Shared MENU_QUIT As String = "Quit"
    Public Shared MENU_LOCKSPEED As String = "Lock Speed"
    Public Shared MENU_LOCKSIZE As String = "Lock size"
    Public Shared MENU_AUTOMOVE As String = "Auto move"
    Public Shared MENU_SAVE As String = "Save configuration"
    Public Shared MENU_DELETE_MESSAGE As String = "Delete message"
    Public Shared MENU_DISABLED_VALUES As String = "Disabled values"
    ''' <summary>
    ''' The {0} placeholder takes the name to show, so "quotes" yields "Show quotes".
    ''' </summary>
    Public Shared MENU_SHOW As String = "Show {0}"

#End Region


#Region "buttons"
    Public Shared BTN_CLOSE As String = "close"
    Public Shared BTN_SAVE As String = "save"
    Public Shared BTN_APPLY As String = "apply"
    Public Shared BTN_DELETE As String = "delete"

#End Region

#Region "labels"
    Public Shared LABEL_DISABLE As String = "disable"
    Public Shared LABEL_NAME As String = "name"
    Public Shared LABEL_CODE As String = "code"

    Public Shared LABEL_VALUE As String = "value"
    Public Shared LABEL_FONT As String = "font"
    Public Shared LABEL_COLOR As String = "color"
    Public Shared LABEL_TYPE As String = "type"
    Public Shared LABEL_CURRENCY As String = "currency"
    Public Shared LABEL_QT As String = "qty"

    ''' <summary>
    ''' These three captions name the colors for a falling, a rising and an unchanged value.
    ''' </summary>
    Public Shared LABEL_COLORALERT As String = "low"
    Public Shared LABEL_COLOROK As String = "high"
    Public Shared LABEL_COLORNEUTRAL As String = "stable"
    Public Shared LABEL_SPEED As String = "speed"
    Public Shared LABEL_OPACITY As String = "opacity"

#End Region

#Region "messages"
    Public Shared MSG_ARE_YOU_SURE As String = "Are-you sure ?"
    Public Shared MSG_NEW_MESSAGE As String = "new value"
    Public Shared MSG_LOADING As String = "Synchronizing {0}..."
#End Region
    Public Shared CORE_VERSION As String = "0.325"

    ''' <summary>
    ''' Shared fields are initialized in declaration order, so CORE_VERSION must stay above this
    ''' line or the title would be built from Nothing.
    ''' </summary>
    Public Shared CORE_TITLE As String = "Boursi Scroller " & CORE_VERSION
    ''' <summary>
    ''' Built from character codes 13 and 10, giving the same carriage return and line feed pair as
    ''' vbCrLf.
    ''' </summary>
    Public Shared CRLF As String = Convert.ToChar(13) & Convert.ToChar(10)
    Public Shared HOST As String = "http://www.scroller-updates.example/"
    ''' <summary>
    ''' Concatenated once when the type initializes, so assigning HOST later does not change
    ''' UPDATE_URL.
    ''' </summary>
    Public Shared UPDATE_URL As String = HOST & "boursiscroller.update.php"
    Public Shared WEB As String = "http://www.scroller-home.example"
End Class
