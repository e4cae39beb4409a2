' Builds human-readable crash reports from an exception, in either HTML or plain text, plus a
' short hash that identifies a crash by its messages and stack traces. Both report builders follow
' the same path. They gather environment, thread and Windows identity values into a name/value
' dictionary, render it as a table, add the current call stack, then walk the exception chain
' recursively through GetExceptionHTML or GetExceptionPlainText. Each environment read has its own
' guard, so one value that cannot be read becomes a placeholder string instead of ending the
' report. The HTML path encodes values with CleanHTML before they enter a table, because the table
' builder inserts values unencoded.
Imports System.Text
Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Threading
Imports HttpUtility = System.Web.HttpUtility

''' <summary>
''' Holds no fields, so an instance carries no state between calls. GetHTMLError and
''' GetPlainTextError are instance methods only because they call the instance recursion helpers, so
''' a caller needs an instance, but one instance can be reused for any number of reports.
''' </summary>
Class ExceptionFormatter


#Region "Constants"

    ''' <summary>
    ''' Placeholder shown in place of a value whose read threw a SecurityException; the next
    ''' constant is used when the read threw any other exception.
    ''' </summary>
    Private Const RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED As String _
        = "*** Permission Denied ***"
    Private Const RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION As String _
        = "Information could not be accessed."

#End Region

#Region "Hash Generation"

    ''' <summary>
    ''' Returns a Base64 MD5 digest of the innermost exception's message followed by every stack
    ''' trace in the chain, outermost first. No time, machine or user value goes in, so the same
    ''' failure on the same code path yields the same hash on any run. That lets reports of one
    ''' crash be grouped. Changing what feeds HashKey changes every hash already recorded.
    ''' </summary>
    Public Shared Function GetCrashHash(ByVal Ex As Exception) As String

        Dim Hash As String

        Dim CurrentException As Exception
        Dim HashKey As String = ""
        Dim HashStack As String = ""

        CurrentException = Ex

        ' Each pass overwrites HashKey, so after the loop it holds only the innermost exception's
        ' message, while HashStack accumulates all traces. A Nothing StackTrace (an exception
        ' never thrown) adds nothing, because VB string concatenation treats Nothing as empty.
        Do While CurrentException IsNot Nothing
            HashStack = HashStack & CurrentException.StackTrace
            HashKey = CurrentException.Message
            CurrentException = CurrentException.InnerException
        Loop

        'Set our hash key:
        HashKey = HashKey & HashStack

        ' MD5 yields 16 bytes, which Base64-encode to a 24-character string ending in "==", so the
        ' hash has a fixed length whatever the size of the input.
        Using Md5 As New MD5CryptoServiceProvider()
            Dim Bytes() As Byte = Md5.ComputeHash(Encoding.UTF8.GetBytes(HashKey))
            Hash = Convert.ToBase64String(Bytes)
        End Using

        Return Hash

    End Function

#End Region

#Region "HTML Error Formatting"

    ''' <summary>
    ''' Process an exception collection into an HTML table.
    ''' </summary>
    ''' <param name="Collection">Collection to process</param>
    ''' <returns>HTML representation of the collection</returns>
    Private Shared Function CollectionToHtmlTable( _
            ByVal Collection As Dictionary(Of String, String) _
            ) As String

        ' Emits a two-column table whose grey header row reads Name and Value, then one light-grey
        ' row per entry in the dictionary's enumeration order. Keys are HTML-encoded here but
        ' values are inserted as given, so every caller passes values already run through
        ' CleanHTML.
        Dim RetVal As String
        Dim BaseTableTag As String
        Dim pair As KeyValuePair(Of String, String)

        ' Template cell; each use swaps the marker comment for cell content, so all cells share
        ' one font and only the content differs.
        BaseTableTag = _
            "<td><FONT face=""Arial"" size=""2""><!--VALUE--></FONT></TD>"

        RetVal = _
            "<table width=""100%"">" & _
            " <TR bgcolor=""#C0C0C0"">" & _
            BaseTableTag.Replace("<!--VALUE-->", " <B>Name</B>") & " " & _
            BaseTableTag.Replace("<!--VALUE-->", " <B>Value</B>") & _
            "</tr>"

        ' An empty dictionary still yields a one-row table reading "N/A" with an empty value. The
        ' replacement is a new local dictionary, so the caller's dictionary stays empty.
        If Collection.Count <= 0 Then
            Collection = New Dictionary(Of String, String)
            Collection.Add("N/A", "")
        End If

        For Each pair In Collection

            ' Each row opens with the encoded key cell; the row is closed in whichever branch
            ' below writes the value cell.
            RetVal = RetVal & "<TR valign=""top"" bgcolor=""#EEEEEE"">" & _
                BaseTableTag.Replace("<!--VALUE-->", HttpUtility.HtmlEncode(pair.Key)) & " "

            ' A Nothing value shows as "Unknown". CleanHTML never returns Nothing, so HTML callers
            ' produce this row only when they skip CleanHTML.
            If pair.Value Is Nothing Then
                RetVal = RetVal & _
                    BaseTableTag.Replace("<!--VALUE-->", "Unknown") & _
                        "</tr> "
            Else
                RetVal = RetVal & _
                    BaseTableTag.Replace("<!--VALUE-->", pair.Value) & _
                        "</tr> "
            End If

        Next

        'Close the table:
        RetVal = RetVal & "</table>"

        Return RetVal

    End Function

    ''' <summary>
    ''' Plain-text counterpart of CollectionToHtmlTable, with one "key : value" line per entry, each
    ''' ending in CR+LF. For example, the key "Machine Name" with the value "HOST1" gives "Machine
    ''' Name : HOST1". Nothing is encoded, so values appear exactly as collected.
    ''' </summary>
    Private Shared Function CollectionToPlainTextTable( _
            ByVal Collection As Dictionary(Of String, String) _
            ) As String

        Dim RetVal As String
        Dim pair As KeyValuePair(Of String, String)

        RetVal = ""

        ' Same empty-input rule as the HTML table: a single "N/A" line, without touching the
        ' caller's dictionary.
        If Collection.Count <= 0 Then
            Collection = New Dictionary(Of String, String)
            Collection.Add("N/A", "")
        End If

        For Each pair In Collection

            'Now check our value:
            If pair.Value Is Nothing Then
                ' Unlike the HTML path, raw Nothing values do arrive here (for example, an unnamed
                ' thread), so this marker is what the reader sees for them.
                RetVal = RetVal & pair.Key & " : * Unknown *" & vbCrLf
            Else
                RetVal = RetVal & pair.Key & " : " & pair.Value & _
                    vbCrLf
            End If

        Next

        Return RetVal

    End Function

    ''' <summary>
    ''' Clean text for HTML presentation
    ''' </summary>
    ''' <param name="HTML">String to clean</param>
    ''' <returns>cleaned string</returns>
    Private Shared Function CleanHTML(ByVal HTML As String) As String

        'Set a default value:
        If HTML Is Nothing Then
            ' Maps Nothing to an empty string so HtmlEncode and the Replace call below always get
            ' a string and the method never returns Nothing.
            HTML = ""
        End If

        'Html-encode first:
        HTML = HttpUtility.HtmlEncode(HTML)

        ' Encoding runs first so that the "<br />" inserted here is not itself escaped. Only CR+LF
        ' pairs become breaks; a lone LF stays in the text and renders without a visible break.
        If HTML.Length <> 0 Then
            'Restore line breaks:
            HTML = HTML.Replace(vbCrLf, "<br />")
        Else
            HTML = ""
        End If

        'Return the result:
        Return HTML

    End Function

    ''' <summary>
    ''' Assembles a full HTML crash page: a red title with the encoded SystemName, a "System
    ''' Information" table, the stack of this call, then one section per exception in the chain. Ex
    ''' must not be Nothing, because GetExceptionHTML reads Ex.Message without a check. The result
    ''' is an HTML fragment without html or body tags, so the caller supplies any surrounding
    ''' document.
    ''' </summary>
    Public Function GetHTMLError( _
            ByVal Ex As Exception, _
            ByVal SystemName As String, _
            ByVal VersionNumber As String _
            ) As String

        ' One dictionary is reused for both tables on this page and is cleared between them. Each
        ' key is added once per table, so Add never meets a duplicate.
        Dim Rows As New Dictionary(Of String, String)
        Dim SystemInformation As String
        Dim TempString As String
        Dim WindowsIdentityName As String = ""
        Dim AuthenticationType As String = ""
        Dim BaseStartTag As String

        'Set our basic HTML:
        BaseStartTag = _
            "<table BORDER=""0"" WIDTH=""100%"" cellpadding=""1"" cellspacing=""0"">" & _
            "<tr>" & _
            "<td bgcolor=""black"" COLSPAN=""2"">" & _
            "<FONT face=""Arial"" color=""white""><B> <!--HEADER--></B></FONT></TD>" & _
            "</tr>" & _
            "</table>"

        ' SystemName is encoded here because it goes straight into markup rather than through a
        ' table row.
        SystemInformation = _
            "<FONT face=""Arial"" size=""5"" color=""red"">" & HttpUtility.HtmlEncode(SystemName) & _
            " - Experienced an unhandled error</FONT><br /><br/>"

        'Get the system info:
        Rows.Add("Date Generated", CleanHTML(DateAndTime.Now.ToLongDateString & " " & Now.ToLongTimeString))
        ' The same hash GetCrashHash returns alone, so a page can be matched to hashes stored
        ' elsewhere.
        Rows.Add("Crash Hash", GetCrashHash(Ex))

        ' Every read below follows one pattern: take the value, on SecurityException use the
        ' permission-denied placeholder, on any other exception use the access placeholder, then
        ' add a row. Keeping each read in its own Try is what lets the page survive partial
        ' permission.
        Try
            TempString = VersionNumber
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        ' Adds VersionNumber as passed in. CleanHTML turns a Nothing version into an empty cell
        ' rather than "Unknown".
        Rows.Add("System Version", CleanHTML(VersionNumber))

        Try
            TempString = Environment.MachineName
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Machine Name", CleanHTML(TempString))

        Try
            TempString = Environment.OSVersion.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("OS Platform", CleanHTML(TempString))

        Try
            TempString = Environment.CommandLine.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Command Line", CleanHTML(TempString))

        Try
            TempString = Environment.CurrentDirectory.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Current Directory", CleanHTML(TempString))

        Try
            ' Environment.ExitCode is the code the process would exit with now, which is usually 0
            ' while the program is still running.
            TempString = Environment.ExitCode.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Process Exit Code", CleanHTML(TempString))

        Try
            TempString = Environment.HasShutdownStarted.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Has Shutdown Started", CleanHTML(TempString))

        Try
            TempString = Environment.SystemDirectory
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("System Directory", CleanHTML(TempString))

        Try
            ' Milliseconds since the system started, as a signed 32-bit count, so it can be
            ' negative on long-running machines.
            TempString = Environment.TickCount.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("System Tick Count", CleanHTML(TempString))

        Try
            TempString = Environment.UserDomainName.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Network Domain Name", CleanHTML(TempString))

        Try
            TempString = Environment.UserInteractive.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Is User Interactive", CleanHTML(TempString))

        Try
            TempString = Environment.UserName.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("User Name", CleanHTML(TempString))

        Try
            TempString = Environment.Version.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Version", CleanHTML(TempString))

        Try
            ' Physical memory mapped to the process, in bytes.
            TempString = Environment.WorkingSet.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Working Set", CleanHTML(TempString))

        Try
            ' The .NET principal on this thread, which can differ from the Windows account read
            ' further down, so both are recorded.
            TempString = Thread.CurrentPrincipal.Identity.Name
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Thread Identity", CleanHTML(TempString))

        Try
            TempString = Thread.CurrentPrincipal.Identity.IsAuthenticated.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Thread Identity Is Authenticated", CleanHTML(TempString))

        Try
            ' An unnamed thread has a Nothing Name, which CleanHTML turns into an empty cell.
            TempString = Thread.CurrentThread.Name
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Thread Name", CleanHTML(TempString))

        Try
            ' WindowsIdentity.GetCurrent is called afresh inside each guard, so a failure reading
            ' one identity property cannot stop the others from being read.
            WindowsIdentityName = WindowsIdentity.GetCurrent.Name
        Catch ex1 As Security.SecurityException
            WindowsIdentityName = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            WindowsIdentityName = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity", CleanHTML(WindowsIdentityName))

        Try
            AuthenticationType = _
                WindowsIdentity.GetCurrent.AuthenticationType
        Catch ex1 As Security.SecurityException
            AuthenticationType = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            AuthenticationType = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Authentication Type", CleanHTML(AuthenticationType))

        Try
            TempString = WindowsIdentity.GetCurrent.IsAnonymous.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Anonymous", CleanHTML(TempString))

        Try
            TempString = WindowsIdentity.GetCurrent.IsAuthenticated.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Authenticated", CleanHTML(TempString))

        Try
            TempString = WindowsIdentity.GetCurrent.IsGuest.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Guest", CleanHTML(TempString))

        Try
            TempString = WindowsIdentity.GetCurrent.IsSystem.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is System", CleanHTML(TempString))

        Try
            TempString = AppDomain.CurrentDomain.FriendlyName
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("App Domain Name", CleanHTML(TempString))

        'Separator bar:
        SystemInformation = _
            SystemInformation & "<br /><br />" & BaseStartTag.Replace("<!--HEADER-->", "System Information")

        ' The first table is emitted here, after all identity rows, so the rows appear in the
        ' order they were added above.
        SystemInformation = _
            SystemInformation & CollectionToHtmlTable(Rows)

        'Get the system's stacktrace:
        Try
            ' Environment.StackTrace is the stack of this reporting call, not of the exception;
            ' the exception's own trace comes later in GetExceptionHTML. Both are kept because a
            ' handler may run far from the throw site.
            TempString = Environment.StackTrace
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        ' Clearing lets the stack trace go into a one-row table under its own header instead of
        ' joining the system table.
        Rows.Clear()
        Rows.Add("System Stack Trace", CleanHTML(TempString))

        SystemInformation = _
            SystemInformation & "<br/>" & BaseStartTag.Replace("<!--HEADER-->", "System Stack Trace")
        SystemInformation = _
            SystemInformation & CollectionToHtmlTable(Rows)

        'Get the exception information for the whole tree:
        SystemInformation = _
            SystemInformation & GetExceptionHTML(Ex, 1)

        ' Exception sections are appended last, starting at level 1, so level numbers run from the
        ' outermost exception inward.
        Return SystemInformation

    End Function

    ''' <summary>
    ''' Same report as GetHTMLError with identical rows and order, but no markup and no encoding.
    ''' Values go into CollectionToPlainTextTable unchanged, so embedded line breaks in values such
    ''' as the command line or stack traces appear as real line breaks.
    ''' </summary>
    Public Function GetPlainTextError( _
            ByVal Ex As Exception, _
            ByVal SystemName As String, _
            ByVal VersionNumber As String _
            ) As String
        Dim Rows As New Dictionary(Of String, String)
        Dim SystemInformation As String
        Dim TempString As String
        Dim WindowsIdentityName As String = ""
        Dim AuthenticationType As String = ""

        ' Title line; a Nothing SystemName leaves the line starting with the dash, since
        ' concatenation treats Nothing as empty.
        SystemInformation = _
            SystemName & " - Experienced an unhandled error" & vbCrLf

        'Get the system info:
        Rows.Add("Date Generated", DateAndTime.Now.ToLongDateString & " " & Now.ToLongTimeString)
        Rows.Add("Crash Hash", GetCrashHash(Ex))

        Try
            TempString = VersionNumber
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        ' VersionNumber goes in unchanged, so a Nothing version prints as "* Unknown *" here but
        ' as an empty cell in the HTML report.
        Rows.Add("System Version", VersionNumber)

        Try
            TempString = Environment.MachineName
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Machine Name", TempString)

        Try
            TempString = Environment.OSVersion.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("OS Platform", TempString)

        Try
            TempString = Environment.CommandLine.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Command Line", TempString)

        Try
            TempString = Environment.CurrentDirectory.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Current Directory", TempString)

        Try
            TempString = Environment.ExitCode.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Process Exit Code", TempString)

        Try
            TempString = Environment.HasShutdownStarted.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Has Shutdown Started", TempString)

        Try
            TempString = Environment.SystemDirectory
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("System Directory", TempString)

        Try
            TempString = Environment.TickCount.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("System Tick Count", TempString)

        Try
            TempString = Environment.UserDomainName.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Network Domain Name", TempString)

        Try
            TempString = Environment.UserInteractive.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Is User Interactive", TempString)

        Try
            TempString = Environment.UserName.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("User Name", TempString)

        Try
            TempString = Environment.Version.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Version", TempString)

        Try
            TempString = Environment.WorkingSet.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Working Set", TempString)

        Try
            TempString = Thread.CurrentPrincipal.Identity.Name
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Thread Identity", TempString)

        Try
            TempString = Thread.CurrentPrincipal.Identity.IsAuthenticated.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Thread Identity Is Authenticated", TempString)

        Try
            TempString = Thread.CurrentThread.Name
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        ' An unnamed thread's Nothing Name reaches the table raw and prints as "* Unknown *".
        Rows.Add("Thread Name", TempString)

        Try
            WindowsIdentityName = WindowsIdentity.GetCurrent.Name
        Catch ex1 As Security.SecurityException
            WindowsIdentityName = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            WindowsIdentityName = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity", WindowsIdentityName)

        Try
            AuthenticationType = _
                WindowsIdentity.GetCurrent.AuthenticationType
        Catch ex1 As Security.SecurityException
            AuthenticationType = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            AuthenticationType = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Authentication Type", AuthenticationType)

        Try
            TempString = WindowsIdentity.GetCurrent.IsAnonymous.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Anonymous", TempString)

        Try
            TempString = WindowsIdentity.GetCurrent.IsAuthenticated.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Authenticated", TempString)

        Try
            TempString = WindowsIdentity.GetCurrent.IsGuest.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is Guest", TempString)

        Try
            TempString = WindowsIdentity.GetCurrent.IsSystem.ToString
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("Windows Identity Is System", TempString)

        Try
            TempString = AppDomain.CurrentDomain.FriendlyName
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        Rows.Add("App Domain Name", TempString)

        SystemInformation = _
            SystemInformation & "System Information" & vbCrLf

        ' Section headings in this format are bare lines, and the table lines follow directly with
        ' no separator.
        SystemInformation = _
            SystemInformation & CollectionToPlainTextTable(Rows)

        'Get the system's stacktrace:
        Try
            TempString = Environment.StackTrace
        Catch ex1 As Security.SecurityException
            TempString = RES_EXCEPTIONMANAGEMENT_PERMISSION_DENIED
        Catch
            TempString = RES_EXCEPTIONMANAGEMENT_INFOACCESS_EXCEPTION
        End Try
        ' As in the HTML report, the dictionary is cleared so the call stack is printed as its own
        ' single entry.
        Rows.Clear()
        Rows.Add("System Stack Trace", TempString)
        ' A blank line separates the system table from the stack section, because the previous
        ' table already ended with CR+LF.
        SystemInformation = _
            SystemInformation & vbCrLf
        SystemInformation = _
            SystemInformation & CollectionToPlainTextTable(Rows)

        'Get the exception information for the whole tree:
        SystemInformation = _
            SystemInformation & GetExceptionPlainText(Ex, 1)

        ' Exception levels follow the system stack directly, with no blank line between them.
        Return SystemInformation

    End Function


    ''' <summary>
    ''' Renders one exception and then recurses into its InnerException with the level increased by
    ''' one. A chain of three exceptions therefore yields sections numbered 1, 2 and 3, outermost
    ''' first. Each level builds its own dictionary, so recursion shares no rows between levels. A
    ''' property getter that throws during reflection propagates out and ends the whole report.
    ''' </summary>
    Private Function GetExceptionHTML( _
            ByVal Ex As Exception, _
            ByVal ExceptionNumber As Integer _
            ) As String

        Dim Properties() As Reflection.PropertyInfo
        Dim Item As Reflection.PropertyInfo
        Dim Rows As New Dictionary(Of String, String)
        Dim ExceptionInformation As String
        Dim Additional As System.Collections.Specialized.NameValueCollection
        Dim de As DictionaryEntry
        Dim i As Integer
        Dim CollectionCount As Integer
        Dim BaseStartTag As String

        ' A red banner marks the start of each level, so nested exceptions are visually separated
        ' in one long page.
        ExceptionInformation = _
            "<br/><br/><table BORDER=""0"" WIDTH=""100%"" cellpadding=""1"" cellspacing=""0"">" & _
            "<tr><td bgcolor=""red"" COLSPAN=""2""><FONT face=""Arial"" color=""black""><B>  Exception Tree Level (" & _
            ExceptionNumber.ToString & ")  </B></FONT></TD></tr></table><br/>"

        'Set our basic HTML:
        BaseStartTag = _
            "<table BORDER=""0"" WIDTH=""100%"" cellpadding=""1"" cellspacing=""0"">" & _
            "<tr>" & _
            "<td bgcolor=""black"" COLSPAN=""2"">" & _
            "<FONT face=""Arial"" color=""white""><B> <!--HEADER--></B></FONT></TD>" & _
            "</tr>" & _
            "</table>"

        'Exception details:
        ExceptionInformation = _
            ExceptionInformation & "<FONT face=""Arial"" size=""4"" color=""orange"">" & _
            "Error - " & CleanHTML(Ex.Message()) & "</FONT><br /><br />"

        ' The runtime type's full name is listed first. Property names contain no spaces, so this
        ' key cannot clash with a reflected property row.
        Rows.Add("Exception Type", CleanHTML(Ex.GetType.FullName))

        ' Reflection lists every public property of the runtime type, so derived exceptions show
        ' their extra fields without code for each type. Message, Source, TargetSite and similar
        ' base properties appear this way too.
        Properties = Ex.GetType.GetProperties
        For Each Item In Properties
            ' InnerException and StackTrace are skipped because each is rendered separately: the
            ' trace in its own table below, and the inner exception by recursion.
            If Item.Name <> "InnerException" And Item.Name <> "StackTrace" Then
                ' A property that reads as Nothing still gets a row with an empty value, so the
                ' set of rows reflects the type's shape.
                If Item.GetValue(Ex, Nothing) Is Nothing Then
                    Rows.Add(Item.Name, CleanHTML(""))
                Else
                    If Item.Name = "AdditionalInformation" Then
                        If Item.GetValue(Ex, Nothing) IsNot Nothing Then
                            ' Any property named AdditionalInformation must hold something
                            ' convertible to NameValueCollection, or this implicit conversion
                            ' throws.
                            Additional = Item.GetValue(Ex, Nothing)

                            If Additional.Count > 0 Then
                                CollectionCount = Additional.Count - 1
                                For i = 0 To CollectionCount
                                    ' Indexer assignment means an entry whose key matches an
                                    ' existing row overwrites it instead of throwing. Appending an
                                    ' empty string turns a Nothing key into an empty key.
                                    Rows(Additional.GetKey(i) & "") = CleanHTML(Additional.Item(i))
                                Next
                            End If
                        End If
                    Else
                        ' Data is not excluded above, so its row shows only what its ToString
                        ' returns; its entries are listed individually in the Exception Data
                        ' section.
                        Rows.Add(Item.Name, CleanHTML(Item.GetValue(Ex, Nothing).ToString))
                    End If

                End If
            End If
        Next

        ExceptionInformation = _
            ExceptionInformation & BaseStartTag.Replace("<!--HEADER-->", "Exception Information")
        ExceptionInformation = ExceptionInformation & CollectionToHtmlTable(Rows)

        'Extra data:
        If Ex.Data IsNot Nothing Then
            ' Runs whenever Data is not Nothing, even when it is empty, in which case the table
            ' shows a single "N/A" row.
            ExceptionInformation = ExceptionInformation & "<br/>"
            ExceptionInformation = ExceptionInformation & BaseStartTag.Replace("<!--HEADER-->", "Exception Data")

            Rows.Clear()

            For Each de In Ex.Data
                ' Keys become strings with ToString, so two distinct keys with the same text make
                ' Add throw. Convert.ToString turns a Nothing value into an empty string.
                Rows.Add(de.Key.ToString(), CleanHTML(Convert.ToString(de.Value)))
            Next

            ExceptionInformation = ExceptionInformation & CollectionToHtmlTable(Rows)

        End If

        ' An exception that was created but never thrown has no stack trace, and this section is
        ' left out.
        If Ex.StackTrace IsNot Nothing Then
            'Exception stack trace
            Rows.Clear()
            Rows.Add("StackTrace", CleanHTML(Ex.StackTrace))
            ExceptionInformation = ExceptionInformation & "<br/>"
            ExceptionInformation = ExceptionInformation & BaseStartTag.Replace("<!--HEADER-->", "Stack Trace")

            ExceptionInformation = ExceptionInformation & CollectionToHtmlTable(Rows)
        End If


        ' Recursion ends at the innermost exception, whose InnerException is Nothing; the chain's
        ' length sets the recursion depth.
        If Ex.InnerException IsNot Nothing Then
            'Run again for the inner exception.
            ExceptionInformation = _
                ExceptionInformation & GetExceptionHTML(Ex.InnerException, ExceptionNumber + 1)
        End If

        Return ExceptionInformation

    End Function


    ''' <summary>
    ''' Plain-text twin of GetExceptionHTML with the same property selection, Data handling and
    ''' recursion, minus encoding and markup, so the two reports list the same rows.
    ''' </summary>
    Private Function GetExceptionPlainText( _
            ByVal Ex As Exception, _
            ByVal ExceptionNumber As Integer _
            ) As String

        Dim Properties() As Reflection.PropertyInfo
        Dim Item As Reflection.PropertyInfo
        Dim Rows As New Dictionary(Of String, String)
        Dim ExceptionInformation As String
        Dim Additional As System.Collections.Specialized.NameValueCollection
        Dim de As DictionaryEntry
        Dim i As Integer
        Dim CollectionCount As Integer

        ' Each level begins with this heading line, with a leading space; the caller starts at
        ' level 1.
        ExceptionInformation = " Exception Tree Level (" & _
            ExceptionNumber.ToString & ")" & vbCrLf

        'Exception details:
        ExceptionInformation = ExceptionInformation & _
            "Error - " & Ex.Message() & vbCrLf

        Rows.Add("Exception Type", Ex.GetType.FullName)

        Properties = Ex.GetType.GetProperties
        For Each Item In Properties
            ' Same exclusion as the HTML version, so the trace and the inner exception are not
            ' also flattened into a ToString row.
            If Item.Name <> "InnerException" And Item.Name <> "StackTrace" Then
                If Item.GetValue(Ex, Nothing) Is Nothing Then
                    Rows.Add(Item.Name, "")
                Else
                    If Item.Name = "AdditionalInformation" Then
                        If Item.GetValue(Ex, Nothing) IsNot Nothing Then
                            Additional = Item.GetValue(Ex, Nothing)

                            If Additional.Count > 0 Then
                                CollectionCount = Additional.Count - 1
                                For i = 0 To CollectionCount
                                    ' Values go in raw here, so a Nothing entry in
                                    ' AdditionalInformation prints as "* Unknown *" rather than as
                                    ' an empty string.
                                    Rows(Additional.GetKey(i) & "") = Additional.Item(i)
                                Next
                            End If
                        End If
                    Else
                        Rows.Add(Item.Name, Item.GetValue(Ex, Nothing).ToString)
                    End If

                End If
            End If
        Next

        ExceptionInformation = _
            ExceptionInformation & "Exception Information" & vbCrLf


        ExceptionInformation = ExceptionInformation & CollectionToPlainTextTable(Rows)

        'Extra data:
        If Ex.Data IsNot Nothing Then
            ' As in the HTML version, an empty Data still produces this heading followed by an
            ' "N/A" line.
            ExceptionInformation = ExceptionInformation & "Exception Data" & vbCrLf

            Rows.Clear()

            For Each de In Ex.Data
                ' Duplicate key text after ToString makes Add throw here, as in the HTML path.
                Rows.Add(de.Key.ToString(), Convert.ToString(de.Value))
            Next

            ExceptionInformation = ExceptionInformation & CollectionToPlainTextTable(Rows)

        End If

        If Ex.StackTrace IsNot Nothing Then
            'Exception stack trace
            Rows.Clear()
            Rows.Add("StackTrace", Ex.StackTrace)
            ' The blank line sets the stack trace apart; the trace's own line breaks then print as
            ' they are.
            ExceptionInformation = ExceptionInformation & vbCrLf
            ExceptionInformation = ExceptionInformation & "Stack Trace" & vbCrLf

            ExceptionInformation = ExceptionInformation & CollectionToPlainTextTable(Rows)
        End If


        ' Appends the inner exception's text directly; its level heading starts on a new line
        ' because every table line ends in CR+LF.
        If Ex.InnerException IsNot Nothing Then
            'Run again for the inner exception.
            ExceptionInformation = ExceptionInformation & _
                GetExceptionPlainText(Ex.InnerException, ExceptionNumber + 1)
        End If

        ' Returns this level plus all deeper levels, already joined outermost first.
        Return ExceptionInformation

    End Function


#End Region

End Class
