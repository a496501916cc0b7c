' Owns one window's configuration XML document and what is read from it. seekFile loads the first
' application-folder .xml file not yet claimed in a named shared cache and claims it. readStrings,
' readSyndications and readData then work on that document, with readSyndications first because
' readData looks up each data node's type among the syndications. Reads create missing nodes or
' attributes from a supplied default and throw otherwise, while the attribute setters flag the
' owner's form so that save can write the file back. Numbered cache slots stack windows
' vertically.
Option Explicit On
Option Strict On

Imports System.Web
Imports System.IO
Imports System.Xml


Imports System.Management

Public Class xmlConf
    Implements IDisposable


    Private mobj_owner As scroller
    ''' <summary>
    ''' Replaced whole when a file is loaded, and set to Nothing when the loaded file fails the root
    ''' check.
    ''' </summary>
    Private mobj_xml As New XmlDocument
    ''' <summary>
    ''' Cache keyed both by file name and by screen slot number; the code treats a read of -1 as a
    ''' key nobody holds.
    ''' </summary>
    Private mobj_sharedMemory As New Cache("Boursi Scroller")

    Private mstr_xmlFile As String = Nothing

    ''' <summary>
    ''' Syndications keyed by their name attribute, filled by readSyndications and emptied by
    ''' seekFile.
    ''' </summary>
    Private mobj_syndications As New Hashtable

    ''' <summary>
    ''' The screen slot this window holds; 1000 means none is held and also caps updateOrder's
    ''' search at slots 1 to 999.
    ''' </summary>
    Private mint_screenOrder As Integer = 1000

    Public ReadOnly Property xmlDoc As XmlDocument
        Get
            Return mobj_xml
        End Get
    End Property


    Public ReadOnly Property syndications As Hashtable
        Get
            Return mobj_syndications
        End Get
    End Property

    Default Public Property attribute(ByVal astr_xpath As String, ByVal astr_name As String, _
                            Optional ByVal astr_value As String = Nothing) As String

        Get
            ' readXmlAttribute writes the found value back into astr_value through its ByRef
            ' parameter, so the getter returns the attribute. When the attribute is missing, it is
            ' first created from astr_value; when it is missing and no default was passed, an
            ' exception is thrown.
            Me.readXmlAttribute(astr_xpath, astr_name, astr_value)
            Return astr_value
        End Get

        Set(ByVal value As String)
            ' The setter flags the owner's form as having unsaved changes. The xpath must match a
            ' node that already has the attribute.
            mobj_owner.form.saveIsAllowed = True
            mobj_xml.SelectSingleNode(astr_xpath).Attributes(astr_name).InnerText = value
        End Set

    End Property

    Default Public Property attribute(ByVal aobj_node As XmlNode, ByVal astr_attribute As String) As String

        Get
            ' The attribute must already exist on the node; readNodeAttribute is the way to get
            ' one created from a default.
            Return aobj_node.Attributes(astr_attribute).Value
        End Get

        Set(ByVal value As String)
            mobj_owner.form.saveIsAllowed = True
            aobj_node.Attributes(astr_attribute).Value = value
        End Set

    End Property

    Public Property xmlFile As String
        Get
            Return mstr_xmlFile
        End Get
        Set(ByVal value As String)

            Dim objNew_xml As New XmlDocument

            ' Load throws on a missing or malformed file before any field changes, leaving the
            ' current document and file name as they were.
            objNew_xml.Load(value)

            ' The test looks at the first child node, so the root element must come first, with no
            ' declaration before it. A failed test clears both the file name and the document.
            If objNew_xml.FirstChild.Name.Equals(constants.ROOT_TAG) Then
                ' Only the file name is kept. It is the cache key that claims the file, and save
                ' writes to it in the application folder, where seekFile found it.
                mstr_xmlFile = Path.GetFileName(value)
                mobj_xml = objNew_xml
            Else
                mstr_xmlFile = Nothing
                mobj_xml = Nothing
            End If

        End Set
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose

        ' Releases this window's screen slot and its claim on the file before the cache itself is
        ' disposed.
        Me.resetOrder()

        mobj_sharedMemory.Dispose()

    End Sub

    Public Sub New(ByVal aobj_owner As scroller)

        mobj_owner = aobj_owner

    End Sub


    Public Function seekFile() As Boolean

        ' Clearing here lets readSyndications refill the table from the newly chosen file without
        ' Add failing on duplicate names.
        seekFile = False

        mobj_syndications.Clear()

        For Each str_file As String In Directory.GetFiles(System.AppDomain.CurrentDomain.BaseDirectory)

            ' The extension test is case-sensitive, so a file ending in .XML is skipped.
            If str_file.EndsWith(".xml") Then

                ' Only files whose cache entry reads -1 are tried. An invalid file leaves xmlFile
                ' Nothing, so the scan moves on, while a malformed one makes Load throw out of
                ' this function.
                If CInt(mobj_sharedMemory.Contents(Path.GetFileName(str_file))) = -1 Then

                    Me.xmlFile = str_file

                    If mstr_xmlFile IsNot Nothing Then
                        ' Claims the file under its bare name, which is the same key resetOrder
                        ' removes.
                        mobj_sharedMemory.Assign(mstr_xmlFile, 1)
                        seekFile = True
                        Exit For
                    End If

                End If

            End If

        Next

    End Function

    ''' <summary>
    ''' Each read makes sure a //strings element with the given name and a value attribute exists,
    ''' adding it from the constant when missing. Because the default is passed ByRef, the file's
    ''' text is written back into that constants member wherever it is a writable field. A document
    ''' with no strings element makes the creation step fail.
    ''' </summary>
    Public Sub readStrings()

        Me.readXmlAttribute("//strings/error_mask", "value", constants.ERROR_MASK)
        Me.readXmlAttribute("//strings/error_pattern", "value", constants.ERROR_PATTERN)
        Me.readXmlAttribute("//strings/error_type", "value", constants.ERROR_TYPE)
        Me.readXmlAttribute("//strings/error_attribute", "value", constants.ERROR_ATTRIBUTE)

        Me.readXmlAttribute("//strings/error_no_xml", "value", constants.ERROR_NO_XML_FOUND)
        Me.readXmlAttribute("//strings/error_no_xml_datas", "value", constants.ERROR_XML_DATAS_MISSING)


        Me.readXmlAttribute("//strings/menu_ontop", "value", constants.MENU_ONTOP)
        Me.readXmlAttribute("//strings/menu_quit", "value", constants.MENU_QUIT)

        Me.readXmlAttribute("//strings/menu_lockspeed", "value", constants.MENU_LOCKSPEED)
        Me.readXmlAttribute("//strings/menu_locksize", "value", constants.MENU_LOCKSIZE)

        Me.readXmlAttribute("//strings/menu_automove", "value", constants.MENU_AUTOMOVE)
        Me.readXmlAttribute("//strings/menu_deletemessage", "value", constants.MENU_DELETE_MESSAGE)
        Me.readXmlAttribute("//strings/menu_show", "value", constants.MENU_SHOW)
        Me.readXmlAttribute("//strings/menu_disabledvalues", "value", constants.MENU_DISABLED_VALUES)
        Me.readXmlAttribute("//strings/menu_save", "value", constants.MENU_SAVE)

        Me.readXmlAttribute("//strings/btn_close", "value", constants.BTN_CLOSE)
        Me.readXmlAttribute("//strings/btn_save", "value", constants.BTN_SAVE)
        Me.readXmlAttribute("//strings/btn_apply", "value", constants.BTN_APPLY)
        Me.readXmlAttribute("//strings/btn_delete", "value", constants.BTN_DELETE)


        Me.readXmlAttribute("//strings/update_url", "value", constants.UPDATE_URL)

        Me.readXmlAttribute("//strings/label_disable", "value", constants.LABEL_DISABLE)
        Me.readXmlAttribute("//strings/label_name", "value", constants.LABEL_NAME)
        Me.readXmlAttribute("//strings/label_code", "value", constants.LABEL_CODE)
        Me.readXmlAttribute("//strings/label_value", "value", constants.LABEL_VALUE)
        Me.readXmlAttribute("//strings/label_font", "value", constants.LABEL_FONT)
        Me.readXmlAttribute("//strings/label_color", "value", constants.LABEL_COLOR)
        Me.readXmlAttribute("//strings/label_type", "value", constants.LABEL_TYPE)
        Me.readXmlAttribute("//strings/label_currency", "value", constants.LABEL_CURRENCY)
        Me.readXmlAttribute("//strings/label_coloralert", "value", constants.LABEL_COLORALERT)
        Me.readXmlAttribute("//strings/label_colorok", "value", constants.LABEL_COLOROK)
        Me.readXmlAttribute("//strings/label_colorneutral", "value", constants.LABEL_COLORNEUTRAL)
        Me.readXmlAttribute("//strings/label_speed", "value", constants.LABEL_SPEED)
        Me.readXmlAttribute("//strings/label_opacity", "value", constants.LABEL_OPACITY)

        Me.readXmlAttribute("//strings/msg_areyousure", "value", constants.MSG_ARE_YOU_SURE)
        Me.readXmlAttribute("//strings/msg_newvalue", "value", constants.MSG_NEW_MESSAGE)
        Me.readXmlAttribute("//strings/msg_loading", "value", constants.MSG_LOADING)

    End Sub

    Public Sub readSyndications()


        ' Each child of the syndications element becomes one syndication, so the element should
        ' hold only syndication elements. Each of them needs a masks and a patterns descendant,
        ' whose children are added in document order.
        For Each syndicationNode As XmlNode In mobj_xml.SelectSingleNode("//syndications")

            Dim lobj_syndication As New syndication(Me, syndicationNode)

            For Each maskNode As XmlNode In syndicationNode.SelectSingleNode(".//masks")
                lobj_syndication.addMask(maskNode)
            Next

            For Each patternNode As XmlNode In syndicationNode.SelectSingleNode(".//patterns")
                lobj_syndication.addPattern(patternNode)
            Next
            ' Hashtable.Add throws when two syndications share a name; the key is the same name
            ' attribute the constructor read.
            mobj_syndications.Add(readNodeAttribute(syndicationNode, "name"), lobj_syndication)

        Next

    End Sub

    Public Sub readData()


        If mobj_xml.SelectSingleNode("//datas") IsNot Nothing Then

            ' The children are copied into an array first, so changes to the datas children during
            ' dispatch do not shift which node an index means. An empty datas element gives an
            ' empty array, and neither loop runs.
            Dim syndicationDataNodes(mobj_xml.SelectSingleNode("//datas").ChildNodes.Count - 1) As XmlNode
            Dim i As Integer

            For i = 0 To mobj_xml.SelectSingleNode("//datas").ChildNodes.Count - 1
                syndicationDataNodes(i) = mobj_xml.SelectSingleNode("//datas").ChildNodes(i)
            Next

            For i = 0 To mobj_xml.SelectSingleNode("//datas").ChildNodes.Count - 1
                Try
                    ' A type naming no known syndication sends the node to the owner as a plain
                    ' message, with font verdana and color red when those are absent; otherwise it
                    ' becomes a ticker. Defaulted attributes are added to the node.
                    If mobj_syndications(readNodeAttribute(syndicationDataNodes(i), "type")) Is Nothing Then
                        mobj_owner.insertMessage(readNodeAttribute(syndicationDataNodes(i), "name", ""), _
                                                 readNodeAttribute(syndicationDataNodes(i), "font", "verdana"), _
                                                 readNodeAttribute(syndicationDataNodes(i), "color", "red"), False)
                    Else
                        mobj_owner.insertTicker(syndicationDataNodes(i))
                    End If
                Catch ex As Exception

                    ' Any failure, including a missing type attribute, is rethrown with the data
                    ' node's name in front so that the message shows which entry failed.
                    Throw New Exception(String.Format("DATA [{0}] : {1}", _
                                                       readNodeAttribute(syndicationDataNodes(i), "name", ""), _
                                                       ex.Message))

                End Try
            Next


        Else
            ' A document without a datas element is reported with the current file name.
            Throw New Exception(String.Format(constants.ERROR_XML_DATAS_MISSING, xmlFile))
        End If



    End Sub


    ''' <summary>
    ''' Shortcut for a value under //strings. Because the default is ByRef, a variable passed as the
    ''' default receives the stored text.
    ''' </summary>
    Public Function readString(ByVal astr_string As String, Optional ByRef astr_defaultValue As String = Nothing) As String

        Return Me.readXmlAttribute("//strings/" & astr_string, "value", astr_defaultValue)

    End Function

    Public Function readXmlAttribute(ByVal astr_xpath As String, ByRef astr_attribute As String, _
                            Optional ByRef astr_defaultValue As String = Nothing) As String


        Dim objNode As XmlNode
        ' Splits the path at its last slash: //strings/menu_quit gives parent //strings and name
        ' menu_quit. For //version, the parent is a lone slash, which the next line turns into a
        ' slash followed by ROOT_TAG.
        Dim str_parentNode As String = astr_xpath.Substring(0, astr_xpath.LastIndexOf("/"))
        Dim str_pointNode As String = astr_xpath.Substring(astr_xpath.LastIndexOf("/") + 1)

        If str_parentNode = "/" Then str_parentNode = str_parentNode & constants.ROOT_TAG

        ' Only the last step of the path is ever created, under the first match of the parent
        ' path, so the parent must already exist.
        If mobj_xml.SelectSingleNode(astr_xpath) Is Nothing Then

            If astr_defaultValue Is Nothing Then
                Throw New Exception(String.Format(constants.ERROR_ATTRIBUTE, astr_xpath))
            End If

            Dim new_node As XmlNode

            objNode = mobj_xml.DocumentElement.SelectSingleNode(str_parentNode)

            new_node = mobj_xml.CreateNode(XmlNodeType.Element, _
                                           str_pointNode, _
                                           Nothing)

            objNode.AppendChild(new_node)

        End If

        ' Re-selecting picks up the node that was just created, because nothing matched the path
        ' before it.
        objNode = mobj_xml.SelectSingleNode(astr_xpath)

        If objNode.Attributes.GetNamedItem(astr_attribute) Is Nothing Then

            If astr_defaultValue Is Nothing Then
                Throw New Exception(String.Format(constants.ERROR_ATTRIBUTE, astr_xpath & "@" & astr_attribute))
            End If

            Dim new_attribute As XmlAttribute

            new_attribute = mobj_xml.CreateAttribute(astr_attribute)
            ' The default is stored as it is; the XML writer escapes it when the file is saved.
            new_attribute.Value = astr_defaultValue
            objNode.Attributes.Append(new_attribute)

        End If

        ' The stored value, whether it already existed or was just defaulted, is copied into the
        ' ByRef default and also returned.
        astr_defaultValue = mobj_xml.SelectSingleNode(astr_xpath).Attributes.GetNamedItem(astr_attribute).Value

        Return astr_defaultValue

    End Function

    ''' <summary>
    ''' Reads an attribute of a node the caller already holds. When the attribute is absent and a
    ''' default is given, it is appended to that node, which changes the document without flagging
    ''' the form for saving. The node must belong to this document, because the new attribute is
    ''' created by it.
    ''' </summary>
    Public Function readNodeAttribute(ByVal aobj_node As XmlNode, _
                                      ByVal astr_attribute As String, _
                                      Optional ByVal astr_defaultValue As String = Nothing) As String


        If aobj_node.Attributes(astr_attribute) Is Nothing Then

            If astr_defaultValue Is Nothing Then
                Throw New Exception(String.Format(constants.ERROR_ATTRIBUTE, aobj_node.Name & "@" & astr_attribute))
            End If

            Dim new_attribute As XmlAttribute

            new_attribute = mobj_xml.CreateAttribute(astr_attribute)
            new_attribute.Value = astr_defaultValue
            aobj_node.Attributes.Append(new_attribute)

        End If

        Return aobj_node.Attributes(astr_attribute).Value

    End Function

    Public Sub save()
        ' Writes to the claimed file name inside the application folder, so seekFile must have
        ' succeeded first. Clearing the flag afterwards marks the document as saved.
        mobj_xml.Save(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, mstr_xmlFile))
        mobj_owner.form.saveIsAllowed = False
    End Sub

    Public Sub deleteDataNode(ByVal aobj_dataNode As XmlNode)

        ' Failures, such as a missing datas element or a node that is not its child, are
        ' swallowed, and the save flag is not set.
        Try
            mobj_xml.SelectSingleNode("//datas").RemoveChild(aobj_dataNode)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub addDataNode(ByVal aobj_dataNode As XmlNode)
        ' The node must come from this document. Failures are swallowed and the save flag is left
        ' alone, as in deleteDataNode.
        Try
            mobj_xml.SelectSingleNode("//datas").AppendChild(aobj_dataNode)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Frees this window's slot and its file claim in the shared cache, then returns to the no-slot
    ''' value 1000.
    ''' </summary>
    Public Sub resetOrder()

        mobj_sharedMemory.Remove(mint_screenOrder.ToString)
        mobj_sharedMemory.Remove(Me.xmlFile)
        mint_screenOrder = 1000

    End Sub

    ''' <summary>
    ''' Moves the window into the lowest free slot below the one it holds. Each slot stores the
    ''' bottom edge of its window, so a window's top is the value in the slot above, or 0 for slot
    ''' 1. Example: slot 1 holds 30, slot 2 reads -1 and the form height is 25; slot 2 gets 55, the
    ''' old slot is freed, and the form and aint_currentY move to 30.
    ''' </summary>
    Public Sub updateOrder(ByRef aint_currentY As Integer)

        Dim int_previousPos As Integer = 0

        Try

            Dim int_position As Integer = 1
            Dim int_height As Integer = 0

            For int_position = 1 To (mint_screenOrder - 1)

                int_height = CInt(mobj_sharedMemory.Contents(int_position.ToString))

                ' -1 marks a free slot. When none is found below the current slot, nothing
                ' changes, and any error is ignored silently.
                If int_height = -1 Then

                    mobj_sharedMemory.Assign(int_position.ToString, int_previousPos + mobj_owner.form.height)
                    mobj_sharedMemory.Remove(mint_screenOrder.ToString)
                    mint_screenOrder = int_position

                    mobj_owner.form.Top = int_previousPos
                    aint_currentY = int_previousPos

                    Exit Sub

                End If

                int_previousPos = int_height

            Next

        Catch ex As Exception

        End Try

    End Sub


End Class
