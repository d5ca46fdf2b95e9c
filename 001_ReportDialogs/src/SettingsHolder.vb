''' <summary>
''' Holds one report context, created new on construction and replaceable through Options, which
''' hands back that same object.
''' </summary>
Public Class SettingsHolder

    Private mOptions As AppGlobals.ReportContext

    Public Sub New()
        mOptions = New AppGlobals.ReportContext()
    End Sub

    Public Property Options() As AppGlobals.ReportContext
        Get
            Return mOptions
        End Get
        Set(ByVal value As AppGlobals.ReportContext)
            mOptions = value
        End Set
    End Property

End Class
