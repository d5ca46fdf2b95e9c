' Carries one progress update, and which fields are filled depends on the constructor used: a code
' alone, text with an index, or a title with text. Fields the constructor does not set keep their
' defaults, Nothing for strings and 0 for integers. The property getters return the stored fields,
' and their setters do not change them.
Namespace AdminReport

    Public Class StatusEventArgs
        Inherits System.EventArgs

#Region " Declarations "

        Private _title As String

        Private _text As String

        Private _index As Integer

        Private _code As Integer

#End Region

#Region " Constructors "

        Public Sub New(ByVal value As Integer)
            _code = value
        End Sub

        ''' <summary>
        ''' The second argument is stored as Index. For example, New StatusEventArgs("Copying", 4)
        ''' gives Text "Copying" and Index 4, while Title stays Nothing.
        ''' </summary>
        Public Sub New(ByVal value As String, ByVal valueLength As Integer)
            _text = value
            _index = valueLength
            _code = Code
        End Sub

        Public Sub New(ByVal first As String, ByVal second As String)
            Try
                _title = first
                _text = second
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End Sub

#End Region

#Region " Properties "

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal newValue As String)
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal newValue As String)
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal newValue As Integer)
            End Set
        End Property

        Public Property Code() As Integer
            Get
                Return _code
            End Get
            Set(ByVal newValue As Integer)
            End Set
        End Property

#End Region

    End Class
End Namespace
