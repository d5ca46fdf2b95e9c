' Collects SharePoint helper routines for report code: checks that a URL names a web application,
' site, list, library or site collection, reads IIS, usage and audit settings, resolves user and
' group IDs, and turns change-log entries into readable text. The URL checks open an SPSite and
' SPWeb from the URL, test them and dispose both on every exit, logging failures and often showing
' a message box titled from AppConfiguration. CamlQueryBuilder nests Or elements so several
' workflow status columns are tested against one status code. UsageHitsProcessor takes usage
' tables from a log parser, reshapes them into month-year columns, bulk-copies them into SQL
' Server tables and then folds daily hits into the monthly columns, sharing its month ranges
' through the Shared blobHits map. GetHitsData is its entry point and fixes the order of those
' steps, while KnownColumnNames carries month headers from one run to the next.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

Imports Pelvera.Office.Application.Logging.ErrorLog
Imports Pelvera.Office.Application.Text

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Workflow

Public Class SharePointHelper
    ''' <summary>
    ''' Month-year column headers (three-letter month, hyphen, year) met by
    ''' ReplaceColumnNamesWithMonthName. Being Shared, the list outlives each UsageHitsProcessor, so
    ''' a run that excludes subwebs keeps only the month columns that an earlier run, or a header
    ''' with no source column, already recorded here. Nothing in the class clears it.
    ''' </summary>
    Public Shared KnownColumnNames As New ArrayList
    ''' <summary>
    ''' Together with SumColumnFilter this gates ConstructQueryToSumColumnValues: the column sum is
    ''' built only while both hold empty strings, which is their starting value; nothing in this
    ''' class assigns either of them.
    ''' </summary>
    Public Shared TotalHitsFilter As String = ""
    ''' <summary>
    ''' Second gate for the column sum; see TotalHitsFilter.
    ''' </summary>
    Public Shared SumColumnFilter As String = ""

    ''' <summary>
    ''' Returns True only when the URL, after a trailing slash is ensured, equals case-insensitively
    ''' the default-zone response URI of central administration or of an Online content web
    ''' application. Message boxes and log entries are produced only when ShowError is False, so
    ''' passing True makes every failure silent.
    ''' </summary>
    Public Shared Function ValidateWebApplicationUrl(ByVal lookForURL As String, Optional ByVal ShowError As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim sMsg As String

        Dim isvalidwebapp As Boolean = False
        Dim appCollection As SPWebApplicationCollection
        Dim strMatchAppPath As String


        ' Text appended to the connection-failure message further down; the error handler builds
        ' its own shorter version without the account hint.
        sMsg = "Please ensure the following:" & vbCrLf & vbCrLf & _
                    "- URL is a valid web application URL." & vbCrLf & _
                    "- web application is extended." & vbCrLf & _
                    "- Currently logged on user account must be an Application Pool user account or" & vbCrLf & _
                    "  must be a member of Administrators group in SharePoint Server and Database Server"

        ' An empty URL fails at once without a log entry; a URL of only spaces passes this test
        ' and is rejected by the scheme test instead.
        If lookForURL = "" Then
            If ShowError = False Then
                MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            Return False
        End If

        If Not (LCase(Trim(lookForURL)).StartsWith("http://") = True) And Not (LCase(Trim(lookForURL)).StartsWith("https://") = True) Then
            If ShowError = False Then
                MsgBox("Invalid URI. The format of the URL could not be determined.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidWebApplication()", "Invalid URI. The format of the URL could not be determined. - " & lookForURL)
            End If
            Return False
        End If


        strMatchAppPath = lookForURL
        ' GetResponseUri renders a root URI with a trailing slash, so one is added when missing;
        ' without it a URL typed without the slash would never equal any candidate.
        strMatchAppPath = IIf(strMatchAppPath.EndsWith("/") = True, strMatchAppPath, strMatchAppPath & "/")

        ' When the content service is unavailable the URL is reported as invalid instead of
        ' raising an error.
        If SPWebService.ContentService IsNot Nothing Then

            'Currently logged on user account requires at least one of the following privilege (if currently logged on user is a domain account and SharePoint application pool is running as Local System account (such as Network Service), domain account must be a member of Administrators group in SharePoint server and SQL server).

            '1. Application pool account (Highly recommended).
            '2. SharePoint Administrator 

            If LCase(SPAdministrationWebApplication.Local.GetResponseUri(SPUrlZone.Default).ToString) = LCase(strMatchAppPath) Then
                isvalidwebapp = True
            Else
                ' Only web applications whose Status is Online count; the first default-zone match
                ' ends the search, and other zones of an application are never compared.
                appCollection = SPWebService.ContentService.WebApplications
                For Each webapp As SPWebApplication In appCollection
                    If webapp.Status = SPObjectStatus.Online AndAlso (LCase(webapp.GetResponseUri(SPUrlZone.Default).ToString) = LCase(strMatchAppPath)) Then
                        isvalidwebapp = True
                        Exit For
                    End If
                Next
                appCollection = Nothing
            End If

        Else
            isvalidwebapp = False
        End If

        If isvalidwebapp = False Then
            If ShowError = False Then
                MsgBox("Unable to connect to '" & strMatchAppPath & "'. " & sMsg, MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidWebApplication()", "Unable to connect to '" & strMatchAppPath & "'. Please ensure the following: URL is a valid web application URL.")
            End If
        End If

        Return isvalidwebapp
        Exit Function
' Any runtime error from the object model jumps here; the user sees a short message and False is
' returned, so a farm access failure looks to callers the same as a URL that matched nothing.
ErrHandler:
        If ShowError = False Then
            MsgBox("Unable to connect to '" & strMatchAppPath & "'." & vbCrLf & _
                    "Please ensure the following:" & vbCrLf & _
                    "- URL is a valid web application URL." & vbCrLf & _
                    "- web application is extended.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidWebApplication()", Err.Description)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks that a URL names an existing web exactly. The web opened from the URL must have a
    ''' nonempty template and a Configuration other than -1, and its Url must equal the input, minus
    ''' one trailing slash, case-insensitively, so a URL resolving to an enclosing web fails.
    ''' Message boxes depend on isSiteAdministration being True; ShowError is not read. Scheme
    ''' failures and invalid results are logged whatever the flags.
    ''' </summary>
    Public Shared Function ValidateSiteUrl(ByVal lookForURL As String, Optional ByVal ShowError As Boolean = False, Optional ByVal isSiteAdministration As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim isValid As Boolean
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As Microsoft.SharePoint.SPSite = Nothing

        Dim sMsg As String = "Please ensure the following:" & vbCrLf & vbCrLf & _
                    "- Valid site URL" & vbCrLf & _
                    "- Basic rights (View Pages, Browse Directories) are enabled for the corresponding web application" & vbCrLf & _
                    "- Currently logged on user account has basic rights (View Pages, Browse Directories) in the respective site" & vbCrLf & _
                    "- Currently logged on user account must be an Application Pool user account or must be a member of" & vbCrLf & _
                    "  Administrators group in SharePoint Server and Database Server"

        If Trim(lookForURL) = "" Then
            If isSiteAdministration = True Then
                MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            Return False
        End If

        If Not (LCase(Trim(lookForURL)).StartsWith("http://") = True) And Not (LCase(Trim(lookForURL)).StartsWith("https://") = True) Then
            If isSiteAdministration = True Then
                MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidURL()", "Invalid URI. The format of the URL could not be determined. - " & lookForURL)
            Return False
        End If

        ' Exactly one trailing slash is dropped so the input lines up with web.Url in the
        ' comparison below: a URL ending in /site/ becomes one ending in /site.
        If lookForURL.EndsWith("/") = True Then
            lookForURL = Mid(lookForURL, 1, Len(lookForURL) - 1)
        End If


        site = New Microsoft.SharePoint.SPSite(Trim(lookForURL))
        web = site.OpenWeb
        ' A web with an empty template name or a Configuration value of -1 is rejected before the
        ' URL comparison is made.
        If web.WebTemplate = "" OrElse web.Configuration = -1 Then
            isValid = False
        Else
            isValid = True
        End If

        If isValid = True Then
            If LCase(web.Url.ToString) = LCase(lookForURL.ToString) Then
                isValid = True
            Else
                isValid = False
            End If
        End If


        ' Both objects are disposed before the result is reported and GC.Collect then forces a
        ' collection; the same cleanup is repeated in the handler because an exception can leave
        ' either object open.
        If Not (web Is Nothing) Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If Not (site Is Nothing) Then
            site.Dispose()
            site = Nothing
        End If
        GC.Collect()


        If isValid = False Then
            If isSiteAdministration = True Then
                MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidURL()", "Unable to connect to '" & Trim(lookForURL) & "'. Invalid URL.")
        End If

        Return isValid

        Exit Function
' Reached from any failure while opening the site or web; after cleanup it reports the same
' invalid-URL message and log entry as a plain mismatch and returns False.
ErrHandler:
        If Not (web Is Nothing) Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If Not (site Is Nothing) Then
            site.Dispose()
            site = Nothing
        End If
        If isSiteAdministration = True Then
            MsgBox("Please select or enter a valid URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
        End If
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidURL()", "Unable to connect to '" & Trim(lookForURL) & "'. Invalid URL.")
        Return False
    End Function

    ''' <summary>
    ''' Silent variant of the site check: True when the web opened from siteUrl has a nonempty
    ''' template and a Configuration other than -1, with no URL comparison and no message box.
    ''' Errors are logged with their number, description and the URL, then False is returned; an
    ''' empty siteUrl returns False without logging.
    ''' </summary>
    Public Shared Function IsValidWeb2(ByVal siteUrl As String) As Boolean
        On Error GoTo ErrHandler
        Dim web As SPWeb = Nothing
        Dim site As SPSite = Nothing

        If siteUrl = "" Then
            Return False
        End If
        Dim isValid As Boolean

        site = New Microsoft.SharePoint.SPSite(siteUrl)
        web = site.OpenWeb
        ' The web is closed and disposed in both branches before isValid is set, and the site
        ' right after, so no object stays open whichever branch runs.
        If web.WebTemplate = "" OrElse web.Configuration = -1 Then
            If (web Is Nothing) = False Then
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            isValid = False
        Else
            If (web Is Nothing) = False Then
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            isValid = True
        End If
        If (site Is Nothing) = False Then
            site.Dispose()
            site = Nothing
        End If
        Return isValid
        Exit Function
ErrHandler:
        If (web Is Nothing) = False Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If (site Is Nothing) = False Then
            site.Dispose()
            site = Nothing
        End If
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidWeb()", Err.Number & vbTab & Err.Description & vbTab & siteUrl)
        Return False
    End Function

    ''' <summary>
    ''' Checks that a URL is the root folder URL of a list. The web is opened from the URL itself,
    ''' each list's ParentWeb.Url joined by a slash to its RootFolder.Url is compared
    ''' case-insensitively with lookForURL as given, and the first match returns True after
    ''' disposal. Because the comparison uses the unmodified input, a list URL given with a trailing
    ''' slash never matches. Message boxes appear only when ShowError is False; log entries are
    ''' written regardless.
    ''' </summary>
    Public Shared Function ValidateListUrl(ByVal lookForURL As String, Optional ByVal ShowError As Boolean = False) As Boolean
        Dim sMsg As String
        Dim currWeb As Microsoft.SharePoint.SPWeb
        Dim currSite As Microsoft.SharePoint.SPSite = Nothing
        Dim spFetchListCollection As SPListCollection

        ' Errors raised by these input checks are logged and execution continues into the lookup
        ' below rather than returning.
        Try
            If Trim(lookForURL) = "" Then
                If ShowError = False Then
                    MsgBox("Please select or enter a valid url.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                End If
                Return False
            End If
            If Not (LCase(Trim(lookForURL)).StartsWith("http://") = True) And Not (LCase(Trim(lookForURL)).StartsWith("https://") = True) Then
                If ShowError = False Then
                    MsgBox("Invalid URI. The format of the URL could not be determined.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                End If
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidList()", "Invalid URI. The format of the URL could not be determined. - " & lookForURL)
                Return False
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidList()", ex.Message & " - " & lookForURL)
        End Try
        Dim strMatchListURL As String = lookForURL
        currWeb = Nothing
        Dim strWebURL As String = lookForURL 'Get Web URL from List URL


        sMsg = "Please ensure the following:" & vbCrLf & vbCrLf & _
                    "- Valid list URL" & vbCrLf & _
                    "- Basic rights (View Pages, Browse Directories) are enabled for the corresponding web application" & vbCrLf & _
                    "- Currently logged on user account has basic rights (View Pages, Browse Directories) in the respective site" & vbCrLf & _
                    "- Currently logged on user account must be an Application Pool user account or must be a member of" & vbCrLf & _
                    "  Administrators group in SharePoint Server and Database Server"


        Try

            ' The trimming, appending and cutting here end at the input without its trailing
            ' slash: a URL ending in /Lists/Tasks/ loses the slash, gets it back, and is then cut
            ' at that same slash. The SPSite is therefore opened on the list URL itself, and
            ' OpenWeb returns the web SharePoint resolves for it.
            strWebURL = strMatchListURL
            If strWebURL.EndsWith("/") = True Then
                strWebURL = Mid(strMatchListURL, 1, strMatchListURL.Length - 1) 'Remove last slash
            End If

            Dim strWebTitle As String = Mid(strWebURL, InStrRev(strWebURL, "/", -1, CompareMethod.Binary) + 1)


            If strWebURL.EndsWith("/") = False Then
                strWebURL += "/"
            End If
            strWebURL = Mid(strWebURL, 1, InStrRev(strWebURL, "/", -1, CompareMethod.Binary) - 1)
            currSite = New Microsoft.SharePoint.SPSite(strWebURL)
            currWeb = currSite.OpenWeb

            If (currWeb Is Nothing) = False Then

                spFetchListCollection = currWeb.Lists
                If spFetchListCollection Is Nothing = False Then
                    ' Lists are visited in collection order; on a match everything is disposed
                    ' here, because the early Return skips the cleanup below.
                    For Each spCurrList As SPList In spFetchListCollection
                        If LCase(spCurrList.ParentWeb.Url & "/" & spCurrList.RootFolder.Url) = LCase(lookForURL) Then
                            spFetchListCollection = Nothing
                            currWeb.Close()
                            currWeb.Dispose()
                            currWeb = Nothing
                            currSite.Dispose()
                            currSite = Nothing
                            Return True
                        End If
                    Next
                End If
            Else
                'There is no connection with this web
            End If

            ' No list matched, or the web was Nothing: cleanup, then the same failure message and
            ' log entry as for an exception, and False.
            If (currWeb Is Nothing) = False Then
                currWeb.Close()
                currWeb.Dispose()
                currWeb = Nothing
            End If
            If (currSite Is Nothing) = False Then
                currSite.Dispose()
                currSite = Nothing
            End If
            If ShowError = False Then
                MsgBox("Unable to connect to '" & Trim(lookForURL) & "'. " & sMsg, MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            spFetchListCollection = Nothing
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidList()", "Unable to connect to '" & Trim(lookForURL) & "'. Invalid list URL.")

            Return False
        Catch ex As Exception
            If ShowError = False Then
                MsgBox("Unable to connect to '" & Trim(lookForURL) & "'. " & sMsg, MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            End If
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidList()", ex.Message & vbTab & lookForURL)
            spFetchListCollection = Nothing
            If (currWeb Is Nothing) = False Then
                currWeb.Close()
                currWeb.Dispose()
                currWeb = Nothing
            End If
            If (currSite Is Nothing) = False Then
                currSite.Dispose()
                currSite = Nothing
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the Title of the web at weburl, an empty string when opening the site or web or
    ''' reading the title fails, and Nothing when weburl is empty. Under On Error Resume Next each
    ''' Err.Number test covers only the steps since the last Err.Clear, so the order of clear, call
    ''' and test must be kept.
    ''' </summary>
    Public Shared Function GetCentralAdminName2(ByVal weburl As String) As String
        On Error Resume Next
        Dim AdminAppName As String = Nothing
        If weburl <> "" Then
            Err.Clear()
            Dim site As SPSite = New Microsoft.SharePoint.SPSite(weburl)
            Dim web As SPWeb = Nothing
            ' OpenWeb is attempted only if the SPSite constructor raised nothing; a failed
            ' constructor leaves site as Nothing, which the Nothing test before Dispose allows
            ' for.
            If Err.Number = 0 Then web = site.OpenWeb

            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetCentralAdminName()", Err.Number & vbTab & Err.Description & vbTab & weburl)
                If (site Is Nothing) = False Then site.Dispose()
                Return ""
            End If
            Err.Clear()

            AdminAppName = web.Title
            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetCentralAdminName()", Err.Number & vbTab & Err.Description & vbTab & weburl)
                AdminAppName = ""
            End If
            If (web Is Nothing) = False Then
                web.Close()
                web.Dispose()
                web = Nothing
            End If
            If (site Is Nothing) = False Then
                site.Dispose()
                site = Nothing
            End If
        End If
        Return AdminAppName

    End Function

    ''' <summary>
    ''' Adds one for the web passed in and, recursively, one for every descendant to SubwebsCount,
    ''' which the caller must initialise: a web with two children, one of which has a child, adds 4.
    ''' Child webs are disposed after their subtree is counted; the web passed in stays the caller's
    ''' to dispose. An error is logged and ends that call, keeping the increments already made.
    ''' </summary>
    Public Shared Sub CountSubWebs(ByVal web As SPWeb, ByRef SubwebsCount As Long)
        On Error GoTo ErrHandler
        SubwebsCount = SubwebsCount + 1

        Dim subweb As SPWeb
        For Each subweb In web.Webs
            CountSubWebs(subweb, SubwebsCount)
            subweb.Close()
            subweb.Dispose()
        Next
        Exit Sub
ErrHandler:
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetSubWebsCount()", Err.Number & vbTab & Err.Description & vbTab & web.Url)
    End Sub

    ''' <summary>
    ''' Classifies a list as a document-style library. The three catalog templates and base template
    ''' 212 are excluded first; then document library, XML form and picture library templates, or a
    ''' runtime type name containing SPDocumentLibrary or SPPictureLibrary, count. The Or chain
    ''' mixes Booleans with InStr positions, and the result is nonzero, hence True, when any single
    ''' test holds. An error is logged and the function returns its default, False.
    ''' </summary>
    Private Shared Function IsLibrary(ByVal doclib As SPList) As Boolean
        On Error GoTo ErrHandler

        If doclib.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or doclib.BaseTemplate = SPListTemplateType.WebPartCatalog Or doclib.BaseTemplate = SPListTemplateType.WebTemplateCatalog Then
            Return False
        End If


        If doclib.BaseTemplate = 212 Then
            Return False
        End If

        If doclib.BaseTemplate = SPListTemplateType.DocumentLibrary Or doclib.BaseTemplate = SPListTemplateType.XMLForm Or InStr(doclib.GetType.ToString(), "SPDocumentLibrary") Or doclib.BaseTemplate = SPListTemplateType.PictureLibrary Or InStr(doclib.GetType.ToString(), "SPPictureLibrary") Then
            Return True
        End If

        Return False

        Exit Function
ErrHandler:
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsLibrary()", Err.Number & vbTab & Err.Description)
    End Function
    ''' <summary>
    ''' Decides whether a full list URL points to a library. The text before the last slash is taken
    ''' as the web URL, with one more segment cut when it ends in /lists, and the last segment is
    ''' the root folder name passed to FindListByRootFolder. A URL ending in /site/Lists/Tasks gives
    ''' the web ending in /site and the name Tasks; one ending in /site/Shared Documents gives the
    ''' same web and the name Shared Documents. Errors are logged and give False.
    ''' </summary>
    Public Shared Function IsValidLibraryUrl(ByVal strListName As String) As Boolean
        Dim objTargetList As SPList = Nothing
        Dim currWeb As SPWeb = Nothing
        Dim currSite As SPSite = Nothing
        Try
            Dim currWebURL As String = Mid(strListName, 1, InStrRev(strListName, "/", -1, CompareMethod.Binary) - 1)

            ' The slash appended here lets a web URL ending in /Lists, in any letter case, match
            ' the /lists/ test.
            If LCase(currWebURL & "/").EndsWith("/lists/") = True Then
                currWebURL = Mid(currWebURL, 1, InStrRev(currWebURL, "/", -1, CompareMethod.Binary) - 1)
            End If
            Dim currWebTitle As String = Mid(strListName, InStrRev(strListName, "/", -1, CompareMethod.Binary) + 1)
            currSite = New Microsoft.SharePoint.SPSite(currWebURL)
            currWeb = currSite.OpenWeb
            objTargetList = FindListByRootFolder(currWebTitle, currWeb)
            ' The web is closed before IsLibrary runs, which reads only the template and type of
            ' the list object already fetched; the Finally block then finds currWeb set to Nothing
            ' and disposes only the site.
            If (currWeb Is Nothing) = False Then
                currWeb.Close()
                currWeb.Dispose()
                currWeb = Nothing
            End If
            If Not objTargetList Is Nothing Then
                Dim result1 As Boolean
                result1 = IsLibrary(objTargetList)
                objTargetList = Nothing
                Return result1
            Else
                Return False
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidLibrary()", ex.Message & vbTab & strListName)
            Return False
        Finally
            If Not objTargetList Is Nothing Then objTargetList = Nothing
            If (currWeb Is Nothing) = False Then
                currWeb.Close()
                currWeb.Dispose()
                currWeb = Nothing
            End If
            If (currSite Is Nothing) = False Then
                currSite.Dispose()
                currSite = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the first list of the web whose root folder name equals strListName ignoring case,
    ''' or Nothing when none does. IncludeRootFolder is set before enumeration so root folder data
    ''' is loaded with the collection. On an exception the error is logged and Nothing is returned;
    ''' the web itself is never disposed here.
    ''' </summary>
    Public Shared Function FindListByRootFolder(ByVal strListName As String, ByVal web As SPWeb) As Microsoft.SharePoint.SPList
        Dim objListCollection As SPListCollection
        Try
            objListCollection = web.Lists
            objListCollection.IncludeRootFolder = True
            For Each objparentList As Microsoft.SharePoint.SPList In objListCollection
                If String.Compare(objparentList.RootFolder.Name, strListName, True) = 0 Then
                    objListCollection = Nothing

                    Return objparentList
                End If
            Next

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidLibrary()", Err.Number & vbTab & Err.Description & web.Url)
            objListCollection = Nothing
            Return Nothing
        Finally
            objListCollection = Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Decides whether a field is offered for reporting. Types in the first Case return False;
    ''' Note, Lookup and Recurrence have an empty Case and fall off the end, so they also give the
    ''' default False. Every other type is accepted when it is Calculated or User, or when it is
    ''' neither read-only nor hidden, and otherwise also falls off the end as False. An error is
    ''' logged and gives False.
    ''' </summary>
    Public Shared Function IsProperField2(ByVal spField As SPField) As Boolean
        On Error GoTo ErrHandler
        Select Case spField.Type
            Case SPFieldType.Invalid, SPFieldType.Integer, SPFieldType.Counter, SPFieldType.Computed, SPFieldType.Threading, SPFieldType.Guid, SPFieldType.GridChoice, SPFieldType.File, SPFieldType.Attachments, SPFieldType.ModStat, SPFieldType.Error
                Return False
            Case SPFieldType.Note, SPFieldType.Lookup, SPFieldType.Recurrence
            Case Else
                If spField.Type = SPFieldType.Calculated Or spField.Type = SPFieldType.User Or (spField.ReadOnlyField = False And spField.Hidden = False) Then
                    Return True
                End If
        End Select
        Exit Function
ErrHandler:
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsProperField()", Err.Number & vbTab & Err.Description)
    End Function

    Public Shared Function CheckIisLogging(ByVal webAppUrl As String, Optional ByVal LoggingSettingsInfo As String = "", Optional ByVal showMessage As Boolean = True, Optional ByRef iisInstanceID As Long = 0, Optional ByRef logPath As String = "", Optional ByRef iisObject As Object = Nothing, Optional ByRef currentServerName As String = "") As Boolean
        On Error Resume Next
        Dim bRes As Boolean = True
        Dim serverName As String = "LocalHost"

        Err.Clear()
        Dim webApp As Microsoft.SharePoint.Administration.SPWebApplication
        webApp = SPWebApplication.Lookup(New Uri(webAppUrl))

        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckIISLogging() - " & LoggingSettingsInfo, Err.Number & vbTab & Err.Description & "Open WebApplication - " & vbTab & webAppUrl)
            bRes = False
        Else
            Err.Clear()
            iisInstanceID = webApp.IisSettings.Item(SPUrlZone.Default).PreferredInstanceId


            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckIISLogging() - " & LoggingSettingsInfo, Err.Number & vbTab & Err.Description & "Get WebApplication Instance ID - " & vbTab & webAppUrl)
                bRes = False
            Else
                Dim strIISObjectPath As String = "IIS://" & serverName & "/" & "W3SVC" & "/" & iisInstanceID
                Err.Clear()
                iisObject = GetObject(strIISObjectPath, Nothing)
                If Err.Number <> 0 Then
                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckIISLogging() - " & LoggingSettingsInfo, Err.Number & vbTab & Err.Description & "Get IIS object - " & vbTab & webAppUrl)
                    bRes = False
                Else
                    ' A logtype other than 1 is logged. With showMessage True the user's Yes or No
                    ' becomes the result; with showMessage False the result stays True and the log
                    ' path is still read.
                    If iisObject.logtype <> 1 Then
                        If showMessage = True Then

                            Dim msgResult As MsgBoxResult = MsgBox("IIS logging is disabled. Do you want to generate the report with old log files?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                            If msgResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                                bRes = True
                            Else
                                bRes = False
                            End If
                        End If
                        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckIISLogging() - " & LoggingSettingsInfo, Err.Number & vbTab & Err.Description & "Logging not enabled - " & vbTab & webAppUrl)
                    End If

                    If bRes = True Then
                        Err.Clear()
                        logPath = iisObject.Get("LogFileDirectory")
                        If Err.Number <> 0 Then
                            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckIISLogging() - " & LoggingSettingsInfo, Err.Number & vbTab & Err.Description & "Get Path - " & vbTab & webAppUrl)
                            bRes = False
                        Else
                            ' The instance folder is appended: a LogFileDirectory of C:\Logs with
                            ' instance 2 gives C:\Logs\W3SVC2.
                            logPath = logPath & "\W3SVC" & iisInstanceID
                        End If
                    End If
                End If
            End If
            If (webApp Is Nothing) = False Then
                webApp = Nothing
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Reads the IIS instance ID of the web application at webAppUrl and, when the settings XML
    ''' file exists in the configured folder, loads it into dtLogPath. Two columns are added to the
    ''' caller's table, the table joins a new DataSet, ReadXml fills it, and dtLogPath is then set
    ''' to the DataSet's first table, which is that same table because it was added first. A missing
    ''' file leaves dtLogPath untouched and still returns True; False comes only from the lookup or
    ''' instance-ID steps.
    ''' </summary>
    Public Shared Function GetIisLogFilesPath(ByVal webAppUrl As String, ByRef dtLogPath As DataTable, Optional ByRef iisInstanceID As Long = 0) As Boolean
        On Error Resume Next

        Dim iisLogFilePathXmlFilePath As String
        Dim dS As DataSet
        Dim bRes As Boolean = True
        Err.Clear()

        Dim webApp As Microsoft.SharePoint.Administration.SPWebApplication
        webApp = SPWebApplication.Lookup(New Uri(webAppUrl))
        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetIISLogFilesPathFromXMLFile()", Err.Number & vbTab & Err.Description & "Open WebApplication - " & vbTab & webAppUrl)
            bRes = False
        Else
            Err.Clear()
            iisInstanceID = webApp.IisSettings.Item(SPUrlZone.Default).PreferredInstanceId

            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetIISLogFilesPathFromXMLFile()", Err.Number & vbTab & Err.Description & "Get WebApplication Instance ID - " & vbTab & webAppUrl)
                bRes = False
            End If

            If bRes = True Then
                iisLogFilePathXmlFilePath = Path.Combine(Path.Combine(AppConfiguration.ReportSettings.ARKSharepointDLLFolderPath, "ARKSPSettings"), "IISLogFilesDirectory.xml")
                dS = New DataSet("IISLogFilesPath")
                If File.Exists(iisLogFilePathXmlFilePath) = True Then
                    dtLogPath.Columns.Add("Front-end Web Server")
                    dtLogPath.Columns.Add("IIS log directory")
                    dS.Tables.Add(dtLogPath)
                    Dim readerSettings As New XmlReaderSettings
                    ' The reader refuses DTD processing and resolves no external resources while
                    ' the settings file is read.
                    readerSettings.DtdProcessing = DtdProcessing.Prohibit
                    readerSettings.XmlResolver = Nothing
                    Dim settingsReader As XmlReader = XmlReader.Create(iisLogFilePathXmlFilePath, readerSettings)
                    dS.ReadXml(settingsReader)
                    settingsReader.Close()
                    dtLogPath = dS.Tables(0)
                End If
                If (webApp Is Nothing) = False Then
                    dS.Dispose()
                    dS = Nothing
                    webApp = Nothing
                End If
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Normalises a cell value for display. DBNull becomes a single space; other values come back
    ''' unchanged unless ReplaceLineBreak is True, in which case each ampersand becomes a carriage
    ''' return, so A&amp;B becomes A, a carriage return, then B. An empty string, and Nothing, which
    ''' compares equal to an empty string, come back unchanged. An error is logged and Resume Next
    ''' carries on with the following statement.
    ''' </summary>
    Public Shared Function ReplaceDbNullWithValue(ByVal val As Object, Optional ByVal ReplaceLineBreak As Boolean = False) As Object
        On Error GoTo ErrHandler

        If IsDBNull(val) Then
            Return " "
        End If

        If ReplaceLineBreak = False Then
            Return val
        End If

        If val = "" Then Return val
        ReplaceDbNullWithValue = val.ToString.Replace("&", vbCr)
        Return ReplaceDbNullWithValue
        Exit Function
ErrHandler:
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "DBNVL()", Err.Number & vbTab & Err.Description)
        Resume Next
    End Function


    ''' <summary>
    ''' Returns True only when both LoggingEnabled and UsageProcessingEnabled of the administration
    ''' service's usage settings are True. Any other outcome, including a failure reading either
    ''' flag, which leaves that flag False, shows a message box unconditionally and logs; a failure
    ''' to reach the administration service logs but shows no message.
    ''' </summary>
    Public Shared Function CheckStsLogging() As Boolean
        On Error Resume Next
        Dim bLoggingEnabled As Boolean
        Dim bUsageProcessingEnabled As Boolean
        Dim checkSTSLoggingEnabled As Boolean = False

        Dim webService As New SPWebService

        Err.Clear()
        webService = SPWebService.AdministrationService

        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckSTSLogging() -  Get AdministrationService", Err.Number & vbTab & Err.Description)
            checkSTSLoggingEnabled = False
        Else
            Err.Clear()

            bLoggingEnabled = webService.UsageSettings.LoggingEnabled
            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckSTSLogging() - Check STS logging is enabled", Err.Number & vbTab & Err.Description)
                checkSTSLoggingEnabled = False
            End If

            Err.Clear()
            bUsageProcessingEnabled = webService.UsageSettings.UsageProcessingEnabled

            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckSTSLogging() - Check STS usage processing is enabled", Err.Number & vbTab & Err.Description)
                checkSTSLoggingEnabled = False
            End If

            If bLoggingEnabled = True And bUsageProcessingEnabled = True Then
                checkSTSLoggingEnabled = True
            Else
                MsgBox("This report requires STS logging to be enabled. Please refer 'Usage Analysis Reports' section in ARKSP help file for more details.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckSTSLogging()", Err.Number & vbTab & Err.Description & " - STS logging is not enabled.")
                checkSTSLoggingEnabled = False
            End If

            If Not webService Is Nothing Then
                webService = Nothing
            End If
        End If
        Return checkSTSLoggingEnabled
    End Function


    ''' <summary>
    ''' Tells whether the site collection at strsiteUrl audits the event named by strEventType. The
    ''' audit flags are expanded to names by AuditFlagsToString, the event name is mapped to a mask
    ''' by AuditNameToMask, and the mask's name is searched for in the expanded list. With flags 12
    ''' the list is Delete, View, so Audit - Page Visits, which maps to View, gives True. An unknown
    ''' event name maps to the zero mask, whose name AuditFlagsToString never writes, so it gives
    ''' False.
    ''' </summary>
    Public Shared Function CheckAuditSettings2(ByVal strsiteUrl As String, ByVal strEventType As String) As Boolean
        On Error Resume Next
        Dim strEventText As String
        Dim bSuccess As Boolean = False
        Dim currSite As SPSite = Nothing
        Dim currAudit As SPAudit = Nothing

        Dim bytMasked As SPAuditMaskType
        Err.Clear()

        currSite = New SPSite(strsiteUrl)
        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckAuditSettings() - Open site", Err.Number & vbTab & Err.Description)
            bSuccess = False
        ElseIf (currSite Is Nothing) = False Then
            currAudit = currSite.Audit
            If Err.Number <> 0 Then
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CheckAuditSettings() - Get Audit Info", Err.Number & vbTab & Err.Description)
                bSuccess = False
            Else
                With currAudit
                    strEventText = AuditFlagsToString(.AuditFlags)
                End With
                bytMasked = AuditNameToMask(strEventType)
                ' Splitting on comma and space matches the separator AuditFlagsToString writes,
                ' and IndexOf needs a whole-name match, so a partial name never counts.
                If Array.IndexOf(Split(strEventText, ", "), bytMasked.ToString) >= 0 Then
                    bSuccess = True
                Else
                    bSuccess = False
                End If
            End If
        End If

        If (currSite Is Nothing) = False Then
            currSite.Close()
            currSite.Dispose()
            currSite = Nothing
        End If
        If (currAudit Is Nothing) = False Then
            currAudit = Nothing
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Maps an audit report name to an SPAuditEventType. The names use two dash characters, a
    ''' hyphen in the earlier entries and an en dash in the item-level ones, and the text must match
    ''' exactly, dash included. Unmatched names return Nothing, the enum's zero value.
    ''' AuditNameToMask keeps the same names for masks, so both lists need changing together.
    ''' </summary>
    Public Shared Function AuditNameToEventType(ByRef auditEventText As String) As Microsoft.SharePoint.SPAuditEventType
        Dim auditType As SPAuditEventType = Nothing


        Select Case auditEventText
            Case "Audit - Page Visits", "Audit – Visited Items"
                auditType = SPAuditEventType.View
            Case "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit – Deleted Items"
                auditType = SPAuditEventType.Delete
            Case "Audit - Search"
                auditType = SPAuditEventType.Search
            Case "Audit - Group Created"
                auditType = SPAuditEventType.SecGroupCreate
            Case "Audit - Group Deleted"
                auditType = SPAuditEventType.SecGroupDelete
            Case "Audit - Group Member Added"
                auditType = SPAuditEventType.SecGroupMemberAdd
            Case "Audit - Group Member Deleted"
                auditType = SPAuditEventType.SecGroupMemberDel
            Case "Audit - Permissions Changed"
                auditType = SPAuditEventType.SecRoleBindUpdate
            Case "Audit - Permission Inheritance Changed"
                auditType = SPAuditEventType.SecRoleBindInherit
            Case "Audit - Permission Level Added"
                auditType = SPAuditEventType.SecRoleDefCreate
            Case "Audit - Permission Level Modified"
                auditType = SPAuditEventType.SecRoleDefModify
            Case "Audit - Permission Level Deleted"
                auditType = SPAuditEventType.SecRoleDefDelete
            Case "Audit – Updated Items"
                auditType = SPAuditEventType.Update
            Case "Audit – Copied Items"
                auditType = SPAuditEventType.Copy
            Case "Audit – Renamed Items"
                auditType = SPAuditEventType.Move
            Case "Audit – Checked-In Items"
                auditType = SPAuditEventType.CheckIn
            Case "Audit – Checked-Out Items"
                auditType = SPAuditEventType.CheckOut
            Case "Audit – Restored Items"
                auditType = SPAuditEventType.Undelete
            Case "Audit – Profile Changed"
                auditType = SPAuditEventType.ProfileChange
        End Select
        Return auditType
    End Function

    ''' <summary>
    ''' Returns the Name of the member in the web's role assignments whose ID equals the numeric
    ''' value of strPrincipalID, or the ID text itself when no member matches or the role
    ''' assignments cannot be read. Principals not listed in this web's role assignments therefore
    ''' come back as their ID.
    ''' </summary>
    Public Shared Function GetPrincipalById(ByRef webInst As SPWeb, ByRef strPrincipalID As String) As String
        On Error Resume Next
        Dim strPrincipal As String = ""


        Err.Clear()
        Dim spRoleAssment As SPRoleAssignment
        Dim spCurrUserRoleAssColl As SPRoleAssignmentCollection = webInst.RoleAssignments

        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetPrincipalByID() - Get Role Assignments", Err.Number & vbTab & Err.Description & vbTab & webInst.Url & vbTab & AppConfiguration.ReportSettings.LoginName)
        ElseIf (spCurrUserRoleAssColl Is Nothing) = False Then
            For Each spRoleAssment In spCurrUserRoleAssColl
                If CDbl(strPrincipalID) = spRoleAssment.Member.ID Then
                    strPrincipal = spRoleAssment.Member.Name
                    Exit For
                End If
            Next
        End If
        If strPrincipal = "" Then strPrincipal = strPrincipalID
        spCurrUserRoleAssColl = Nothing
        spRoleAssment = Nothing
        Return CStr(strPrincipal)

    End Function

    ''' <summary>
    ''' Resolves an ID to a site group name first and a site user name second, so when a group and a
    ''' user share an ID the group wins. Unlike GetPrincipalById it returns an empty string when
    ''' neither matches. Errors in the group search are ignored; errors in the user search are
    ''' logged.
    ''' </summary>
    Public Shared Function GetGroupOrUsernameById(ByRef webInst As SPWeb, ByRef sPrincipalId As String) As String
        Dim spGroupcol As SPGroupCollection
        Dim spGroup As SPGroup
        Dim spUserCol As SPUserCollection
        Dim strPrincipalName As String = ""
        Try
            spGroupcol = webInst.SiteGroups
            If Not (spGroupcol Is Nothing) Then
                For Each spGroup In spGroupcol
                    If CDbl(sPrincipalId) = spGroup.ID Then
                        strPrincipalName = spGroup.Name
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            If strPrincipalName = "" Then
                spUserCol = webInst.SiteUsers
                If Not (spUserCol Is Nothing) Then
                    For Each oUser As SPUser In spUserCol
                        If CDbl(sPrincipalId) = oUser.ID Then
                            strPrincipalName = oUser.Name
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetGrouporUsername() - Get Role Assignments", ex.Message)
        End Try


        Return strPrincipalName
    End Function

    ''' <summary>
    ''' Returns the login name of the user with ID strUserId in spUserCol. A failed lookup,
    ''' including a non-numeric ID, is logged and falls back to the ID text; an empty result or a
    ''' Nothing collection also gives the ID text. The -1 test runs after these fallbacks, so System
    ''' Account appears only when ID -1 was not resolved to a login name.
    ''' </summary>
    Public Shared Function GetUserById(ByRef spUserCol As SPUserCollection, ByRef strUserId As String) As String
        On Error Resume Next
        Dim strUserName As String = ""
        Err.Clear()


        If Not spUserCol Is Nothing Then
            strUserName = spUserCol.GetByID(CInt(strUserId)).LoginName
        End If
        If Err.Number <> 0 Then
            strUserName = strUserId
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetUserByID() - Get User using ID : " & strUserId, Err.Number & vbTab & Err.Description & vbTab & AppConfiguration.ReportSettings.ItemName & vbTab & AppConfiguration.ReportSettings.LoginName)
        End If
        If strUserName = "" Then strUserName = strUserId
        If strUserName = "-1" Then strUserName = "System Account"

        Return strUserName
    End Function

    ''' <summary>
    ''' Same pattern as GetUserById for groups, returning the group Name or, on failure or an empty
    ''' result, the ID text; there is no special case for -1.
    ''' </summary>
    Public Shared Function GetGroupById(ByRef spGroupCol As SPGroupCollection, ByRef strUserId As String) As String
        On Error Resume Next
        Dim strUserName As String = ""
        Err.Clear()

        If Not spGroupCol Is Nothing Then
            strUserName = spGroupCol.GetByID(CInt(strUserId)).Name
        End If
        If Err.Number <> 0 Then
            strUserName = strUserId
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetGroupByID() - Get group using ID : " & strUserId, Err.Number & vbTab & Err.Description & vbTab & AppConfiguration.ReportSettings.ItemName & vbTab & AppConfiguration.ReportSettings.LoginName)
        End If
        If strUserName = "" Then strUserName = strUserId

        Return strUserName
    End Function


    ''' <summary>
    ''' True only when the web opened from strsiteUrl is the root web of its site collection, so a
    ''' subsite URL fails. A failure always shows a message box and logs, with Err.Number still
    ''' holding any error raised while opening the site or web.
    ''' </summary>
    Public Shared Function IsValidSiteCollectionUrl(ByVal strsiteUrl As String) As Boolean
        On Error Resume Next
        Dim web As SPWeb = Nothing
        Dim site As SPSite = Nothing
        Dim isValid As Boolean = False
        Err.Clear()

        site = New Microsoft.SharePoint.SPSite(strsiteUrl)
        If Err.Number = 0 Then web = site.OpenWeb
        If Err.Number <> 0 Then
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidSiteCollectionURL() - Open Web", Err.Number & vbTab & Err.Description & vbTab & strsiteUrl)
            isValid = False
        ElseIf (web Is Nothing) = False Then


            If web.IsRootWeb = True Then
                isValid = True
            Else
                isValid = False
            End If
        End If

        If (web Is Nothing) = False Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If (site Is Nothing) = False Then
            site.Dispose()
            site = Nothing
        End If
        If isValid = False Then
            MsgBox("The entered URL '" & strsiteUrl & "' is not a valid site collection URL. Please enter a valid top level site collection URL.", MsgBoxStyle.Exclamation, AppConfiguration.ReportSettings.GetMessageOwner().Title)
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "IsValidSiteCollectionURL()", Err.Number & vbTab & Err.Description & vbTab & "'" & strsiteUrl & "' is not a valid site collection URL.")
        End If
        Return isValid

    End Function

    ''' <summary>
    ''' Expands an audit mask into SPAuditMaskType names, highest weight first, joined by comma and
    ''' space. Each weight from 8192 down to 1 is subtracted when the remaining value reaches it and
    ''' its paired name is added: 21 = 16 + 4 + 1 gives Update, View, CheckOut, and 0 gives an empty
    ''' string. bytMask is ByRef, so the caller's variable is left holding what remains after the
    ''' subtractions.
    ''' </summary>
    Public Shared Function AuditFlagsToString(ByRef bytMask As Double) As String
        Dim strEventText As String = ""

        ' A negative mask, such as the one for all events, keeps only its low flag bits.
        If bytMask < 0 Then bytMask = ((bytMask Mod 16384) + 16384) Mod 16384
        ' Worked case for the negative mask above: -1 Mod 16384 is -1, adding 16384 gives 16383,
        ' which passes every test below and lists all fourteen names.
        If bytMask >= 8192 Then
            bytMask = bytMask - 8192
            strEventText = strEventText & SPAuditMaskType.Search.ToString & ", "
        End If
        If bytMask >= 4096 Then
            bytMask = bytMask - 4096
            strEventText = strEventText & SPAuditMaskType.Move.ToString & ", "
        End If
        If bytMask >= 2048 Then
            bytMask = bytMask - 2048
            strEventText = strEventText & SPAuditMaskType.Copy.ToString & ", "
        End If
        If bytMask >= 1024 Then
            bytMask = bytMask - 1024
            strEventText = strEventText & SPAuditMaskType.Workflow.ToString & ", "
        End If
        If bytMask >= 512 Then
            bytMask = bytMask - 512
            strEventText = strEventText & SPAuditMaskType.Undelete.ToString & ", "
        End If
        If bytMask >= 256 Then
            bytMask = bytMask - 256
            strEventText = strEventText & SPAuditMaskType.SecurityChange.ToString & ", "
        End If
        If bytMask >= 128 Then
            bytMask = bytMask - 128
            strEventText = strEventText & SPAuditMaskType.SchemaChange.ToString & ", "
        End If
        If bytMask >= 64 Then
            bytMask = bytMask - 64
            strEventText = strEventText & SPAuditMaskType.ChildDelete.ToString & ", "
        End If
        If bytMask >= 32 Then
            bytMask = bytMask - 32
            strEventText = strEventText & SPAuditMaskType.ProfileChange.ToString & ", "
        End If
        If bytMask >= 16 Then
            bytMask = bytMask - 16
            strEventText = strEventText & SPAuditMaskType.Update.ToString & ", "
        End If
        If bytMask >= 8 Then
            bytMask = bytMask - 8
            strEventText = strEventText & SPAuditMaskType.Delete.ToString & ", "
        End If
        If bytMask >= 4 Then
            bytMask = bytMask - 4
            strEventText = strEventText & SPAuditMaskType.View.ToString & ", "
        End If
        If bytMask >= 2 Then
            bytMask = bytMask - 2
            strEventText = strEventText & SPAuditMaskType.CheckIn.ToString & ", "
        End If
        If bytMask >= 1 Then
            bytMask = bytMask - 1
            strEventText = strEventText & SPAuditMaskType.CheckOut.ToString & ", "
        End If

        ' The separator after the last name is cut off; with no names there is nothing to cut.
        If strEventText.EndsWith(", ") = True Then
            strEventText = Mid(strEventText, 1, Len(strEventText) - 2)
        End If
        Return strEventText
    End Function


    ''' <summary>
    ''' Maps an audit report name to the SPAuditMaskType that must be enabled for it. All group,
    ''' membership and permission names collapse to SecurityChange, and the deleted sites, lists and
    ''' items names share Delete. Unmatched names return the zero mask.
    ''' </summary>
    Public Shared Function AuditNameToMask(ByRef auditEventText As String) As SPAuditMaskType
        Dim auditType As SPAuditMaskType = Nothing

        Select Case auditEventText
            Case "Audit - Page Visits", "Audit – Visited Items"
                auditType = SPAuditMaskType.View
            Case "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit – Deleted Items"
                auditType = SPAuditMaskType.Delete
            Case "Audit - Search"
                auditType = SPAuditMaskType.Search
            Case "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                auditType = SPAuditMaskType.SecurityChange
            Case "Audit – Updated Items"
                auditType = SPAuditMaskType.Update
            Case "Audit – Copied Items"
                auditType = SPAuditMaskType.Copy
            Case "Audit – Renamed Items"
                auditType = SPAuditMaskType.Move
            Case "Audit – Checked-In Items"
                auditType = SPAuditMaskType.CheckIn
            Case "Audit – Checked-Out Items"
                auditType = SPAuditMaskType.CheckOut
            Case "Audit – Restored Items"
                auditType = SPAuditMaskType.Undelete
            Case "Audit – Profile Changed"
                auditType = SPAuditMaskType.ProfileChange
        End Select

        Return auditType
    End Function

    ''' <summary>
    ''' Returns the farm's global server language LCID through lcid together with True; on failure
    ''' it logs, sets lcid to 0 and returns False.
    ''' </summary>
    Public Shared Function TryGetLocaleId(ByRef lcid As Integer) As Boolean
        Try
            lcid = SPRegionalSettings.GlobalServerLanguage.LCID
            Return True
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetSharePointLocaleID()", ex.Message)
            lcid = 0
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses a description function by the full type name of an SPChange subclass. View changes
    ''' are worded by GetListChangeDescription, not GetViewChangeDescription. A type name not listed
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function GetChangeDescription(ByVal sType As String, ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strOperation As String = ""
        Select Case sType

            Case "Microsoft.SharePoint.SPChangeWeb"
                strOperation = GetSiteChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeList"
                strOperation = GetListChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeItem"
                strOperation = GetListItemChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeView"
                strOperation = GetListChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeFile"
                strOperation = GetFileChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeFolder"
                strOperation = GetFolderChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeField"
                strOperation = GetFieldChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeAlert"
                strOperation = GetAlertChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeUser"
                strOperation = GetUserChangeDescription(changeType)

            Case "Microsoft.SharePoint.SPChangeContentType"
                strOperation = GetContentTypeChangeDescription(changeType)
            Case "Microsoft.SharePoint.SPChangeGroup"
                strOperation = GetGroupChangeDescription(changeType)

        End Select
        Return strOperation
    End Function

    ''' <summary>
    ''' Describes a web change. The prefix assigned first survives only for cases that append the
    ''' enum name, as in Manage SharePoint site - Rename, and for change types not listed, which
    ''' return the bare prefix; every other listed case replaces it with a fixed sentence.
    ''' </summary>
    Public Shared Function GetSiteChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""

        strChangeType = "Manage SharePoint site - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "A SharePoint site is created"

            Case SPChangeType.AssignmentAdd
                strChangeType = "A Role Assignment is added to SharePoint site"


            Case SPChangeType.AssignmentDelete
                strChangeType = "A Role Assignment is deleted to SharePoint site"

            Case SPChangeType.Delete
                strChangeType = "A SharePoint site is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation, SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = "SharePoint site is restored from backup"
            Case SPChangeType.RoleAdd
                strChangeType = "Permisssion level is added to SharePoint site"
            Case SPChangeType.RoleDelete
                strChangeType = "Permisssion level is deleted from SharePoint site"
            Case SPChangeType.RoleUpdate
                strChangeType = "Permisssion level is updated from SharePoint site"
            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"
            Case SPChangeType.Update
                strChangeType = "SharePoint site is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' List counterpart of the web descriptions: Add, Delete, Restore, Update, SystemUpdate and
    ''' role-assignment changes get fixed sentences; membership, move, navigation, rename and
    ''' role-definition changes append the enum name to Manage list - , and unlisted types return
    ''' the bare prefix.
    ''' </summary>
    Public Shared Function GetListChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "Manage list - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "List is added"

            Case SPChangeType.AssignmentAdd
                strChangeType = "A Role Assignment is added to list"

            Case SPChangeType.AssignmentDelete
                strChangeType = "A Role Assignment is deleted from list"

            Case SPChangeType.Delete
                strChangeType = "List is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation, SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = "List is restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "List is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' Item-level wording. Rename has its own sentence here, and the Case Else makes every unlisted
    ''' change type read List is updated, so the List Item - prefix is returned only together with
    ''' an enum name.
    ''' </summary>
    Public Shared Function GetListItemChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "List Item - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "List item is added"

            Case SPChangeType.AssignmentAdd
                strChangeType = "A Role Assignment is added to list item"

            Case SPChangeType.AssignmentDelete
                strChangeType = "A Role Assignment is deleted from list item."

            Case SPChangeType.Delete
                strChangeType = "List item is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = "List item is renamed"

            Case SPChangeType.Restore
                strChangeType = "List item is restored from a backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "List item modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "List item is updated"
            Case Else
                strChangeType = "List is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' View wording, with View is updated for every unlisted type through the Case Else;
    ''' GetChangeDescription does not call this function.
    ''' </summary>
    Public Shared Function GetViewChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "View - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "View is added"

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = "View is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = "View is Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "View is updated"
            Case Else
                strChangeType = "View is updated"
        End Select

        Return strChangeType
    End Function
    ''' <summary>
    ''' Alerts distinguish only Add, Delete, SystemUpdate and Update; every other change type reads
    ''' Alert is updated.
    ''' </summary>
    Public Shared Function GetAlertChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "Alert - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "Alert is added"

            Case SPChangeType.Delete
                strChangeType = "Alert is deleted"

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "Alert is updated"
            Case Else
                strChangeType = "Alert is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' File changes are worded as attachments for Add, Delete and Update; Restore and the other
    ''' listed types keep the File - prefix, and unlisted types return the prefix alone.
    ''' </summary>
    Public Shared Function GetFileChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "File - "
        Select Case changeType
            Case SPChangeType.Add
                strChangeType = "Attachment is added"

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = "Attachment is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "Attachment is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' Folder changes always keep the Folder - prefix, followed by the enum name, or by a fixed
    ''' phrase for Restore and SystemUpdate.
    ''' </summary>
    Public Shared Function GetFolderChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "Folder - "
        Select Case changeType
            Case SPChangeType.Add
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = strChangeType & "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = strChangeType & changeType.ToString
        End Select

        Return strChangeType
    End Function
    ''' <summary>
    ''' Field changes read as site column sentences for Add, Delete and Update; other listed types
    ''' append to the Site column - prefix.
    ''' </summary>
    Public Shared Function GetFieldChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "Site column - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "Site column is created"

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = "Site column is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "Site column is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' Content type changes get fixed sentences for Add, Delete, SystemUpdate and Update, and the
    ''' prefix plus the enum name or a phrase otherwise.
    ''' </summary>
    Public Shared Function GetContentTypeChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "ContentType - "
        Select Case changeType

            Case SPChangeType.Add
                strChangeType = "Content type is created"

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = "Content type is deleted"

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = "Content Type is updated"
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' Group changes keep the Group - prefix in every listed case.
    ''' </summary>
    Public Shared Function GetGroupChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "Group - "
        Select Case changeType
            Case SPChangeType.Add
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = strChangeType & "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = strChangeType & changeType.ToString
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' User changes keep the User - prefix in every listed case; GetChangeDetails supplies the
    ''' login name separately as content.
    ''' </summary>
    Public Shared Function GetUserChangeDescription(ByVal changeType As Microsoft.SharePoint.SPChangeType) As String
        Dim strChangeType As String = ""
        strChangeType = "User - "
        Select Case changeType
            Case SPChangeType.Add
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentAdd
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.AssignmentDelete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Delete
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.MemberAdd, SPChangeType.MemberDelete, SPChangeType.MoveAway, SPChangeType.MoveInto, SPChangeType.Navigation
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Rename
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.Restore
                strChangeType = strChangeType & "Restored from backup"

            Case SPChangeType.RoleAdd
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleDelete
                strChangeType = strChangeType & changeType.ToString
            Case SPChangeType.RoleUpdate
                strChangeType = strChangeType & changeType.ToString

            Case SPChangeType.SystemUpdate
                strChangeType = strChangeType & "Modification executed by the system"

            Case SPChangeType.Update
                strChangeType = strChangeType & changeType.ToString
        End Select

        Return strChangeType
    End Function

    ''' <summary>
    ''' Fills the four ByRef outputs for one change entry. strOperation is always set from
    ''' GetChangeDescription; strContent, strUrl and strUser are set only by the branches that
    ''' handle the change's type and state, so values the caller passed in survive otherwise and
    ''' should be reset between calls. Any error is logged with the web URL and Resume Next
    ''' continues with the following statement, so one failing lookup leaves only its own outputs
    ''' unset.
    ''' </summary>
    Public Shared Sub GetChangeDetails(ByVal web As SPWeb, ByVal change As SPChange, ByVal spList As SPList, ByRef strContent As String, ByRef strUrl As String, ByRef strUser As String, ByRef strOperation As String)
        On Error GoTo ErrHandler

        Dim changeAlert As SPChangeAlert
        Dim changeContentType As SPChangeContentType
        Dim changeField As SPChangeField
        Dim changeFile As SPChangeFile
        Dim changeFolder As SPChangeFolder
        Dim changeGroup As SPChangeGroup
        Dim changeItem As SPChangeItem
        Dim changeList As SPChangeList
        Dim strChangeType As String = ""
        Dim changeUser As SPChangeUser
        Dim changeView As SPChangeView
        Dim spListCol As SPListCollection
        Dim strType As String = ""
        spListCol = Nothing


        changeList = Nothing
        changeItem = Nothing
        changeFile = Nothing
        changeFolder = Nothing
        changeAlert = Nothing
        changeField = Nothing
        changeView = Nothing
        changeGroup = Nothing
        changeUser = Nothing
        changeContentType = Nothing
        strChangeType = change.ChangeType.ToString
        strType = change.GetType.ToString

        strOperation = GetChangeDescription(strType, change.ChangeType)
        Select Case strType

            Case "Microsoft.SharePoint.SPChangeWeb"
                If change.ChangeType = Microsoft.SharePoint.SPChangeType.Add Then
                    strUser = web.Author.LoginName
                End If

            Case "Microsoft.SharePoint.SPChangeList"
                If change.ChangeType = SPChangeType.Add Then
                    strUser = spList.Author.LoginName
                Else
                    ' Changes other than Add report as user whatever the vti_modifiedby property
                    ' of the list's root folder holds when the report runs.
                    strUser = CStr(spList.RootFolder.Properties("vti_modifiedby"))
                End If

            Case "Microsoft.SharePoint.SPChangeItem"
                changeItem = CType(change, SPChangeItem)
                ' A deleted item is not fetched by ID, so for deletions only strOperation is
                ' filled.
                If change.ChangeType <> SPChangeType.Delete Then
                    Dim spFileItm As SPListItem
                    spFileItm = spList.GetItemById(changeItem.Id)
                    strContent = spFileItm.Name
                    strUrl = spFileItm.Url
                    If change.ChangeType = SPChangeType.Add Then
                        ' Author and Editor values are stored as an ID, a semicolon, a hash and
                        ' then the name; taking everything after the first hash turns 12;#Name
                        ' into Name. Text with no hash is kept whole, since InStr then returns 0.
                        strUser = Mid(spFileItm.Item("Author").ToString(), InStr(spFileItm.Item("Author").ToString(), "#") + 1)
                    Else
                        strUser = Mid(spFileItm.Item("Editor").ToString(), InStr(spFileItm.Item("Editor").ToString(), "#") + 1)
                    End If
                    spFileItm = Nothing
                End If
            Case "Microsoft.SharePoint.SPChangeFile"
                changeFile = CType(change, SPChangeFile)
                Dim oFile As SPFile
                oFile = web.GetFile(changeFile.UniqueId)
                If (oFile Is Nothing) = False Then
                    ' For a deleted file none of content, URL or user is set; for Add the file's
                    ' author is reported and otherwise its last modifier.
                    If (change.ChangeType <> Microsoft.SharePoint.SPChangeType.Delete) Then
                        strContent = oFile.Name
                        strUrl = oFile.Url
                    End If
                    If (change.ChangeType = Microsoft.SharePoint.SPChangeType.Add) Then
                        strUser = oFile.Author.LoginName
                    ElseIf (change.ChangeType <> Microsoft.SharePoint.SPChangeType.Delete) Then
                        strUser = oFile.ModifiedBy.LoginName
                    End If
                End If
            Case "Microsoft.SharePoint.SPChangeFolder"
                changeFolder = CType(change, SPChangeFolder)
                Dim oFolder As SPFolder = web.GetFolder(changeFolder.UniqueId)
                If (oFolder Is Nothing) = False Then
                    strContent = oFolder.Name
                    strUrl = oFolder.Url
                    If change.ChangeType = SPChangeType.Add Then
                        ' The folder's author comes from its list item field, as for items; other
                        ' changes read vti_modifiedby from the folder's properties, stripped after
                        ' the first hash in the same way.
                        strUser = Mid(oFolder.Item("Author").ToString(), InStr(oFolder.Item("Author").ToString(), "#") + 1)
                    Else
                        strUser = Mid(oFolder.Properties("vti_modifiedby").ToString, InStr(oFolder.Properties("vti_modifiedby").ToString, "#") + 1)
                    End If
                End If
            Case "Microsoft.SharePoint.SPChangeField"
                changeField = CType(change, SPChangeField)
                Dim spField As SPField = web.Fields(changeField.Id)
                strContent = spField.Title
            Case "Microsoft.SharePoint.SPChangeAlert"
                changeAlert = CType(change, SPChangeAlert)
                ' The alert is read from the list's parent web, so this branch needs spList; the
                ' alert's item name and URL end up as content and URL.
                Dim oAlert As SPAlert = spList.ParentWeb.Alerts(changeAlert.Id)
                If (oAlert Is Nothing) = False Then
                    strContent = oAlert.Title
                    strContent = oAlert.Item.Name
                    strUrl = oAlert.Item.Url
                    strUser = oAlert.User.LoginName
                End If
            Case "Microsoft.SharePoint.SPChangeView"
                changeView = CType(change, SPChangeView)
                Dim spView As SPView = spList.Views(changeView.Id)
                strContent = spView.Title
                strUrl = spView.Url
                ' View changes use the same root-folder vti_modifiedby attribution as list
                ' changes.
                strUser = CStr(spList.RootFolder.Properties("vti_modifiedby"))

            Case "Microsoft.SharePoint.SPChangeUser"
                changeUser = CType(change, SPChangeUser)
                strContent = web.SiteUsers.GetByID(changeUser.Id).LoginName

            Case "Microsoft.SharePoint.SPChangeContentType"
                changeContentType = CType(change, SPChangeContentType)
                Dim spContentType As SPContentType = web.ContentTypes(changeContentType.Id)
                strContent = spContentType.Name
            Case "Microsoft.SharePoint.SPChangeGroup"
                changeGroup = CType(change, SPChangeGroup)
                ' The group's owner is looked up among the site users by ID to give a login name.
                Dim spGroup As SPGroup = web.Groups.GetByID(changeGroup.Id)
                strContent = spGroup.Name
                strUser = web.SiteUsers.GetByID(spGroup.Owner.ID).LoginName
        End Select

        Exit Sub
ErrHandler:
        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetSPChangesDescription()", Err.Description, web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds CAML Where clauses that OR several workflow status columns, each compared as Int32
    ''' with one status code. compareVal is shared state written by SetChangeTypeID just before a
    ''' clause is assembled, so it holds the code of the last status passed in.
    ''' </summary>
    Friend Class CamlQueryBuilder
        ''' <summary>
        ''' Status code written into every Value element; it starts at 2 and keeps its last value
        ''' when a status other than the six handled below is passed.
        ''' </summary>
        Private Shared compareVal As Integer = 2

        ''' <summary>
        ''' Translates the workflow status into the integer the clause compares with: InProgress 2,
        ''' Completed 5, ErrorOccurred 3, NotStarted 0, FailedOnStart 1, StoppedByUser 4. Any other
        ''' value leaves compareVal unchanged.
        ''' </summary>
        Private Shared Sub SetChangeTypeID(ByVal currentValue As SPWorkflowStatus)
            Try
                If currentValue = SPWorkflowStatus.InProgress Then
                    compareVal = 2
                ElseIf currentValue = SPWorkflowStatus.Completed Then
                    compareVal = 5
                ElseIf currentValue = SPWorkflowStatus.ErrorOccurred Then
                    compareVal = 3
                ElseIf currentValue = SPWorkflowStatus.NotStarted Then
                    compareVal = 0
                ElseIf currentValue = SPWorkflowStatus.FailedOnStart Then
                    compareVal = 1
                ElseIf currentValue = SPWorkflowStatus.StoppedByUser Then
                    compareVal = 4
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetWorkFlowStatus()", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Turns the values of q, used as field names, into one Where clause. One name gives a
        ''' single Eq; more go to MakeCAMLByRecursive, which replaces the list's contents with
        ''' nested Or fragments until one is left. For names A, B, C the odd count repeats C, giving
        ''' Or(Eq A, Eq B) and Or(Eq C, Eq C), then one Or around both. Hashtable order is not
        ''' fixed, so name order in the output varies. An empty q ends in the Catch and returns an
        ''' empty string.
        ''' </summary>
        Friend Shared Function BuildStatusWhereClause(ByVal q As Hashtable, ByVal currentValue As SPWorkflowStatus) As String
            Dim arr As New ArrayList
            Dim sq As String = ""
            Try
                For Each key As String In q.Keys
                    arr.Add(q.Item(key))
                Next
                SetChangeTypeID(currentValue)
                If arr.Count = 1 Then
                    sq = "<Eq><FieldRef Name='" & arr(0) & "'/><Value Type='Int32'>" & compareVal & "</Value>" & "</Eq>"
                Else
                    MakeCAMLByRecursive(arr)
                    sq = arr(0)
                End If

                sq = "<Where>" & sq & "</Where>"
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "MakeCAMLQuery()", ex.Message)
            Finally
                If arr.Count > 0 Then arr.Clear()
                arr = Nothing
            End Try
            Return sq
        End Function

        ''' <summary>
        ''' First pairing round: the list passed in is emptied and refilled with Or elements, each
        ''' holding Eq tests for two neighbouring names, and an odd count repeats the last name so
        ''' every name is paired. The caller reads the result from the same ArrayList instance,
        ''' which is why it is cleared rather than replaced.
        ''' </summary>
        Private Shared Sub MakeCAMLByRecursive(ByVal arr As ArrayList)
            Dim listCount As Integer
            Dim keyVal As String
            Dim arr1 As New ArrayList
            listCount = 0
            keyVal = ""
            Try
                arr1.InsertRange(0, arr)
                arr.Clear()
                listCount = arr1.Count
                If listCount Mod 2 = 1 Then
                    arr1.Add(arr1(listCount - 1))
                End If

                listCount = arr1.Count

                ' index runs from 1 to the padded count and acts on even values only, pairing the
                ' zero-based positions index - 2 and index - 1.
                For index As Integer = 1 To listCount
                    If index Mod 2 = 0 Then
                        keyVal = "<Or><Eq><FieldRef Name='" & arr1(index - 2) & "'/><Value Type='Int32'>" & compareVal & "</Value>" & "</Eq><Eq><FieldRef Name='" & arr1(index - 1) & "'/><Value Type='Int32'>" & compareVal & "</Value>" & "</Eq></Or>"
                        arr.Add(keyVal)
                    End If
                Next

                If arr.Count > 1 Then
                    CombineCAMLByRecursive(arr)
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "MakeCAMLQuery()", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Repeats the pairing on finished fragments, wrapping each neighbouring pair in another
        ''' Or, until a single fragment is left. Five fragments become three, then two, then one,
        ''' each round padding an odd count with its last fragment.
        ''' </summary>
        Private Shared Sub CombineCAMLByRecursive(ByRef arr As ArrayList)
            Dim listCount As Integer
            Dim keyVal As String
            Dim arr1 As New ArrayList
            listCount = 0
            Try
                arr1.InsertRange(0, arr)
                arr.Clear()
                listCount = arr1.Count
                If listCount Mod 2 = 1 Then
                    arr1.Add(arr1(listCount - 1))
                End If

                listCount = arr1.Count

                For index As Integer = 1 To arr1.Count
                    If index Mod 2 = 0 Then
                        keyVal = "<Or>" & arr1(index - 2) & arr1(index - 1) & "</Or>"
                        arr.Add(keyVal)
                    End If
                Next

                If arr.Count > 1 Then
                    CombineCAMLByRecursive(arr)
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "MakeCAMLByRecursive()", ex.Message)
            End Try
        End Sub

    End Class
#Region "Usage Analysis Reports"
    ''' <summary>
    ''' Loads site or user usage data, stores monthly and daily hits in SQL Server tables on the
    ''' connection it is given, and folds daily hits into the monthly columns. GetHitsData drives
    ''' the steps in this order: month ranges are registered in blobHits, the monthly table is
    ''' reshaped and created, the daily table is normalised and created, and ProcessHits2 updates
    ''' the monthly table. The connection must already be open, and because ReleaseResources drops
    ''' the parser, a second GetHitsData call on the same instance finds no parser.
    ''' </summary>
    Public Class UsageHitsProcessor
        ''' <summary>
        ''' Source of the usage tables; GetUsageData is asked for Old (monthly) or Current (daily)
        ''' data for the report category and site URL.
        ''' </summary>
        Private logParser As New STSLogParser.LogParser
        Private reportCategory As Integer = 0
        Private reportType As String = ""
        Private siteUrl As String = ""
        ''' <summary>
        ''' Rollover date taken from the first row of the monthly data; until that is set it holds
        ''' the DateTime default. It fixes the base month column, the cut-off for daily rows and
        ''' which days count toward the rollover month.
        ''' </summary>
        Private changeDate As DateTime = Nothing
        ''' <summary>
        ''' Map from the text of a range's first date to the text of its last date, both written by
        ''' DateTime.ToString in the current culture and read back with CDate. It is Shared,
        ''' recreated by GetHitsData and set to Nothing by ReleaseResources, so every instance reads
        ''' and writes the same map.
        ''' </summary>
        Private Shared blobHits As Hashtable
        ''' <summary>
        ''' The caller's connection; this class never opens or closes it, and table creation and the
        ''' hits merge run only while its State is Open.
        ''' </summary>
        Private connSQLServer As SqlConnection
        ''' <summary>
        ''' Report category code; 3 selects the fixed monthly table name and, when a web application
        ''' URL was given, filtering of both tables by that URL.
        ''' </summary>
        Private usageCategoryType As Integer
        Private isIncludeSubWebs As Boolean
        Private webApplicationUrl As String
        ''' <summary>
        ''' Backing field of MonthlyTableName, filled when the monthly table is declared.
        ''' </summary>
        Public MonthlyTable As String = ""
        Public DailyTable As String = ""


        ''' <summary>
        ''' With this constructor webApplicationUrl stays empty, so DeleteDailyHitsRecords never
        ''' runs, whatever the category.
        ''' </summary>
        Public Sub New(ByVal url As String, ByVal report As Integer, ByVal sType As String, ByVal dCat As Integer, ByRef sqlCon As SqlConnection, ByVal isSubWebs As Boolean)
            reportCategory = report ' 0 for site and 1 for user
            reportType = sType ' For Old, Current
            siteUrl = url
            usageCategoryType = dCat
            isIncludeSubWebs = isSubWebs
            connSQLServer = sqlCon
        End Sub
        Public Sub New(ByVal url As String, ByVal report As Integer, ByVal sType As String, ByVal dCat As Integer, ByRef sqlCon As SqlConnection, ByVal isSubWebs As Boolean, ByVal webAppUrl As String)
            reportCategory = report ' 0 for site and 1 for user
            reportType = sType ' For Old, Current
            siteUrl = url
            webApplicationUrl = webAppUrl
            usageCategoryType = dCat
            isIncludeSubWebs = isSubWebs
            connSQLServer = sqlCon
        End Sub

        ''' <summary>
        ''' Clears the shared range map for every instance and drops the parser; GetHitsData calls
        ''' it in its Finally block.
        ''' </summary>
        Public Sub ReleaseResources()
            blobHits = Nothing
            logParser = Nothing
        End Sub

        ''' <summary>
        ''' For Old, the monthly usage table sets changeDate and the month ranges, is reshaped to
        ''' month-year columns and saved, then the current daily data is normalised and saved, and
        ''' ProcessHits2 merges daily into monthly hits. For any other reportType only the daily
        ''' table is built. Last Accessed Date arrives as text of month, day and year joined by
        ''' hyphens or slashes and is rewritten as DateTime text before use. Errors are logged and a
        ''' table name is still returned.
        ''' </summary>
        Public Function GetHitsData() As String
            Dim dt As New DataTable
            Dim dailyHits As New DataTable

            'reportType --- Old or Current
            Try
                If reportType = "Old" Then
                    dt = logParser.GetUsageData(reportCategory, "Old", siteUrl.Trim)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim dRow As DataRow = Nothing
                        dRow = dt.Rows(0)
                        If dRow IsNot Nothing AndAlso Not IsDBNull(dRow("Last Accessed Date")) Then

                            Dim dateParts() As String = Nothing
                            Dim monthStr As String = ""
                            monthStr = CStr(dRow("Last Accessed Date"))
                            ' The first part of the text is taken as the month, the second as the
                            ' day and the third as the year; text with neither separator leaves
                            ' dateParts as Nothing, and indexing it throws into the outer Catch,
                            ' ending the whole run.
                            If monthStr <> String.Empty Then
                                If monthStr.ToString.Contains("-") Then
                                    dateParts = monthStr.ToString.Split("-")
                                ElseIf monthStr.ToString.Contains("/") Then
                                    dateParts = monthStr.ToString.Split("/")
                                End If
                                Dim myDay As Integer = dateParts(1)
                                Dim myMonth As Integer = dateParts(0)
                                Dim myYear As Integer = dateParts(2)
                                Dim myDate As DateTime = New DateTime(myYear, myMonth, myDay)
                                If Not IsDBNull(myDate) Then
                                    changeDate = myDate
                                End If
                            End If

                            Dim dr As DataRow = Nothing
                            For newItem As Integer = 0 To dt.Rows.Count - 1
                                dr = Nothing
                                dr = dt.Rows.Item(newItem)
                                If dr IsNot Nothing Then


                                    If Not IsDBNull(dr("Last Accessed Date")) Then
                                        Dim MydateVal() As String = Nothing
                                        Dim strDate As String = ""
                                        strDate = CStr(dr("Last Accessed Date"))
                                        If strDate <> String.Empty Then
                                            If strDate.ToString.Contains("-") Then
                                                MydateVal = strDate.ToString.Split("-")
                                            ElseIf strDate.ToString.Contains("/") Then
                                                MydateVal = strDate.ToString.Split("/")
                                            End If
                                            Dim newDay As Integer = MydateVal(1)
                                            Dim newMonth As Integer = MydateVal(0)
                                            Dim newYear As Integer = MydateVal(2)

                                            Dim newDate As DateTime = New DateTime(newYear, newMonth, newDay)
                                            If Not IsDBNull(newDate) Then
                                                ' The cell is rewritten as DateTime text in the
                                                ' current culture, so the later CDate calls parse it
                                                ' in that same culture. AcceptChanges after each row
                                                ' leaves no pending edits in the table.
                                                dr("Last Accessed Date") = newDate.ToString
                                                dt.AcceptChanges()
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                            ' A fresh map is created before the rollover month is registered,
                            ' because RegisterMonth only adds to an existing map.
                            blobHits = New Hashtable
                            If Not IsDBNull(changeDate) Then
                                If (Not blobHits Is Nothing) AndAlso (Not blobHits.ContainsKey(changeDate.Month)) Then
                                    RegisterMonth(changeDate.Month, changeDate.Year, True) 'Registers the first and last date of the month
                                End If
                                ' Must follow the registration above:
                                ' ReplaceColumnNamesWithMonthName reads changeDate and registers
                                ' the months between today and the rollover month into the same
                                ' map.
                                dt = ReplaceColumnNamesWithMonthName(dt)
                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                    CreateHitsTable(reportType, dt) 'Monthly hits in db
                                    dailyHits = logParser.GetUsageData(reportCategory, "Current", siteUrl.Trim)
                                    If dailyHits IsNot Nothing AndAlso dailyHits.Rows.Count > 0 Then
                                        Dim drTemp As DataRow = Nothing
                                        For temp As Integer = 0 To dailyHits.Rows.Count - 1
                                            drTemp = Nothing
                                            drTemp = dailyHits.Rows.Item(temp)
                                            If drTemp IsNot Nothing Then
                                                If Not IsDBNull(drTemp("Last Accessed Date")) Then
                                                    Dim dateParts2() As String = Nothing
                                                    Dim monthStr2 As String = ""
                                                    monthStr2 = CStr(drTemp("Last Accessed Date"))
                                                    If monthStr2 <> String.Empty Then
                                                        If monthStr2.ToString.Contains("-") Then
                                                            dateParts2 = monthStr2.ToString.Split("-")
                                                        ElseIf monthStr2.ToString.Contains("/") Then
                                                            dateParts2 = monthStr2.ToString.Split("/")
                                                        End If
                                                        Dim myDay2 As Integer = dateParts2(1)
                                                        Dim myMonth2 As Integer = dateParts2(0)
                                                        Dim myYear2 As Integer = dateParts2(2)

                                                        Dim myDate2 As DateTime = New DateTime(myYear2, myMonth2, myDay2)

                                                        If Not IsDBNull(myDate2) Then
                                                            drTemp("Last Accessed Date") = myDate2.ToString
                                                            dailyHits.AcceptChanges()
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If

                                    Dim dtcurr As New DataTable
                                    ' Normalisation types the day columns as Int32 and Last
                                    ' Accessed Date as DateTime, so the generated table gets int
                                    ' and DateTime columns; the source table is disposed inside
                                    ' that call.
                                    dtcurr = NormalizeDailyTable(dailyHits)
                                    dailyHits = Nothing
                                    dailyHits = dtcurr.Copy
                                    If dailyHits IsNot Nothing AndAlso dailyHits.Rows.Count > 0 Then
                                        CreateHitsTable("Current", dailyHits) 'Daily hits in db
                                    End If
                                    ' Runs only after both tables exist, since it joins daily rows
                                    ' to monthly rows by page URL or user.
                                    ProcessHits2()
                                End If

                            Else
                                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetHits()", "Monthblob date is null.")
                            End If

                            dRow = Nothing
                        Else
                            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetHits()", "drow is nothing. _siteUrl: " & siteUrl)
                        End If
                    End If

                Else
                    dailyHits = logParser.GetUsageData(reportCategory, "Current", siteUrl.Trim)
                    If dailyHits IsNot Nothing AndAlso dailyHits.Rows.Count > 0 Then
                        Dim drTemp As DataRow = Nothing
                        For temp As Integer = 0 To dailyHits.Rows.Count - 1
                            drTemp = Nothing
                            drTemp = dailyHits.Rows.Item(temp)
                            If drTemp IsNot Nothing Then
                                If Not IsDBNull(drTemp("Last Accessed Date")) Then
                                    Dim dateParts As String() = Nothing
                                    Dim monthStr As String = ""
                                    monthStr = CStr(drTemp("Last Accessed Date"))
                                    If monthStr <> String.Empty Then
                                        If monthStr.ToString.Contains("-") Then
                                            dateParts = monthStr.ToString.Split("-")
                                        ElseIf monthStr.ToString.Contains("/") Then
                                            dateParts = monthStr.ToString.Split("/")
                                        End If
                                        Dim myDay As Integer = dateParts(1)
                                        Dim myMonth As Integer = dateParts(0)
                                        Dim myYear As Integer = dateParts(2)
                                        Dim myDate As DateTime = New DateTime(myYear, myMonth, myDay)
                                        If Not IsDBNull(myDate) Then
                                            drTemp("Last Accessed Date") = myDate.ToString
                                            dailyHits.AcceptChanges()
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    Dim dtCurrent As New DataTable
                    ' Current reports normalise and save whatever the parser returned, without the
                    ' row-count test that guards the daily table in the Old path.
                    dtCurrent = NormalizeDailyTable(dailyHits)
                    dailyHits = Nothing
                    dailyHits = dtCurrent.Copy
                    CreateHitsTable("Current", dailyHits)
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetHits()", ex.Message)
            Finally
                If Not dt Is Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
                If Not dailyHits Is Nothing Then
                    dailyHits.Dispose()
                    dailyHits = Nothing
                End If
                ReleaseResources()
            End Try

            If reportType = "Old" Then 'Because we need to return only monthly hits table name for weekly, daily usage report.
                Return MonthlyTableName
            Else
                Return DailyTableName
            End If
        End Function

        ''' <summary>
        ''' Merges daily hits into the monthly table. The key column is Page URL for category 0 and
        ''' User for category 1. Daily rows whose key already has a monthly row are added to their
        ''' month columns by CalculateHits; UpdateMonthlyHits then inserts keys seen only in the
        ''' daily table and sets their month columns. CalculateHits works only on keys present
        ''' before that insert, so each new key is handled once, by UpdateMonthlyHits.
        ''' </summary>
        Public Sub ProcessHits2()
            Dim dtpageUrls As DataTable = Nothing
            Dim dt As DataTable = Nothing
            Dim query As String = ""
            Try
                Dim pageurl As String
                pageurl = "Page URL"
                If reportCategory = 1 Then pageurl = "User"
                If connSQLServer.State = ConnectionState.Open AndAlso (Not String.IsNullOrEmpty(DailyTableName)) Then

                    ' IN against the monthly key column keeps only daily rows whose page URL or
                    ' user already has a monthly row.
                    dt = AppConfiguration.DatabaseHelper.SQLQueryForDataTable("Select * from " & DailyTableName & " WHERE [" & pageurl & "] in (select [" & pageurl & "] from " & MonthlyTableName & ")", connSQLServer, "ProcessHits()")
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        CalculateHits(dt, pageurl)
                    End If
                End If
                UpdateMonthlyHits(pageurl)

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ProcessHits()", ex.Message)
            Finally
            End Try

        End Sub
        ''' <summary>
        ''' Builds a SQL expression summing at most 12 Int32 columns of dt other than Total Hits, as
        ''' ([A]+[B]+...). When either shared filter is non-empty, or no column qualifies, the
        ''' result is (). A Nothing table ends in the Catch and returns an empty string, since And
        ''' evaluates both operands.
        ''' </summary>
        Private Function ConstructQueryToSumColumnValues(ByVal dt As DataTable) As String
            Dim queryStr As String = ""
            Dim i As Integer
            Try
                If dt IsNot Nothing And dt.Columns.Count > 0 Then
                    i = 1
                    If SharePointHelper.TotalHitsFilter = "" AndAlso SharePointHelper.SumColumnFilter = "" Then
                        For Each column As DataColumn In dt.Columns
                            If column.DataType.ToString = "System.Int32" AndAlso column.ColumnName <> "Total Hits" Then
                                If i <= 12 Then
                                    queryStr &= "[" & column.ColumnName & "]" & "+"
                                    i = i + 1
                                End If
                            End If
                        Next
                    End If
                    If queryStr.EndsWith("+") Then
                        queryStr = queryStr.Remove(queryStr.Length - 1)
                    End If
                    queryStr = "(" & queryStr & ")"
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ConstructQueryToSumColumnValues()", ex.Message)
            End Try
            Return queryStr
        End Function

        ''' <summary>
        ''' Handles keys new to the monthly table. AddDailyHitsToMonthlyHitsTable inserts them with
        ''' zero counts and returns their daily rows; then, for each registered range containing a
        ''' row's Last Accessed Date, the row's hits from the range start to that date are summed
        ''' and written with SET, since the row was just inserted with zeros. With a range starting
        ''' on the 1st and a row dated the 10th, day1 through day10 are summed. A closed connection
        ''' leaves the row table empty, so nothing is written.
        ''' </summary>
        Private Sub UpdateMonthlyHits(ByVal pageurl As String)

            Dim dtExistingData As New DataTable
            Dim strDailyHitsValue, strMonthlyHitsValue, strlastload, columnName As String
            Dim strquery As String
            Dim updateDateTime As String
            strDailyHitsValue = ""
            strMonthlyHitsValue = ""
            strlastload = ""
            columnName = ""

            Try

                If connSQLServer.State = ConnectionState.Open Then
                    AddDailyHitsToMonthlyHitsTable(pageurl, dtExistingData)
                End If
                If Not blobHits Is Nothing Then
                    For Each key As String In blobHits.Keys

                        strDailyHitsValue = key
                        strMonthlyHitsValue = blobHits(key)
                        ' The month header is rebuilt from the range's start date so it matches
                        ' the month-year column names of the monthly table.
                        columnName = GetMonthName(CDate(strDailyHitsValue).Month) & "-" & CDate(strDailyHitsValue).Year

                        For Each dr As DataRow In dtExistingData.Rows

                            strlastload = CStr(dr(pageurl))
                            updateDateTime = ""
                            updateDateTime = CStr(dr("Last Accessed Date"))
                            ' Both range ends are inclusive; a row outside every range keeps its
                            ' zeros.
                            If CDate(updateDateTime) >= CDate(strDailyHitsValue) AndAlso CDate(updateDateTime) <= CDate(strMonthlyHitsValue) Then
                                Dim newDiff As Integer = 1
                                newDiff = CDate(updateDateTime).Subtract(CDate(strDailyHitsValue)).Days + 1
                                Try
                                    Dim calcHitValue As Integer = 0
                                    Dim selectQuery As String = ""
                                    calcHitValue = ConstructCalculationQuery(dr, newDiff)
                                    'Update for records where Page Url or User Id exists
                                    strquery = "UPDATE " & MonthlyTableName & " SET [" & columnName & "]=" & calcHitValue & " WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload)
                                    AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strquery, connSQLServer, "")
                                    strquery = ""
                                Catch ex As Exception
                                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UpdateMonthlyHitsWithDailyHits2()-1", ex.Message)
                                End Try
                                newDiff = 0
                            End If
                            strlastload = ""
                        Next
                        columnName = ""
                        strDailyHitsValue = ""
                        strMonthlyHitsValue = ""
                    Next
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UpdateMonthlyHitsWithDailyHits2()-2", ex.Message)
            Finally
                If dtExistingData IsNot Nothing Then
                    dtExistingData.Dispose()
                    dtExistingData = Nothing
                End If
            End Try


        End Sub
        ''' <summary>
        ''' Inserts daily rows whose key is absent from the monthly table and hands those daily rows
        ''' back through dtExistingData. The whole monthly table is loaded through an adapter whose
        ''' command builder supplies the INSERT; each new row takes the first three daily values by
        ''' position, which are Web URL, the key column and Last Accessed Date in both tables, and
        ''' zero for every other column. Update runs after each Add and sends only rows still in the
        ''' Added state, so earlier rows are not inserted twice.
        ''' </summary>
        Private Sub AddDailyHitsToMonthlyHitsTable(ByVal pageurl As String, ByRef dtExistingData As DataTable)
            Dim dt As New DataTable
            Dim da As SqlDataAdapter = Nothing
            Dim cb As SqlCommandBuilder = Nothing

            Try

                da = New SqlDataAdapter("Select * from " & MonthlyTableName, connSQLServer)
                If da IsNot Nothing Then
                    cb = New SqlCommandBuilder(da)
                    da.InsertCommand = cb.GetInsertCommand()
                    da.Fill(dt)
                    ' NOT IN against the monthly key column selects exactly the complement of the
                    ' rows ProcessHits2 passes to CalculateHits.
                    dtExistingData = AppConfiguration.DatabaseHelper.SQLQueryForDataTable("Select * from " & DailyTableName & " where [" & pageurl & "] not in (select [" & pageurl & "] from " & MonthlyTableName & ")", connSQLServer, "AddDailyHitsIntoMonthlyHitsTable()")
                    If dtExistingData IsNot Nothing AndAlso dtExistingData.Rows.Count > 0 Then
                        Dim myRow As DataRow
                        Dim myItemArr() As Object
                        Dim newRowAdded As DataRow
                        For Each myRow In dtExistingData.Rows
                            myItemArr = myRow.ItemArray
                            newRowAdded = dt.NewRow
                            If myItemArr IsNot Nothing AndAlso myItemArr.Length > 0 Then
                                Try
                                    newRowAdded(0) = myItemArr(0)
                                    newRowAdded(1) = myItemArr(1)
                                    newRowAdded(2) = myItemArr(2)
                                    For i As Integer = 3 To dt.Columns.Count - 1
                                        ' Every month column and Total Hits of a new row start at
                                        ' 0; UpdateMonthlyHits fills month columns afterwards.
                                        newRowAdded(i) = 0
                                    Next
                                    dt.Rows.Add(newRowAdded)
                                    newRowAdded = Nothing
                                    da.Update(dt)
                                Catch ex As Exception
                                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "AddPageUrlsIntoMonthlyHitsTable()-1", ex.Message)
                                End Try

                                myItemArr = Nothing
                            End If

                        Next
                    End If
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "AddPageUrlsIntoMonthlyHitsTable()-2", ex.Message)
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
                If da IsNot Nothing Then
                    da.Dispose()
                    da = Nothing
                End If
                If cb IsNot Nothing Then
                    cb.Dispose()
                    cb = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Removes daily rows dated before changeDate; the date is written in the sortable s format
        ''' so SQL Server reads it the same way whatever its language setting.
        ''' </summary>
        Private Sub DeleteDailyHitsRecordsSinceRollOverDate()
            Dim strQuery As String = ""
            Try
                strQuery = "Delete from " & DailyTableName & " where [Last Accessed Date]<'" & changeDate.ToString("s") & "'"
                AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strQuery, connSQLServer, "")
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "DeleteDailyHitsRecordsSinceRollOverDate()", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Removes rows of the given table whose Page URL does not start with the web application
        ''' URL followed by a slash; apostrophes in the URL are doubled so the string literal stays
        ''' well formed. The Page URL column name is used for both tables.
        ''' </summary>
        Private Sub DeleteDailyHitsRecords(ByVal dailyHitTable As String)
            Dim strQuery As String = ""
            Try
                strQuery = "Delete from " & dailyHitTable & " where [Page URL] not like '" & webApplicationUrl.Replace("'", "''") & "/%' "
                AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strQuery, connSQLServer, "")
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("SiteReportCategory", "DeleteDailyHitsRecordsSinceRollOverDate()", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Adds daily hits to monthly rows that already exist. For each registered range and each
        ''' daily row inside it, day1 through dayN are summed, N being the days from the range start
        ''' to the row's date plus one, and the sum is added to that month's column; the row's Last
        ''' Accessed Date is then copied to the monthly table. The arithmetic treats day1 as the
        ''' row's own date and each higher dayN as one day earlier.
        ''' </summary>
        Private Sub CalculateHits(ByRef dt As DataTable, ByVal pageurl As String)

            Dim tempMonthVal As Boolean
            Dim strDailyHitsValue, strMonthlyHitsValue, strlastload, strquery, columnName, updateDateTime As String
            strDailyHitsValue = ""
            strMonthlyHitsValue = ""
            strlastload = ""
            columnName = ""
            Dim newRowMonthFlag As Integer = 0
            updateDateTime = ""
            strquery = ""
            tempMonthVal = False
            Dim count As Integer = 0

            Try
                If Not blobHits Is Nothing Then
                    For Each key As String In blobHits.Keys
                        strDailyHitsValue = key 'date
                        strMonthlyHitsValue = blobHits(key) 'hit
                        For Each dr As DataRow In dt.Rows
                            strlastload = ""
                            columnName = ""
                            strlastload = CStr(dr(pageurl)) 'Page urls[list title - for doc libs/ site url -for web level] or User ids
                            columnName = GetMonthName(CDate(strDailyHitsValue).Month) & "-" & CDate(strDailyHitsValue).Year
                            updateDateTime = ""
                            updateDateTime = CStr(dr("Last Accessed Date"))
                            Try
                                tempMonthVal = False
                                ' A row whose date cannot be parsed is logged and treated as
                                ' outside the range, so the loop carries on.
                                If CDate(updateDateTime) >= CDate(strDailyHitsValue) AndAlso CDate(updateDateTime) <= CDate(strMonthlyHitsValue) Then
                                    tempMonthVal = True
                                End If
                            Catch ex As Exception
                                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UpdateMonthlyHitsWithDailyHits1()-can proceed", ex.Message)
                            End Try
                            If tempMonthVal = True Then
                                Dim newDiffNew As Integer = 1
                                newDiffNew = CDate(updateDateTime).Subtract(CDate(strDailyHitsValue)).Days + 1
                                count = 0
                                count = ConstructCalculationQuery(dr, newDiffNew)
                                strquery = ""
                                ' The batch reads the cell into @v1, adds the sum to it, or starts
                                ' from the sum when the cell is NULL, and writes the result back
                                ' to the row with this key.
                                strquery = " Declare @v1 int SELECT @v1=[" & columnName & "] from " & MonthlyTableName & " WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload) & " IF @v1 is not null SET @v1=(@v1+" & count & ")  Else SET @v1=" & count & " UPDATE " & MonthlyTableName & " SET [" & columnName & "]=@v1 WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload)

                                AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strquery, connSQLServer, "")
                                strquery = ""
                                Dim newDailyDate As Date = CDate(dr("Last Accessed Date"))
                                ' The monthly row's Last Accessed Date moves to the daily row's
                                ' date, written in the sortable s format.
                                strquery = " UPDATE " & MonthlyTableName & " SET [Last Accessed Date]='" & newDailyDate.ToString("s") & "' WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload)
                                AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strquery, connSQLServer, "UpdateMonthlyHitswWithDailyHits1- Updating daily date 2")
                                newDiffNew = 0
                            End If
                            ' newRowMonthFlag is raised after the first range's pass, so this
                            ' block runs once per row whatever the number of ranges. It catches
                            ' rows dated in a later month and under 31 days after changeDate, and
                            ' adds the days from changeDate to its month end to changeDate's month
                            ' column. With changeDate on day 25 of a 30-day month and a row on day
                            ' 3 of the next, monthFirstDay is 4 and monthLastDay (30 - 25) + 4 =
                            ' 9, so day4 to day9, the six days 25 to 30, are added.
                            If newRowMonthFlag = 0 Then
                                Try
                                    If CDate(updateDateTime) > changeDate Then
                                        If CDate(updateDateTime).Subtract(changeDate).Days < 31 AndAlso CDate(updateDateTime).Month > changeDate.Month Then
                                            Dim monthFirstDay As Integer = 1
                                            Dim monthLastDay As Integer = 1
                                            monthFirstDay = CDate(updateDateTime).Day + 1
                                            monthLastDay = GetLastDateOfMonth(changeDate).Subtract(changeDate).Days + monthFirstDay
                                            columnName = ""
                                            columnName = GetMonthName(changeDate.Month) & "-" & changeDate.Year
                                            count = 0
                                            count = ConstructCalculationQueryToUpdate(dr, monthFirstDay, monthLastDay)
                                            strquery = ""
                                            strquery = " Declare @v1 int SELECT @v1=[" & columnName & "] from " & MonthlyTableName & " WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload) & " if @v1 is not null set @v1=(@v1+" & count & ") Else SET @v1=" & count & " UPDATE " & MonthlyTableName & " SET [" & columnName & "]=@v1 WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload)

                                            AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strquery, connSQLServer, "")
                                            Dim newDate As Date = CDate(dr("Last Accessed Date"))
                                            strquery = ""
                                            Dim d As String = CStr(CDate(updateDateTime))
                                            strquery = " UPDATE " & MonthlyTableName & " SET [Last Accessed Date]='" & newDate.ToString("s") & "' WHERE [" & pageurl & "]=" & StringFormat.Quotes(strlastload)
                                            AppConfiguration.DatabaseHelper.ExecuteSQLQuery(strquery, connSQLServer, "UpdateMonthlyHitswWithDailyHits1- Updating daily date 2------->")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UpdateMonthlyHitsWithDailyHits1()-1", ex.Message)
                                End Try
                            End If
                        Next
                        newRowMonthFlag = newRowMonthFlag + 1
                        strDailyHitsValue = ""
                        strMonthlyHitsValue = ""

                    Next
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UpdateMonthlyHitsWithDailyHits1()-2", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Renames the monthly source columns to month-year headers and builds a new table of Web
        ''' URL, the source's second column, Last Accessed Date and one Int32 column per header,
        ''' each defaulting to 0. Total Hits maps to itself, Month01, Month02 and on to the current
        ''' month and those before it down to, but not including, changeDate's month, Month1 to
        ''' changeDate's month, and Month2 to Month31 to each earlier month in turn. The input table
        ''' is disposed before returning.
        ''' </summary>
        Private Function ReplaceColumnNamesWithMonthName(ByVal dt As DataTable) As DataTable
            Dim dtFinal As New DataTable
            Dim newDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Try
                Dim today As DateTimeOffset = Now.Date
                Dim temp As Integer
                Dim monthColumnKey As String
                Dim monthColumnValue As String
                Dim monthDay As DateTime
                newDic.Add("Total Hits", "Total Hits")
                If today.Month <> changeDate.Month Then
                    temp = 0
                    If today > CDate(changeDate) Then
                        ' Each month between today and the rollover month is also registered in
                        ' blobHits as a full-month range. With today two months after changeDate's
                        ' month, Month01 is this month, Month02 the previous one, and the loop
                        ' stops at changeDate's month, which Month1 takes.
                        While today.Month <> changeDate.Month
                            temp = temp + 1
                            newDic.Add("Month0" & temp, GetMonthName(today.Month) & "-" & today.Year)
                            RegisterMonth(today.Month, today.Year, False)
                            today = today.AddMonths(-1)
                        End While
                    End If
                End If

                newDic.Add("Month1", GetMonthName(changeDate.Month) & "-" & changeDate.Year)

                For i As Integer = 2 To 31
                    Try
                        monthDay = changeDate.AddMonths(-(i - 1))
                        monthColumnKey = ""
                        monthColumnValue = ""
                        monthColumnKey = "Month" & i
                        monthColumnValue = GetMonthName(monthDay.Month) & "-" & monthDay.Year
                        If Not newDic.ContainsKey(monthColumnKey) Then
                            newDic.Add(monthColumnKey, monthColumnValue)
                        End If
                    Catch ex As Exception
                        ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ReplaceColumnNamesWithMonthName()-1", ex.Message)
                    End Try
                Next
                If dt IsNot Nothing Then
                    Dim firstExtensionCol As String = ""
                    ' The second source column, the page URL or user key, keeps its own name in
                    ' the output.
                    firstExtensionCol = dt.Columns(1).ColumnName
                    dtFinal.Columns.Add("Web URL", System.Type.GetType("System.String"))
                    dtFinal.Columns.Add(firstExtensionCol, System.Type.GetType("System.String"))
                    dtFinal.Columns.Add("Last Accessed Date", System.Type.GetType("System.DateTime"))

                    If newDic IsNot Nothing Then
                        Dim col As DataColumn
                        For Each key As String In newDic.Keys
                            col = New DataColumn(newDic(key), System.Type.GetType("System.Int32"))
                            If col IsNot Nothing Then
                                col.DefaultValue = 0
                                ' Renaming the source column in place lets the row copy below
                                ' match it by header. A header with no source column goes to the
                                ' Else branch: it is still added as an all-zero column and
                                ' recorded in KnownColumnNames in both modes.
                                If dt.Columns.Contains(key) Then
                                    Dim colHeader As String = ""
                                    colHeader = newDic(key)
                                    ' With subwebs included, every header is kept and recorded in
                                    ' the Shared KnownColumnNames. Without subwebs, Total Hits is
                                    ' kept, and a source month column only if an earlier run already
                                    ' recorded its header; otherwise it is left out of the result.
                                    If isIncludeSubWebs Then
                                        dtFinal.Columns.Add(col)
                                        dt.Columns(key).ColumnName = colHeader
                                        If (colHeader) <> "Total Hits" Then

                                            If Not SharePointHelper.KnownColumnNames.Contains(colHeader) Then
                                                SharePointHelper.KnownColumnNames.Add(colHeader)
                                            End If
                                        End If
                                    Else
                                        If SharePointHelper.KnownColumnNames.Contains(colHeader) OrElse colHeader = "Total Hits" Then
                                            dtFinal.Columns.Add(col)
                                            dt.Columns(key).ColumnName = colHeader
                                        End If
                                    End If
                                Else
                                    dtFinal.Columns.Add(col)
                                    If newDic(key) <> "Total Hits" Then
                                        If Not SharePointHelper.KnownColumnNames.Contains(newDic(key)) Then
                                            SharePointHelper.KnownColumnNames.Add(newDic(key))
                                        End If

                                    End If
                                End If
                                col.Dispose()
                                col = Nothing
                            End If

                        Next
                        newDic.Clear()
                        newDic = Nothing
                    End If
                    For Each drwObj As DataRow In dt.Rows
                        Dim itemArr() As Object = drwObj.ItemArray
                        Dim drwo As DataRow = dtFinal.NewRow
                        If itemArr IsNot Nothing Then
                            For i As Integer = 0 To itemArr.Length - 1
                                Try
                                    ' Values are copied by column name after the renames, so
                                    ' source columns left out of dtFinal are skipped; a value that
                                    ' cannot be converted to the target type is logged and that
                                    ' cell keeps its default.
                                    If dtFinal.Columns.Contains(dt.Columns(i).ColumnName) Then
                                        drwo(dt.Columns(i).ColumnName) = itemArr(i)
                                    End If
                                Catch ex As Exception
                                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ReplaceColumnNamesWithMonthName()-2", ex.Message)
                                End Try
                            Next
                            itemArr = Nothing
                        End If
                        dtFinal.Rows.Add(drwo)
                        drwo = Nothing
                    Next

                End If
                dtFinal.AcceptChanges()

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ReplaceColumnNamesWithMonthName()-3", ex.Message)
            Finally
                If Not dt Is Nothing Then
                    dt.Dispose()
                    dt = Nothing
                    newDic = Nothing
                End If
            End Try
            Return dtFinal
        End Function

        ''' <summary>
        ''' Copies the daily table into one whose first three columns are Web URL, the source's
        ''' second column and Last Accessed Date typed as DateTime, and whose remaining columns,
        ''' taken by name from position 3 on, are Int32. Rows are copied by column name, so a first
        ''' source column not named Web URL is not carried over. The input table is disposed.
        ''' </summary>
        Private Function NormalizeDailyTable(ByVal dt As DataTable) As DataTable
            Dim dtFinal As New DataTable
            Dim newDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Try
                If dt IsNot Nothing Then

                    Dim firstExtensionCol As String = ""
                    firstExtensionCol = dt.Columns(1).ColumnName
                    dtFinal.Columns.Add("Web URL", System.Type.GetType("System.String"))
                    dtFinal.Columns.Add(firstExtensionCol, System.Type.GetType("System.String"))
                    dtFinal.Columns.Add("Last Accessed Date", System.Type.GetType("System.DateTime"))

                    If newDic IsNot Nothing Then
                        For i As Integer = 3 To dt.Columns.Count - 1
                            Dim col As New DataColumn(dt.Columns(i).ColumnName, System.Type.GetType("System.Int32"))
                            dtFinal.Columns.Add(col)
                            col.Dispose()
                            col = Nothing
                        Next
                        newDic.Clear()
                        newDic = Nothing
                    End If
                    For Each drwObj As DataRow In dt.Rows
                        Dim itemArr() As Object = drwObj.ItemArray
                        Dim drwo As DataRow = dtFinal.NewRow
                        If itemArr IsNot Nothing Then
                            For i As Integer = 0 To itemArr.Length - 1
                                Try
                                    If dtFinal.Columns.Contains(dt.Columns(i).ColumnName) Then
                                        drwo(dt.Columns(i).ColumnName) = itemArr(i)
                                    End If

                                Catch ex As Exception
                                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ReplaceColumnNamesWithMonthName()-2", ex.Message)
                                End Try
                            Next
                            itemArr = Nothing
                        End If
                        dtFinal.Rows.Add(drwo)
                        drwo = Nothing
                    Next

                End If
                dtFinal.AcceptChanges()
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "ReplaceColumnNamesWithMonthName()-3", ex.Message)
            Finally
                If Not dt Is Nothing Then
                    dt.Dispose()
                    dt = Nothing
                    newDic = Nothing
                End If
            End Try
            Return dtFinal
        End Function

        ''' <summary>
        ''' Sums the day1 to dayN cells of a row, with N of 0 or less giving 0. A missing day column
        ''' or a DBNull cell throws, is logged, and the partial sum so far is returned. With day1 5,
        ''' day2 0 and day3 2, N of 3 gives 7.
        ''' </summary>
        Private Function ConstructCalculationQuery(ByVal myRow As DataRow, ByVal count As Integer) As Integer
            Dim calculatedValue As Integer = 0
            Try
                For i As Integer = 1 To count
                    calculatedValue = calculatedValue + myRow("day" & i)
                Next
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetHitsCalculationQuery111()", ex.Message)
            End Try
            Return calculatedValue
        End Function
        ''' <summary>
        ''' Same summing over the day columns monthFirstDay to monthLastDay, both inclusive, with
        ''' the same partial result on error.
        ''' </summary>
        Private Function ConstructCalculationQueryToUpdate(ByVal myRow As DataRow, ByVal monthFirstDay As Integer, ByVal monthLastDay As Integer) As Integer
            Dim calculatedValue As Integer = 0
            Try
                For i As Integer = monthFirstDay To monthLastDay
                    calculatedValue = calculatedValue + myRow("day" & i)
                Next
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetHitsCalculationAfterRolloverDateQuery()", ex.Message)
            End Try
            Return calculatedValue
        End Function
        ''' <summary>
        ''' Fixed three-letter English abbreviations, independent of culture, used in every month
        ''' header; a number outside 1 to 12 gives an empty string.
        ''' </summary>
        Private Function GetMonthName(ByVal monthNumber As Integer) As String
            Dim monthName As String = ""
            Try
                Select Case monthNumber
                    Case 1
                        monthName = "Jan"
                    Case 2
                        monthName = "Feb"
                    Case 3
                        monthName = "Mar"
                    Case 4
                        monthName = "Apr"
                    Case 5
                        monthName = "May"
                    Case 6
                        monthName = "Jun"
                    Case 7
                        monthName = "Jul"
                    Case 8
                        monthName = "Aug"
                    Case 9
                        monthName = "Sep"
                    Case 10
                        monthName = "Oct"
                    Case 11
                        monthName = "Nov"
                    Case 12
                        monthName = "Dec"
                End Select
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetMonthName()", ex.Message)
            End Try
            Return monthName
        End Function

        ''' <summary>
        ''' Registers the date range of month m of year y in blobHits. First and last days are built
        ''' as month/day/year text, parsed into DateTime and stored as DateTime text in the current
        ''' culture. With compare True the range starts on changeDate's day rather than the 1st, so
        ''' the rollover month counts only from the rollover date. Nothing is added when the map is
        ''' Nothing or already holds the first-day key, and a month outside 1 to 12 fails in parsing
        ''' and is logged.
        ''' </summary>
        Public Sub RegisterMonth(ByVal m As Integer, ByVal y As Integer, Optional ByVal compare As Boolean = False)
            Dim lastD As String = ""
            Dim firstD As String = ""
            Dim day, month, year As Integer
            Dim mDate As DateTime
            Dim dateVal As String
            Dim dateValArr() As String = Nothing
            Dim key As String

            Try

                firstD = m & "/1/" & y
                Select Case m
                    Case 1, 3, 5, 7, 8, 10, 12
                        lastD = m & "/31/" & y
                    Case 2
                        If y Mod 4 = 0 Then
                            lastD = "2/29/" & y
                        Else
                            lastD = "2/28/" & y
                        End If
                    Case 4, 6, 9, 11
                        lastD = m & "/30/" & y
                End Select

                dateVal = ""
                dateVal = firstD
                If dateVal <> String.Empty Then
                    If dateVal.ToString.Contains("-") Then
                        dateValArr = dateVal.ToString.Split("-")
                    ElseIf dateVal.ToString.Contains("/") Then
                        dateValArr = dateVal.ToString.Split("/")
                    End If
                    day = dateValArr(1)
                    month = dateValArr(0)
                    year = dateValArr(2)
                    mDate = New DateTime(year, month, day)
                    If Not IsDBNull(mDate) Then
                        firstD = mDate.ToString
                    End If
                End If


                dateVal = ""
                dateVal = lastD
                If dateVal <> String.Empty Then
                    If dateVal.ToString.Contains("-") Then
                        dateValArr = dateVal.ToString.Split("-")
                    ElseIf dateVal.ToString.Contains("/") Then
                        dateValArr = dateVal.ToString.Split("/")
                    End If
                    day = dateValArr(1)
                    month = dateValArr(0)
                    year = dateValArr(2)
                    mDate = New DateTime(year, month, day)
                    If Not IsDBNull(mDate) Then
                        lastD = mDate.ToString
                    End If
                End If

                If (Not blobHits Is Nothing) AndAlso (Not blobHits.ContainsKey(firstD)) Then
                    If compare = True Then
                        key = ""
                        key = m & "/" & changeDate.Day & "/" & y
                        If key <> String.Empty Then
                            If key.ToString.Contains("-") Then
                                dateValArr = key.ToString.Split("-")
                            ElseIf key.ToString.Contains("/") Then
                                dateValArr = key.ToString.Split("/")
                            End If
                            day = dateValArr(1)
                            month = dateValArr(0)
                            year = dateValArr(2)
                            mDate = New DateTime(year, month, day)
                            If Not IsDBNull(mDate) Then
                                key = mDate.ToString
                            End If
                        End If

                        ' The key is the range's start and the value the month's last day;
                        ' CalculateHits and UpdateMonthlyHits read both back with CDate.
                        blobHits.Add(key, lastD)
                    Else
                        blobHits.Add(firstD, lastD)
                    End If
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetFirstAndLastDateOfMonth()", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Steps forward a day at a time until the next day would fall in another month, keeping
        ''' the time of day: day 25 of a 30-day month takes five steps and returns day 30.
        ''' </summary>
        Private Function GetLastDateOfMonth(ByVal dateInMonth As DateTime) As DateTime
            Dim lastDateInMonth As DateTime = Nothing
            Try
                lastDateInMonth = dateInMonth

                'We don't need to check day like 31 since AddDays function takes care of number of days in each month
                While dateInMonth.Month = lastDateInMonth.AddDays(1).Month
                    lastDateInMonth = lastDateInMonth.AddDays(1)
                End While
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetLastDateOfMonth()", ex.Message)
            End Try
            Return lastDateInMonth
        End Function
        ''' <summary>
        ''' Creates the table for one data set and fills it; rt of Old targets the monthly table and
        ''' any other value the daily table. After a successful CREATE the rows are bulk copied; the
        ''' daily table then gets an index on Last Accessed Date, rows before changeDate are
        ''' deleted, and for category 3 with a web application URL, rows outside that URL are
        ''' removed from whichever table was made. The DataTable passed in is disposed, so callers
        ''' must not use it afterward.
        ''' </summary>
        Public Sub CreateHitsTable(ByVal rt As String, ByVal dt_w As DataTable)
            Dim str, str1 As String
            str = ""
            str1 = ""
            Try
                str = DeclareNewTableName(dt_w, rt)
                If Not connSQLServer Is Nothing Then
                    If connSQLServer.State = ConnectionState.Open Then
                        ' The daily table name is fixed, so this CREATE fails when that table
                        ' already exists in the database; the failure is logged and no rows are
                        ' copied.
                        If AppConfiguration.DatabaseHelper.ExecuteSQLQuery(str, connSQLServer, "CreateSQLTable()") Then
                            BulkUploadRecords(dt_w, rt)
                            If rt = "Current" Then
                                str1 = "Create index dateIndex1 on " & DailyTableName & " ([Last Accessed Date])"
                                AppConfiguration.DatabaseHelper.ExecuteSQLQuery(str1, connSQLServer, "CreateSQLTable()-Index creation")

                                DeleteDailyHitsRecordsSinceRollOverDate()

                                If Not String.IsNullOrEmpty(webApplicationUrl) And usageCategoryType = 3 Then

                                    DeleteDailyHitsRecords(DailyTableName)
                                End If
                            Else
                                If Not String.IsNullOrEmpty(webApplicationUrl) And usageCategoryType = 3 Then

                                    DeleteDailyHitsRecords(MonthlyTableName)
                                End If
                            End If
                        Else
                            ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CreateSQLTable()", "Hits Table can not be created.")
                        End If
                    End If
                Else
                    ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CreateSQLTable()", "db connection is nothing.")
                End If


            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "CreateSQLTable()", ex.Message)
            Finally
                If Not dt_w Is Nothing Then
                    dt_w.Dispose()
                    dt_w = Nothing
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Builds the CREATE TABLE statement and, as a side effect, chooses the table name: the
        ''' monthly name is fixed for category 3 and made unique by GetMonthlyHitsTableName
        ''' otherwise, and the daily name is always fixed. String columns become nVarchar(1800),
        ''' DateTime columns DateTime and Int32 columns int Default 0, each bracketed so names with
        ''' spaces or hyphens work; columns of other types are left out. Web URL, User, Last
        ''' Accessed Date and Total Hits give [Web URL] nVarchar(1800),[User] nVarchar(1800),[Last
        ''' Accessed Date] DateTime,[Total Hits] int Default 0.
        ''' </summary>
        Private Function DeclareNewTableName(ByVal dt As DataTable, ByVal rt As String) As String
            Dim str As String = ""
            Dim str1 As String = ""
            Try
                If rt = "Old" Then
                    If usageCategoryType = 3 Then
                        MonthlyTableName = "SiteMonthlyHitsTable"
                    Else
                        GetMonthlyHitsTableName()
                    End If
                    str = "Create Table " & MonthlyTableName & "("
                Else
                    DailyTableName = "SiteDailyHitsTable"
                    str = "Create Table " & DailyTableName & "("
                End If
                If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then
                    For Each col As DataColumn In dt.Columns
                        If col.DataType.ToString = System.Type.GetType("System.String").ToString Then
                            str1 &= "[" & col.ColumnName & "]" & " nVarchar(1800)" & ","
                        ElseIf col.DataType.ToString = System.Type.GetType("System.DateTime").ToString Then
                            str1 &= "[" & col.ColumnName & "]" & " DateTime" & ","
                        ElseIf col.DataType.ToString = System.Type.GetType("System.Int32").ToString Then
                            str1 &= "[" & col.ColumnName & "]" & " int Default 0" & ","
                        End If
                    Next
                End If

                If str1.EndsWith(",") Then
                    str1 = str1.Remove(str1.Length - 1)
                End If
                str &= str1 & ")"
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GenerateTableCreationQuery()", ex.Message)
            End Try
            Return str
        End Function

        ''' <summary>
        ''' Names the monthly table with the current time to the second and calls itself again while
        ''' SQLTableMatch reports that name as taken; the name changes only when the clock moves on
        ''' to another second.
        ''' </summary>
        Private Sub GetMonthlyHitsTableName()
            Dim MonthlyHitsTblAvail As Boolean = False
            Try
                MonthlyTableName = "SiteMonthlyHitsTable" & Now.ToString("yyyyMMddhhmmss")
                If AppConfiguration.DatabaseHelper.SQLTableMatch(connSQLServer, MonthlyTableName, "GetMonthlyHitsTableName()") Then
                    GetMonthlyHitsTableName()
                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetMonthlyHitsTableName()", "MonthlyHitsTableName already available in Database")
            End Try
        End Sub
        ''' <summary>
        ''' Bulk copies dt into the monthly table for Old and the daily table otherwise, with a
        ''' table lock, triggers fired and each batch in its own internal transaction. No column
        ''' mappings are set, so columns are matched by position, which lines up because the table
        ''' was created from the same DataTable. Above 1000 rows the copy goes in batches of 1000;
        ''' otherwise the default sends it as one batch.
        ''' </summary>
        Public Sub BulkUploadRecords(ByVal dt As DataTable, ByVal tableType As String)
            Dim bulkCopy As SqlBulkCopy = Nothing
            Try
                bulkCopy = New SqlBulkCopy(connSQLServer, SqlBulkCopyOptions.TableLock Or SqlBulkCopyOptions.FireTriggers Or SqlBulkCopyOptions.UseInternalTransaction, Nothing)
                If (tableType) = "Old" Then
                    bulkCopy.DestinationTableName = MonthlyTableName
                Else
                    bulkCopy.DestinationTableName = DailyTableName
                End If
                If dt.Rows.Count > 1000 Then bulkCopy.BatchSize = 1000

                bulkCopy.WriteToServer(dt)

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog("CommonFunctions", "UploadRecordsToDB()", ex.Message)
            Finally
                bulkCopy.Close()
                bulkCopy = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Name of the monthly hits table, set by DeclareNewTableName and used in every statement
        ''' against that table; empty until the first Old data set is declared.
        ''' </summary>
        Public Property MonthlyTableName() As String
            Get
                Return MonthlyTable
            End Get
            Set(ByVal value As String)
                MonthlyTable = value
            End Set
        End Property


        ''' <summary>
        ''' Name of the daily hits table, set by DeclareNewTableName when a Current data set is
        ''' declared and read by every daily-table statement.
        ''' </summary>
        Public Property DailyTableName() As String
            Get
                Return DailyTable
            End Get
            Set(ByVal value As String)
                DailyTable = value
            End Set
        End Property

    End Class
#End Region
End Class
