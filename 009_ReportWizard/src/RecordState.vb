''' <summary>
''' Holds the display settings of one report record: label, tooltip, order, format, pattern, caption
''' and visibility. Label, Tooltip and Order can be set only from within the same assembly, while
''' the other four can be changed by any caller. Clone produces a separate copy carrying all seven
''' values, so a caller can edit one set of settings without touching the other.
''' </summary>
Public Class RecordState
    Implements ICloneable

    Private labelText As String
    Private tooltipText As String
    Private orderValue As Integer
    Private formatText As String
    Private patternText As String
    Private captionText As String
    Private isVisible As Boolean

    ''' <summary>
    ''' Four strings start empty; Pattern is left as Nothing, Visible starts False and Order starts
    ''' at zero.
    ''' </summary>
    Public Sub New()
        Me.labelText = String.Empty
        Me.tooltipText = String.Empty
        Me.orderValue = 0
        Me.formatText = String.Empty
        Me.captionText = String.Empty
    End Sub

    Public Property Label() As String
        Get
            Return labelText
        End Get
        Friend Set(ByVal value As String)
            labelText = value
        End Set
    End Property

    Public Property Tooltip() As String
        Get
            Return tooltipText
        End Get
        Friend Set(ByVal value As String)
            tooltipText = value
        End Set
    End Property

    Public Property Order() As Integer
        Get
            Return orderValue
        End Get
        Friend Set(ByVal value As Integer)
            orderValue = value
        End Set
    End Property

    Public Property Format() As String
        Get
            Return formatText
        End Get
        Set(ByVal value As String)
            formatText = value
        End Set
    End Property

    Public Property Pattern() As String
        Get
            Return patternText
        End Get
        Set(ByVal value As String)
            patternText = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return captionText
        End Get
        Set(ByVal value As String)
            captionText = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return isVisible
        End Get
        Set(ByVal value As Boolean)
            isVisible = value
        End Set
    End Property

#Region "ICloneable Members"

    ''' <summary>
    ''' Copies each value through its property, which reaches the Friend setters because the code
    ''' sits in the same class; strings are immutable, so the copy shares no changeable state with
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim o As New RecordState
        o.Format = Me.Format
        o.Order = Me.Order
        o.Tooltip = Me.Tooltip
        o.Label = Me.Label
        o.Pattern = Me.Pattern
        o.Caption = Me.Caption
        o.Visible = Me.Visible
        Return o
    End Function

#End Region

End Class
