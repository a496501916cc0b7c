' Holds one syndication source read from an XML configuration node: its URL template, name,
' credentials, and the display masks and search patterns listed under it. The constructor reads
' the node's attributes through the shared xmlConf. After that, addMask and addPattern are called
' once per child node to append Mask and Pattern objects, each of which keeps a back reference to
' this syndication. Every property setter writes the new value into the underlying XML attribute
' first and only then updates the cached field, so the object and the document stay in step until
' the document is saved.
Option Explicit On
Option Strict On

Imports System.Xml

Public Class syndication

    ''' <summary>
    ''' Holds the URL with {name and {code already turned into {0 and {1, while the XML attribute
    ''' keeps the named form.
    ''' </summary>
    Private mstr_url As String
    Private mstr_name As String
    Private mstr_username As String
    Private mstr_password As String
    ''' <summary>
    ''' Both arrays stay Nothing until the first add call and then grow by one slot per add, so the
    ''' lookups below never index them while the matching count is zero.
    ''' </summary>
    Private mobj_mask() As Mask
    Private mobj_pattern() As Pattern
    Private mint_maskCount As Integer = 0
    Private mint_patternCount As Integer = 0
    ''' <summary>
    ''' The node this syndication was built from; every setter writes back to its attributes.
    ''' </summary>
    Private mobj_xmlNode As XmlNode = Nothing
    Private mobj_xmlConf As xmlConf = Nothing

    Public ReadOnly Property xmlConf As xmlConf
        Get
            Return mobj_xmlConf
        End Get
    End Property

    Public Property url As String

        Get
            Return mstr_url
        End Get

        Set(ByVal value As String)
            ' The attribute must already exist on the node. The constructor guarantees this for
            ' url, name, username and password, since each of its reads either finds the
            ' attribute, adds it with a default, or throws.
            mobj_xmlConf.attribute(mobj_xmlNode, "url") = value
            mstr_url = value
            ' Only the cached copy is converted; for example "...q={name}&c={code}" becomes
            ' "...q={0}&c={1}", which turns the named placeholders into positional ones.
            mstr_url = mstr_url.Replace("{name", "{0")
            mstr_url = mstr_url.Replace("{code", "{1")
        End Set

    End Property

    Public Property name As String

        Get
            Return mstr_name
        End Get

        Set(ByVal value As String)
            mobj_xmlConf.attribute(mobj_xmlNode, "name") = value
            mstr_name = value
        End Set

    End Property

    Public Property username As String

        Get
            Return mstr_username
        End Get

        Set(ByVal value As String)
            mobj_xmlConf.attribute(mobj_xmlNode, "username") = value
            mstr_username = value
        End Set

    End Property

    Public Property password As String

        Get
            Return mstr_password
        End Get

        Set(ByVal value As String)
            mobj_xmlConf.attribute(mobj_xmlNode, "password") = value
            mstr_password = value
        End Set

    End Property

    Public ReadOnly Property maskCount As Integer

        Get
            Return mint_maskCount
        End Get

    End Property

    Public ReadOnly Property patternCount As Integer
        Get
            Return mint_patternCount
        End Get
    End Property

    Default Public ReadOnly Property searchPattern(ByVal aint_index As Integer) As Pattern

        Get

            ' Out-of-range indexes, including any index while no pattern has been added, yield
            ' Nothing instead of throwing.
            If aint_index >= patternCount Or aint_index < 0 Then
                Return Nothing
            Else
                Return mobj_pattern(aint_index)
            End If

        End Get

    End Property

    Default Public ReadOnly Property searchPattern(ByVal astr_name As String) As Pattern
        Get

            Dim obj_pattern As Pattern = Nothing

            ' The loop does not stop at the first hit, so when names repeat, the last matching
            ' pattern is returned. No match gives Nothing, and Equals compares ordinally and
            ' case-sensitively.
            For i As Integer = 0 To patternCount - 1
                If mobj_pattern(i).name.Equals(astr_name) Then
                    obj_pattern = mobj_pattern(i)
                End If
            Next

            Return obj_pattern

        End Get
    End Property

    Public ReadOnly Property displayMask(ByVal aint_index As Integer) As Mask

        Get

            If aint_index >= maskCount Or aint_index < 0 Then
                Return Nothing
            Else
                Return mobj_mask(aint_index)
            End If

        End Get

    End Property

    Public ReadOnly Property displayMask(ByVal astr_mask As String) As Mask

        Get
            Dim obj_mask As Mask = Nothing

            ' Same search as the pattern lookup, on the mask text: the last match wins, and
            ' Nothing is returned when there is none.
            For i As Integer = 0 To maskCount - 1
                If mobj_mask(i).mask.Equals(astr_mask) Then
                    obj_mask = mobj_mask(i)
                End If
            Next

            Return obj_mask

        End Get
    End Property

    ''' <summary>
    ''' One display mask of a syndication. Its text is mirrored to the node's value attribute, while
    ''' color and blinking are plain fields that are read once and never written back.
    ''' </summary>
    Public Class Mask

        Private mobj_xmlNode As XmlNode = Nothing
        Public mstr_mask As String
        Private mobj_syndication As syndication
        Public color As String
        Public blinking As Boolean

        Public Sub New(ByVal aobj_syndication As syndication, ByVal aobj_xmlNode As XmlNode)

            mobj_syndication = aobj_syndication
            mobj_xmlNode = aobj_xmlNode

            ' The node must carry value, blinking and color attributes, because with no default a
            ' missing one makes readNodeAttribute throw. Assigning through the mask property
            ' writes the same value back to the node and flags the owner's form for saving. Only
            ' the exact lowercase text true sets blinking.
            Me.mask = mobj_syndication.xmlConf.readNodeAttribute(aobj_xmlNode, "value")
            blinking = mobj_syndication.xmlConf.readNodeAttribute(aobj_xmlNode, "blinking").Equals("true")
            color = mobj_syndication.xmlConf.readNodeAttribute(aobj_xmlNode, "color")

        End Sub

        Public ReadOnly Property syndication As syndication

            Get
                Return mobj_syndication
            End Get

        End Property

        Public Property mask As String

            Get
                Return mstr_mask
            End Get

            Set(ByVal value As String)
                mobj_syndication.xmlConf.attribute(mobj_xmlNode, "value") = value
                mstr_mask = value
            End Set

        End Property

    End Class

    ''' <summary>
    ''' One named search pattern of a syndication. The node must have name and value attributes, and
    ''' both setters write to them before updating the fields.
    ''' </summary>
    Public Class Pattern

        Private mobj_xmlNode As XmlNode = Nothing
        Private mstr_name As String
        Private mstr_pattern As String
        Private mobj_syndication As syndication

        Public Sub New(ByVal aobj_syndication As syndication, ByVal aobj_xmlNode As XmlNode)

            mobj_syndication = aobj_syndication
            mobj_xmlNode = aobj_xmlNode

            mstr_name = mobj_syndication.xmlConf.readNodeAttribute(aobj_xmlNode, "name")
            mstr_pattern = mobj_syndication.xmlConf.readNodeAttribute(aobj_xmlNode, "value")

        End Sub

        Public ReadOnly Property syndication As syndication

            Get
                Return mobj_syndication
            End Get

        End Property

        Public Property name As String

            Get
                Return mstr_name
            End Get

            Set(ByVal value As String)
                mobj_syndication.xmlConf.attribute(mobj_xmlNode, "name") = value
                mstr_name = value
            End Set
        End Property

        Public Property pattern As String

            Get
                Return mstr_pattern
            End Get

            Set(ByVal value As String)
                mobj_syndication.xmlConf.attribute(mobj_xmlNode, "value") = value
                mstr_pattern = value
            End Set

        End Property


    End Class

    ''' <summary>
    ''' url and name are read without defaults, so a node missing either makes construction throw.
    ''' username and password default to empty and are added to the node when absent.
    ''' </summary>
    Public Sub New(ByVal aobj_xmlConf As xmlConf, ByVal aobj_xmlNode As XmlNode)

        mobj_xmlNode = aobj_xmlNode
        mobj_xmlConf = aobj_xmlConf

        mstr_url = aobj_xmlConf.readNodeAttribute(aobj_xmlNode, "url")
        mstr_name = aobj_xmlConf.readNodeAttribute(aobj_xmlNode, "name")

        mstr_username = aobj_xmlConf.readNodeAttribute(aobj_xmlNode, "username", "")
        mstr_password = aobj_xmlConf.readNodeAttribute(aobj_xmlNode, "password", "")

        mstr_url = mstr_url.Replace("{name", "{0")
        mstr_url = mstr_url.Replace("{code", "{1")

    End Sub

    ''' <summary>
    ''' ReDim Preserve grows the array by one and keeps the earlier masks, then the new mask is
    ''' built in the last slot. The count rises only after construction succeeds, so a node that
    ''' throws leaves an extra slot, which the next add reuses.
    ''' </summary>
    Public Sub addMask(ByVal aobj_xmlNode As Xml.XmlNode)

        ReDim Preserve mobj_mask(mint_maskCount)

        mobj_mask(mint_maskCount) = New Mask(Me, aobj_xmlNode)

        mint_maskCount += 1

    End Sub

    ''' <summary>
    ''' Same growth scheme as addMask, applied to patterns.
    ''' </summary>
    Public Sub addPattern(ByVal aobj_xmlNode As Xml.XmlNode)

        ReDim Preserve mobj_pattern(mint_patternCount)

        mobj_pattern(mint_patternCount) = New Pattern(Me, aobj_xmlNode)

        mint_patternCount += 1

    End Sub

End Class
