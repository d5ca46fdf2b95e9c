''' <summary>
''' Fills a splash form's labels from the identity returned by AppPaths.GetAppIdentity. The product
''' name and version are set when the form loads, and ShowLicenceText writes licence text chosen by
''' licence kind. Nothing is written to the licence label while the licence organization is empty.
''' </summary>
Public Class SplashScreen

   Public Sub ShowLicenceText()
      Dim _lictype As AppPaths.AppPaths.LicenceKind
      Dim objLic As AppPaths.AppPaths.AppIdentity = AppPaths.AppPaths.GetAppIdentity()
      ' The licence type is converted through Integer to LicenceKind, so a value outside the enum
      ' still converts, matches no Case and leaves the label unchanged.
      _lictype = CType(CInt(objLic.LicenceType), AppPaths.AppPaths.LicenceKind)
      With LicenceToLabel
         ' An empty organization skips every case, so LicenceToLabel keeps whatever text it
         ' already had.
         If AppPaths.AppPaths.GetAppIdentity().LicenceOrganization <> "" Then
            ' Trial kinds show the message, then the organization. Standard, CompanyWide and
            ' Consulting put the licensee first and the message last. NFR puts the message first.
            Select Case _lictype
               Case AppPaths.AppPaths.LicenceKind.Trial
                  .Text = AppPaths.AppPaths.GetAppIdentity().LicenceMessage & vbCrLf & "(" & _
                          AppPaths.AppPaths.GetAppIdentity().LicenceOrganization & ")"
               Case AppPaths.AppPaths.LicenceKind.TrialExpired
                  .Text = AppPaths.AppPaths.GetAppIdentity().LicenceMessage & vbCrLf & "(" & _
                          AppPaths.AppPaths.GetAppIdentity().LicenceOrganization & ")"
               Case AppPaths.AppPaths.LicenceKind.Standard, AppPaths.AppPaths.LicenceKind.CompanyWide
                  .Text = "This product is licensed to: " & AppPaths.AppPaths.GetAppIdentity().LicensedTo & vbCrLf & _
                          "(" & AppPaths.AppPaths.GetAppIdentity().LicenceOrganization & ")" & vbCrLf & _
                          AppPaths.AppPaths.GetAppIdentity().LicenceMessage
               Case AppPaths.AppPaths.LicenceKind.NFR
                  .Text = AppPaths.AppPaths.GetAppIdentity().LicenceMessage & vbCrLf & _
                          "This NFR version is licensed to: " & AppPaths.AppPaths.GetAppIdentity().LicensedTo & vbCrLf & _
                          "(" & AppPaths.AppPaths.GetAppIdentity().LicenceOrganization & ")"
               Case AppPaths.AppPaths.LicenceKind.Consulting
                  .Text = "This consulting version is licensed to: " & AppPaths.AppPaths.GetAppIdentity().LicensedTo & vbCrLf & _
                          "(" & AppPaths.AppPaths.GetAppIdentity().LicenceOrganization & ")" & vbCrLf & _
                          AppPaths.AppPaths.GetAppIdentity().LicenceMessage
            End Select
         End If
      End With
      ' Refresh repaints the form at once, so the new text appears even before control returns to
      ' the message loop.
      Me.Refresh()
   End Sub

   Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ApplicationLabel.Text = AppPaths.AppPaths.GetAppIdentity().ProductName
      Me.VersionLabel.Text = "Version: " & AppPaths.AppPaths.GetAppIdentity().ProductVersion
   End Sub

End Class
