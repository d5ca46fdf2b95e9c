Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Interfaces
Imports Pelvera.Office.Application
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports __n04bfcd6a03f87c7baa9f3378
Module ProfileManagerEntry

    Public _errorLogWriter As IErrorLogWriter

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     The main entry point for the application
    ''' </summary>
    '''
    ''' <remarks>
    ''' 1. Set the XML file pathes
    ''' 2. Then create log file
    ''' 3. Set the status to 0.
    '''    store the enviroment command line args into strArguments
    '''    and check whether there are 3 arguments
    '''    Then Check whether the profile is exists or not
    '''    if not exist create the profile
    '''    else store the profile's new password
    ''' 4. Update the status and exit.
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    <STAThread()> _
    Sub Run()
        ' The exit code stays 0 unless a branch below sets it to 1, so a wrong argument count, a
        ' failed creation or any exception all end with exit code 0.
        Dim strStatus As Integer = 0
        Dim login As String = ""
        Dim loginPassword As String = ""

        AppEnvironment.StartupPath = System.Windows.Forms.Application.StartupPath
        'DATA FOLDER
        CommonApplicationDataFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Fabrikam\ARKSP2007")
        ConfigurationFile = IO.Path.Combine(CommonApplicationDataFolder, "ARKSP2007Configuration.xml")
        ConfigUserFilePath = GetCurrentUserDocumentPath()

        CreateDataDirectory()
        ' The log folder comes from ConfigUserFilePath, so that path must be set before this call.
        CreateErrorLogFile2(ConfigUserFilePath & "\Log")
        Try
            Dim strArguments() As String = Environment.GetCommandLineArgs()

            '3 arguments including in the program path
            If (strArguments.Length = 3) Then
                ' Index 0 holds the program path, so index 1 is the profile name and index 2 the
                ' commands.
                login = strArguments(1).ToString
                loginPassword = strArguments(2).ToString
                If Not IsProfileExists(login) Then
                    If (CreateProfile(login, loginPassword)) Then
                        strStatus = 1
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "Main", "Profile created successfully", strArguments(1))
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "Main", "Error in creating profile", "End")
                    End If
                Else
                    ' An existing profile counts as success once this call returns; if it throws,
                    ' the Catch runs and the status stays 0.
                    UpdateProfile(login, loginPassword)
                    strStatus = 1
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "Main", "Profile already exists", "End")
                End If
            Else
                ' Logs the count including the program path; a profile name alone gives 2.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "Main", "Arguments is not equal to three", strArguments.Length)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "Main", "In exception handler", exp.Message)
        Finally

        End Try

        ' Set outside the Try, so the code is written even after an exception: 1 means the profile
        ' was created or extended, 0 means it was not.
        Environment.ExitCode = strStatus
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Create Error Log File
    ''' 
    ''' </summary>
    ''' <param name="strErrorLogPath">Path for writing the error log file</param>
    '''
    ''' <remarks>
    ''' Write the Error log file with the parameters of product name, version, SharePoint version and product edition
    '''
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Function CreateErrorLogFile2(ByVal strErrorLogPath As String) As Boolean
        Try
            Dim errorLogHeaders As ArrayList = New ArrayList()
            _errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.OnePerDay)

            _errorLogWriter.ProductName = AppEnvironment.GetProductInfo().ProductName
            _errorLogWriter.ProductLongName = AppEnvironment.GetProductInfo().ProductLongName
            _errorLogWriter.ProductVersion = AppEnvironment.GetProductInfo().ProductVersion
            _errorLogWriter.GatewaySignalName = "ARKSP2007 Product Log Gateway"
            _errorLogWriter.EnableSignaling = True
            CreateErrorLogFile2 = True

            errorLogHeaders.Add(New LogHeader("Version of SharePoint service", AppEnvironment.GetSharepointVersion()))
            errorLogHeaders.Add(New LogHeader("Product Edition", AppEnvironment.GetProductInfo().ProductType))
            _errorLogWriter.LogHeaders = errorLogHeaders
            _errorLogWriter.ErrorLogPath = strErrorLogPath
            Return CreateErrorLogFile2

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKSPProfileManager", "CreateErrorLogFile()", exp.Message & "- Log file creation")
        End Try

        ' Reached only after an exception, so this function returns True on every path.
        Return True
    End Function

End Module
