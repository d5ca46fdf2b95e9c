Imports Pelvera.Office.Application

Namespace CleanupWizard
''' <summary>
''' Interface to activate a wizard.
''' </summary>
Friend Interface IWizardActivator

    ''' <summary>
    ''' Takes no arguments, so an implementer must already hold any state activation needs.
    ''' </summary>
    Sub Activate()

End Interface
End Namespace
