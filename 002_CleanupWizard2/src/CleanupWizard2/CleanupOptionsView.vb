Namespace CleanupWizard2
''' <summary>
''' The wizard's options page: what the CleanupProcess page removes. Save, which the navigator calls
''' on Next, hands the three choices to the shared state.
''' </summary>
Friend Class CleanupOptionsView
    Inherits Pelvera.Office.Application.UI.FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Set once by the constructor. Save writes the user's three choices into this object, so it
    ''' must be set before the navigator calls Save.
    ''' </summary>
    Private m_Frame As [Shared].SharedState
    Private ExportCheckBox As New CheckBox
    Private CleanupCheckBox As New CheckBox
    Private UninstallCheckBox As New CheckBox

    Friend Sub New(ByVal viewName As String, ByVal frame As [Shared].SharedState)
        MyBase.New(viewName)
        m_Frame = frame
        Me.Title = "Cleanup Options"
        Me.Description = "Select the information to remove from this computer"
        ' The call order sets the layout. AddOption places each box below the controls already on
        ' the view, so the options appear top to bottom in this order.
        AddOption(ExportCheckBox, "ExportCheckBox", "Delete the exported reports (with the clean-up below)")
        AddOption(CleanupCheckBox, "CleanupCheckBox", "Clean up the scheduled tasks, task settings, logs, power reports and the ARKSP database")
        AddOption(UninstallCheckBox, "UninstallCheckBox", "Delete the server settings and all ARKSP databases, and uninstall ARKSP")
    End Sub

    Private Sub AddOption(ByVal box As CheckBox, ByVal name As String, ByVal text As String)
        box.Name = name
        box.Text = text
        ' The top edge comes from the control count before the add. On an empty view, the boxes
        ' land at 12, 42 and 72, which leaves a 6 pixel gap between the 24 pixel rows. Any control
        ' added earlier pushes all three rows down.
        box.SetBounds(12, 12 + 30 * Controls.Count, 560, 24)
        Controls.Add(box)
    End Sub

    ''' <summary>
    ''' Reads the boxes when Save is called. An unchecked box writes False, so saving again after
    ''' the user goes back replaces the earlier choices.
    ''' </summary>
    Public Overrides Sub Save()
        m_Frame.DeleteExports = ExportCheckBox.Checked
        m_Frame.CleanUpTasks = CleanupCheckBox.Checked
        m_Frame.UninstallProduct = UninstallCheckBox.Checked
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on a page with no next view. Visual Basic's = treats a
            ' Nothing name the same as an empty one.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back and Next depend only on whether the navigator names a neighbouring view.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

End Class
End Namespace
