Imports AdminReport

''' <summary>
''' The product's name, version, edition and configuration paths as the clean-up wizard reads them.
''' Each member hands on to the application layer's AppCommon, which holds the same information.
''' </summary>
Friend Class ProductInfo

    Public Enum AppType
        ProductionVersion
        EvaluationVersion
    End Enum

    Public Class VendorInformation
        Public Name As String
        Public LongName As String
        Public Version As String
    End Class

    Public Const ProductShortName As String = AppCommon.ProductAcronym

    Public Shared ProductVersion As String

    Public Shared ReadOnly Property ApplicationType() As AppType
        Get
            Return If(AppCommon.ProductInfo.IsEvaluation, AppType.EvaluationVersion, AppType.ProductionVersion)
        End Get
    End Property

    ''' <summary>The folder that holds the configuration file (AppCommon.CommonAppDataDirectory).</summary>
    Public Shared Property ApplicationConfigurationFilepath() As String
        Get
            Return AppCommon.CommonAppDataDirectory
        End Get
        Set(ByVal value As String)
            AppCommon.CommonAppDataDirectory = value
        End Set
    End Property

    ''' <summary>ARKSP2007Configuration.xml, which AppCommon.GetAppDataPath reads the data root from.</summary>
    Public Shared Property ConfigurationFilepath() As String
        Get
            Return AppCommon.ConfigurationFilePath
        End Get
        Set(ByVal value As String)
            AppCommon.ConfigurationFilePath = value
        End Set
    End Property

    Public Shared Function GetProductVersion() As String
        Return AppCommon.ProductInfo.ProductVersion
    End Function

    Public Shared Function GetProductDetails() As AppCommon.ProductDetails
        Return AppCommon.ProductInfo
    End Function

    Public Shared Function GetVendorInformation() As VendorInformation
        Dim info As New VendorInformation
        info.Name = AppCommon.ProductInfo.ProductName
        info.LongName = AppCommon.ProductInfo.ProductFullName
        info.Version = AppCommon.ProductInfo.ProductVersion
        Return info
    End Function

    ''' <summary>
    ''' Takes the product name and version that the log's banner shows from the program file, or
    ''' the built-in ones without it.
    ''' </summary>
    Public Shared Sub PrintBannerInErrorLogs(Optional ByVal versionInfo As FileVersionInfo = Nothing)
        If versionInfo Is Nothing Then
            AppCommon.SetDefaultProductInfo()
        Else
            AppCommon.SetProductInfoFromFile(versionInfo)
        End If
    End Sub

End Class
