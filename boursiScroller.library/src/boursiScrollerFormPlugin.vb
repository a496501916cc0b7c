''' <summary>
''' Express the fact that a UserControl wants access to the information of the scroller
''' </summary>
Public Class boursiScrollerFormPlugin
    Inherits System.Windows.Forms.UserControl

#Region " scroller public access "
    ''' <value>
    ''' Scroller
    ''' </value>
    Public WithEvents scroller As scroller
#End Region

#Region " selectedTicker public access "
    ''' <value>
    ''' ticker slectionn? (s'il y en a)
    ''' </value>
    Public ReadOnly Property selectedTicker() As scrollTicker
        Get
            Return mobj_selectedTicker
        End Get
    End Property
    Private mobj_selectedTicker As scrollTicker
#End Region

#Region " message selectionn?  public access "
    ''' <value>
    ''' message slectionn? (s'il y en a)
    ''' </value>
    Public ReadOnly Property selectedMessage() As scrollMessage
        Get
            Return mobj_selectedMessage
        End Get
    End Property
    Private mobj_selectedMessage As scrollMessage
#End Region

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="aobj_scroller">Objet scroller ?? exploiter</param>
    Public Sub New(ByVal aobj_scroller As scroller)
        Me.scroller = aobj_scroller

        ' Il y a donc une s?curit? ? avoir une copie pour qu'un UserControl d?s?rieux
        ' ne puisse s?lectionner un autre scroller
        If Not aobj_scroller.selectedMessage Is Nothing Then
            If TypeOf aobj_scroller.selectedMessage Is scrollTicker Then
                Me.mobj_selectedTicker = aobj_scroller.selectedMessage
            Else
                Me.mobj_selectedMessage = aobj_scroller.selectedMessage
            End If
        End If

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        Me.BackColor = Color.Transparent
    End Sub
End Class
