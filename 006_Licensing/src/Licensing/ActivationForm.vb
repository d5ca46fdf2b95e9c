Option Strict Off
Option Explicit On
Namespace Licensing
Friend Class ActivationForm
	Public Message As String

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
End Class
End Namespace
