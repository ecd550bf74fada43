' Periodically scans a configured list of Outlook folders for items changed since the previous
' scan, builds HTML summaries of the items that pass keyword filters, and can mail that summary
' and play a sound. ApplicationSet must run first to store the engine and Outlook application,
' since every scan, lookup and builder reads them; RefreshSettings then restarts the timer from
' the RefreshFrequency setting and runs one scan at once. TimerOccurred drives each scan: for each
' folder it narrows items with Restrict, re-checks exact times, asks FilterCheck, and appends text
' from DevelopMessage (emailed) and DevelopDisplayMessage (kept in m_messageBody). All options
' come from GetSetting under the m_section registry section, and the last-check time stored there
' is what links one scan to the next. m_emailURLs is shared state the two builders add to, so they
' only work while TimerOccurred has created it for the current folder.
Imports System.IO
Imports ElnetoShared
Module RefreshTimer
    ''' <summary>
    ''' Used as the registry section for every GetSetting and SaveSetting here, as the timer's
    ''' caller section and as the section passed to the log.
    ''' </summary>
    Public Const m_section As String = "WatchFolders"
    Public Const m_friendlyName As String = "Watch Folders"
    ''' <summary>
    ''' Public results of the latest scan, reset to empty at the start of each TimerOccurred: the
    ''' header becomes a count line such as "Found 3 newly changed items" and the body the HTML from
    ''' DevelopDisplayMessage; both stay empty when nothing is reported.
    ''' </summary>
    Public m_messageHeader As String
    Public m_messageBody As String
    ''' <summary>
    ''' Set by ApplicationSet and cleared by ApplicationClear; scans, folder lookups, path lookups
    ''' and SendEmail all go through it, so none of them can run while it is Nothing.
    ''' </summary>
    Private m_engine As ElnetoInterfaceEngine.IEngineAPI
    Private m_olApp As Microsoft.Office.Interop.Outlook.Application
    Private WithEvents m_timer As ElnetoTimers.COutlookTimer   'Get scheduler to talk periodically
    Private m_debug As Boolean
    ''' <summary>
    ''' Created anew for each folder that resolves during a scan and set to Nothing after it; the
    ''' builders add non-mail EntryIDs to it, so calling them outside that window fails at the Add.
    ''' </summary>
    Private m_emailURLs As Microsoft.VisualBasic.Collection

    'Set up reference to other places
    Public Sub ApplicationSet(ByRef Engine As ElnetoInterfaceEngine.IEngineAPI)
        ' Only the first call takes effect; later calls are ignored until ApplicationClear sets
        ' m_olApp back to Nothing, so switching engines needs a clear first.
        If m_olApp Is Nothing Then
            'This allows us to access the common IEngine interface
            m_engine = Engine

            ' The Outlook application is taken from the engine rather than passed in, so m_olApp
            ' and SendEmail use the engine's instance.
            m_olApp = m_engine.olApp

            Dim olName As String = m_olApp.Name
        End If
    End Sub
    'Set the olApp to nothing and close the email link window
    Public Sub ApplicationClear()
        ' The timer is stopped before the references it would need are cleared; calling this on an
        ' already cleared module skips the stop and just resets the fields.
        If m_timer IsNot Nothing Then
            m_timer.StopTimer()
            m_timer = Nothing
        End If

        m_emailURLs = Nothing
        m_olApp = Nothing
        m_engine = Nothing
    End Sub
    'Timer starts to talk
    Public Function SetApplicationTimer(ByRef refreshFrequency As Integer) As Boolean
        ' Always builds a new timer object with the interval in milliseconds, as RefreshSettings
        ' converts minutes before calling; an earlier timer object is replaced without being
        ' stopped here, so callers stop it first, as RefreshSettings does through
        ' KillApplicationTimer.
        WriteToLog("RefreshTimer.StartTimer", "Timer starting...")
        m_timer = New ElnetoTimers.COutlookTimer
        m_timer.CallerSection = m_section
        m_timer.CallerFriendlyName = m_friendlyName
        m_timer.Interval = refreshFrequency
        m_timer.StartTimer()
    End Function
    'Timer stops talking
    Public Function KillApplicationTimer() As Boolean
        ' The timer object is stopped but kept, so a later SetApplicationTimer replaces it; the
        ' function returns True whether or not a timer existed.
        If m_timer IsNot Nothing Then
            m_timer.StopTimer()
            WriteToLog("RefreshTimer.KillTimer", "Timer stopped")
        End If
        Return True
    End Function
    Private Sub m_timer_Tick() Handles m_timer.TimerTick
    End Sub
    'Timer Procedure
    Public Sub TimerOccurred()
        ' Any error not handled inside a called function jumps to ErrorHandler, which shows a
        ' message box and leaves without the resource cleanup below; errorhere records the last
        ' step reached so the message can name it.
        On Error GoTo ErrorHandler
        WriteToLog("RefreshTimer.TimerOccurred", "Timer alarm went off")
        Dim olItems As Microsoft.Office.Interop.Outlook.Items

        ' Settings are read with VB GetSetting under the application title and m_section; the
        ' string default "0" converts to Integer, so a zero or missing FolderCount skips the scan
        ' entirely, and a non-numeric value raises a conversion error into the handler.
        Dim folderCount As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderCount", "0")
        Dim i As Integer
        Dim errorhere As Integer = 2
        Dim lastUpdated As String
        Dim svrRecipients As String
        Dim wavFilePathName As String
        Dim playSoundWanted As Integer
        Dim sendEmailWanted As Integer
        Dim olFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim olFoundItems As Microsoft.Office.Interop.Outlook.Items
        Dim olNamespace As Microsoft.Office.Interop.Outlook.NameSpace
        Dim recentCount As Integer
        Dim folderId As String
        Dim storeId As String
        Dim folderName As String
        Dim messageHeader As String
        Dim messageBody As String
        m_messageHeader = ""    'Initialize back to nothing
        m_messageBody = ""    'Initialize back to nothing
        messageBody = ""
        messageHeader = ""
        folderName = ""

        olFolder = Nothing
        If folderCount > 0 Then 'We're live, check all folders
            errorhere = 4
            olNamespace = m_olApp.GetNamespace("MAPI")
            errorhere = 6
            ' The previous check time is read before Now is saved, so each scan covers the span
            ' since the last scan began; the very first scan only records the time and reports
            ' nothing.
            lastUpdated = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderLastCheck", "First Time")  'See if we've checked before
            ' Now is stored as text in the local date format, which IsDate and CDate parse back in
            ' the same locale on the next scan; an unparseable stored value is skipped once and
            ' then replaced by this save.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderLastCheck", Now)    'Save now as next last updated time
            If lastUpdated <> "First Time" Then
                ' IsDate guards the CDate calls below, which would otherwise raise a conversion
                ' error on a bad stored string.
                If IsDate(lastUpdated) Then    'Protect against bad strings
                    messageHeader = "The following items have been changed recently:"
                    messageBody = "The following items have been changed recently:"
                    ' Folders are numbered 1 to FolderCount in the keys FolderEntryId1,
                    ' FolderStoreId1 and so on; recentCount and both message texts accumulate
                    ' across all folders.
                    For i = 1 To folderCount
                        folderId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderEntryId" & i, "Uninitialized")
                        errorhere = 8
                        ' A missing entry ID falls back to the default Inbox, so with FolderCount
                        ' 3 and only FolderEntryId1 stored, slots 2 and 3 both scan the Inbox and
                        ' its changed items are reported once per slot.
                        If folderId = "Uninitialized" Then
                            WriteToLog("RefreshTimer.TimerOccurred", "Using default Inbox folder")
                            olFolder = olNamespace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox)
                        Else
                            storeId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderStoreId" & i, "")
                            olFolder = m_engine.YSGetFolder(folderId, storeId)
                        End If
                        errorhere = 10
                        ' Only a folder that resolved is scanned; a Nothing result from either
                        ' lookup moves on to the next index without error.
                        If olFolder IsNot Nothing Then
                            WriteToLog("RefreshTimer.TimerOccurred", "Checking folder (" & olFolder.Name & "): " & m_engine.YSFolderPath(olFolder))
                            errorhere = 12
                            m_emailURLs = New Microsoft.VisualBasic.Collection
                            errorhere = 14
                            olItems = olFolder.Items
                            ' Restrict compares against the date only, which Outlook reads as
                            ' midnight of that day, so it returns everything changed since the
                            ' start of the last check's day; for a last check at 14:30, an item
                            ' changed at 09:00 that day passes here and is dropped by the exact
                            ' comparison below.
                            olFoundItems = olItems.Restrict("[LastModificationTime] > '" & FormatDateTime(CDate(lastUpdated), DateFormat.ShortDate) & "'")  'Get only recent entries updated within ...??
                            errorhere = 16
                            WriteToLog("RefreshTimer.TimerOccurred", "Raw count of changed items since " & lastUpdated & ": " & olFoundItems.Count)
                            If olFoundItems.Count > 0 Then  'has changed items
                                ' folderName holds the last folder with a reported item, which
                                ' is the name the email subject uses.
                                For j = 1 To olFoundItems.Count
                                    errorhere = 18
                                    ' Items are indexed from 1 as in the Outlook collection; a
                                    ' Nothing item is logged and skipped.
                                    Dim olItem As Object = olFoundItems.Item(j)
                                    errorhere = 19
                                    If olItem IsNot Nothing Then    'Process the item
                                        WriteToLog("RefreshTimer.TimerOccurred", "Last Modification Time: " & olItem.LastModificationTime)
                                        WriteToLog("RefreshTimer.TimerOccurred", "Last Check: " & lastUpdated)
                                        errorhere = 20
                                        ' Exact check against the stored time: only items changed
                                        ' after the last check and before this moment count, which
                                        ' removes the extra same-day items the date-only Restrict
                                        ' lets through.
                                        If olItem.LastModificationTime > CDate(lastUpdated) AndAlso olItem.LastModificationTime < Now Then  'protect against brand new items
                                            errorhere = 22
                                            ' FilterCheck returns True for every item unless
                                            ' NotifyAll is 0, and returns False when it hits an
                                            ' error.
                                            If FilterCheck(olItem) Then    'Filter notifications if so desired
                                                recentCount = recentCount + 1
                                                folderName = olFolder.Name
                                                ' The line break is keyed on j, the position in the
                                                ' restricted list, not on how many items were
                                                ' reported, so positions 1 and 2 never get one even
                                                ' when earlier positions were filtered out.
                                                If j > 2 Then
                                                    messageHeader = messageHeader & vbCrLf
                                                End If
                                                errorhere = 24
                                                ' If either builder fails it shows its own message
                                                ' box and contributes no text for this item, while
                                                ' recentCount has already been raised.
                                                messageHeader = messageHeader & DevelopMessage(olFolder, olItem)
                                                messageBody = messageBody & DevelopDisplayMessage(olFolder, olItem)
                                            End If
                                        End If
                                    Else
                                        WriteToLog("TimerOccurred", "olItem is nothing on item #" & j)
                                    End If
                                    olItem = Nothing
                                Next j
                            End If
                            ' Dropped per folder so the next folder starts with a new, empty
                            ' collection.
                            m_emailURLs = Nothing
                            olFoundItems = Nothing
                            olItems = Nothing
                        End If
                        olFolder = Nothing
                    Next i
                    ' Nothing is emailed, played or published to m_messageHeader and m_messageBody
                    ' when no item in any folder passed the checks.
                    If recentCount > 0 Then
                        WriteToLog("RefreshTimer.TimerOccurred", "Found " & recentCount & " newly changed items")
                        WriteToLog("RefreshTimer.TimerOccurred", messageHeader)
                        ' The public header is only a count line; the detailed list is written to
                        ' the log and emailed instead.
                        m_messageHeader = "Found " & recentCount & " newly changed items"
                        m_messageBody = messageBody
                        'Send Email message?
                        sendEmailWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "SendEmailTo", "0")
                        If sendEmailWanted Then
                            svrRecipients = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailTo", "")
                            If svrRecipients <> "" Then
                                ' The mail body is the DevelopMessage HTML built above, and
                                ' SendEmail sets the HTML body format for it; an empty EmailTo
                                ' setting sends nothing.
                                SendEmail(svrRecipients, "Watch Outlook Folder Notification for " & folderName, messageHeader)
                            End If
                        End If
                        'Play Sound?
                        playSoundWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PlaySoundWanted", "0")
                        If playSoundWanted Then
                            wavFilePathName = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "WAVFilePathName", "")
                            If wavFilePathName <> "" Then  'legal name
                                ' Called without a play mode, Audio.Play plays in the background,
                                ' so the scan finishes while the sound runs.
                                My.Computer.Audio.Play(wavFilePathName)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        olNamespace = Nothing
        'Clean Up Resources
        Dim mapiUtils As Redemption.MAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")
        ' This cleanup runs after every scan that ends normally, including when FolderCount is 0,
        ' but not after an error sends control to the handler.
        mapiUtils.Cleanup()
        mapiUtils = Nothing
        WriteToLog("RefreshTimer.TimerOccurred", "Leaving timer")
        Exit Sub
ErrorHandler:
        Dim msg As String = "Error occurred at line number: " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, , "WatchFolders.TimerOccurred")
    End Sub
    ''' <summary>
    ''' Sends one HTML mail through the engine's Outlook application; theRecipients is added as a
    ''' single recipient entry, and any failure is reported by message box with the step reached
    ''' rather than raised to the caller.
    ''' </summary>
    Private Sub SendEmail(ByVal theRecipients As String, ByVal theSubject As String, ByVal theBody As String)
        On Error GoTo ErrorHandler
        Dim olMailItem As Microsoft.Office.Interop.Outlook.MailItem
        Dim errorhere As Integer = 2

        Dim oUtlk As Microsoft.Office.Interop.Outlook.Application = m_engine.olApp
        errorhere = 4
        ' CreateItem with olMailItem gives a new unsent message that the With block fills and then
        ' sends.
        olMailItem = oUtlk.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
        errorhere = 6
        With olMailItem
            errorhere = 8
            .Recipients.Add(theRecipients)
            errorhere = 10
            .BodyFormat = Microsoft.Office.Interop.Outlook.OlBodyFormat.olFormatHTML
            errorhere = 12
            .HTMLBody = theBody
            errorhere = 14
            .Subject = theSubject
            errorhere = 16
            .Send()
        End With
        Exit Sub
ErrorHandler:
        Dim msg As String = "Error occurred at line " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, , "WatchFolders.SendEmail")
    End Sub
    ''' <summary>
    ''' Builds one HTML fragment for the emailed summary, starting with two line breaks so fragments
    ''' concatenate directly. Mail items show received date, sender and a subject link to
    ''' outlook:&lt;EntryID&gt;; other items show a title link, last modifier and modification time,
    ''' with start, end and location added for appointments. On error it shows a message box and
    ''' returns Nothing, which concatenates as empty text.
    ''' </summary>
    Private Function DevelopMessage(ByRef olFolder As Microsoft.Office.Interop.Outlook.MAPIFolder, _
                                    ByRef olItem As Object) As String
        On Error GoTo ErrorHandler
        Dim errorhere As Integer = 2
        Dim contactInfo As String = ""
        Dim folderPath As String
        Dim subjectInfo As String = ""
        Dim sMessage As String
        Dim modifiedInfo As String

        folderPath = ""
        contactInfo = ""

        folderPath = m_engine.YSFolderPath(olFolder)
        errorhere = 4
        ' If the engine gives no path, the folder's name is used, and "Unspecified" when no folder
        ' was passed.
        If folderPath = "" Then
            If Not olFolder Is Nothing Then
                folderPath = olFolder.Name
            Else
                folderPath = "Unspecified"
            End If
        End If
        errorhere = 6
        'Get last change info
        If CYSUtil.OutlookTypeName(olItem) = "MailItem" Then
            errorhere = 8
            ' Sender and subject are read through this wrapper object once the item is assigned to
            ' it, while ReceivedTime and EntryId are read from the item itself.
            Dim safeMailItem As Object = CreateObject("SSOutlook.SSSafeMailItem")
            errorhere = 10
            safeMailItem.item = olItem
            errorhere = 12
            sMessage = "<br /><br />Folder: " & HtmlText(folderPath) & "<br />" & "Received Date: " & olItem.ReceivedTime & "<br />" & "From: " & HtmlText(safeMailItem.SenderName) & "<br />" & "Subject: " & _
                "<a href=" & Chr(34) & "outlook:" & olItem.EntryId & Chr(34) & ">" & _
                HtmlText(safeMailItem.Subject) & "</a>"

            errorhere = 14
            safeMailItem = Nothing
        Else
            errorhere = 16
            Dim props = New ElnetoShared.CExtendedMAPIProperties
            ' An empty modifier name is shown as "(Unknown)" after this step.
            Dim lastModifiedBy As String = props.GetLastModifierName(olItem)
            props = Nothing
            errorhere = 18
            If lastModifiedBy = "" Then
                lastModifiedBy = "(Unknown)"
            End If
            errorhere = 20
            modifiedInfo = olItem.LastModificationTime
            errorhere = 21
            If CYSUtil.OutlookTypeName(olItem) = "AppointmentItem" Then
                ' Under Resume Next a failed GetInspector leaves olInspector Nothing, so
                ' subjectInfo stays empty and the failing Close is skipped; a failure while
                ' building the start, end and location line leaves contactInfo empty. The normal
                ' handler is restored right after.
                On Error Resume Next
                ' The title comes from the inspector's caption; closing with olDiscard drops any
                ' change made through the opened inspector.
                Dim olInspector As Microsoft.Office.Interop.Outlook.Inspector = olItem.GetInspector
                errorhere = 220
                If Not olInspector Is Nothing Then
                    subjectInfo = olInspector.Caption
                End If
                errorhere = 222
                olInspector.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard)
                errorhere = 224
                olInspector = Nothing
                contactInfo = "Start: " & olItem.Start & "<br />" & _
                                "End: " & olItem.End & "<br />" & _
                                "Location: " & HtmlText(olItem.Location) & "<br />"
                On Error GoTo ErrorHandler
            ElseIf CYSUtil.OutlookTypeName(olItem) <> "DocumentItem" Then
                On Error Resume Next
                Dim olInspector As Microsoft.Office.Interop.Outlook.Inspector = olItem.GetInspector
                errorhere = 22
                If Not olInspector Is Nothing Then
                    subjectInfo = olInspector.Caption
                End If
                errorhere = 24
                olInspector.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard)
                errorhere = 26
                olInspector = Nothing
                On Error GoTo ErrorHandler
            Else
                errorhere = 28
                subjectInfo = olItem.Subject
            End If
            errorhere = 30
            sMessage = "<br /><br />Folder: " & HtmlText(folderPath) & "<br />" & _
                       "Item: " & "<a href=" & Chr(34) & "outlook:" & olItem.EntryId & Chr(34) & ">" & HtmlText(subjectInfo) & "</a>" & "<br />" & _
                        contactInfo & _
                        "Last Changed By: " & HtmlText(lastModifiedBy) & "<br />" & _
                        "Last Modified At: " & modifiedInfo
            ' Only non-mail items are recorded, and DevelopDisplayMessage adds the same EntryID
            ' again, so each reported non-mail item appears twice in the collection.
            m_emailURLs.Add(olItem.EntryID)
        End If
        errorhere = 36
        DevelopMessage = sMessage
        Exit Function
ErrorHandler:
        Dim msg As String = "Error occurred at line number " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, , "WatchFolders.DevelopMessage")
        Exit Function
    End Function
    ''' <summary>
    ''' Same fragment layout and fallbacks as DevelopMessage, used for m_messageBody; only the link
    ''' format differs, and it too adds non-mail EntryIDs to m_emailURLs, so it needs the collection
    ''' TimerOccurred creates.
    ''' </summary>
    Private Function DevelopDisplayMessage(ByRef olFolder As Microsoft.Office.Interop.Outlook.MAPIFolder, _
                                           ByRef olItem As Object) As String
        On Error GoTo ErrorHandler
        Dim errorhere As Integer = 2
        Dim contactInfo As String = ""
        Dim folderPath As String
        Dim subjectInfo As String = ""
        Dim sMessage As String
        Dim modifiedInfo As String

        folderPath = ""
        contactInfo = ""

        folderPath = m_engine.YSFolderPath(olFolder)
        errorhere = 4
        If folderPath = "" Then
            If Not olFolder Is Nothing Then
                folderPath = olFolder.Name
            Else
                folderPath = "Unspecified"
            End If
        End If
        errorhere = 6
        'Get last change info
        If CYSUtil.OutlookTypeName(olItem) = "MailItem" Then
            errorhere = 8
            Dim safeMailItem As Object = CreateObject("SSOutlook.SSSafeMailItem")
            errorhere = 10
            safeMailItem.item = olItem
            errorhere = 12
            ' This link has the form outlook:<type name>:<item EntryID>:<parent folder StoreID>,
            ' for example outlook:MailItem:<id>:<store id>. It differs from the link
            ' DevelopMessage builds.
            sMessage = "<br /><br />Folder: " & HtmlText(folderPath) & "<br />" & "Received Date: " & olItem.ReceivedTime & "<br />" & "From: " & HtmlText(safeMailItem.SenderName) & "<br />" & "Subject: " & _
                "<a href=" & Chr(34) & "outlook:" & CYSUtil.OutlookTypeName(olItem) & ":" & olItem.EntryId & ":" & olItem.Parent.StoreID & Chr(34) & ">" & _
                HtmlText(safeMailItem.Subject) & "</a>"

            errorhere = 14
            safeMailItem = Nothing
        Else
            errorhere = 16
            Dim props = New ElnetoShared.CExtendedMAPIProperties
            Dim lastModifiedBy As String = props.GetLastModifierName(olItem)
            props = Nothing
            errorhere = 18
            If lastModifiedBy = "" Then
                lastModifiedBy = "(Unknown)"
            End If
            errorhere = 20
            modifiedInfo = olItem.LastModificationTime
            errorhere = 21
            If CYSUtil.OutlookTypeName(olItem) = "AppointmentItem" Then
                ' Resume Next has the same effect as in DevelopMessage: inspector or
                ' appointment-field failures leave subjectInfo or contactInfo empty instead of
                ' reaching the handler.
                On Error Resume Next
                Dim olInspector As Microsoft.Office.Interop.Outlook.Inspector = olItem.GetInspector
                errorhere = 220
                If Not olInspector Is Nothing Then
                    subjectInfo = olInspector.Caption
                End If
                errorhere = 222
                olInspector.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard)
                errorhere = 224
                olInspector = Nothing
                contactInfo = "Start: " & olItem.Start & "<br />" & _
                                "End: " & olItem.End & "<br />" & _
                                "Location: " & HtmlText(olItem.Location) & "<br />"
                On Error GoTo ErrorHandler
            ElseIf CYSUtil.OutlookTypeName(olItem) <> "DocumentItem" Then
                On Error Resume Next
                Dim olInspector As Microsoft.Office.Interop.Outlook.Inspector = olItem.GetInspector
                errorhere = 22
                If Not olInspector Is Nothing Then
                    subjectInfo = olInspector.Caption
                End If
                errorhere = 24
                olInspector.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard)
                errorhere = 26
                olInspector = Nothing
                On Error GoTo ErrorHandler
            Else
                errorhere = 28
                subjectInfo = olItem.Subject
            End If
            errorhere = 30
            ' The parent folder StoreID is read for every item, so an item whose parent cannot be
            ' reached sends this builder to its handler.
            sMessage = "<br /><br />Folder: " & HtmlText(folderPath) & "<br />" & _
                       "Item: " & "<a href=" & Chr(34) & "outlook:" & CYSUtil.OutlookTypeName(olItem) & ":" & olItem.EntryId & ":" & olItem.Parent.StoreID & Chr(34) & ">" & HtmlText(subjectInfo) & "</a>" & "<br />" & _
                        contactInfo & _
                        "Last Changed By: " & HtmlText(lastModifiedBy) & "<br />" & _
                        "Last Modified At: " & modifiedInfo
            m_emailURLs.Add(olItem.EntryID)
        End If
        errorhere = 36
        DevelopDisplayMessage = sMessage
        Exit Function
' As in DevelopMessage, the function value stays Nothing here, so the caller appends no text for
' this item.
ErrorHandler:
        Dim msg As String = "Error occurred at line number " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, , "WatchFolders.DevelopDisplayMessage")
        Exit Function
    End Function
    'Encode a plain text value for inclusion in the HTML summaries
    Private Function HtmlText(ByVal value As Object) As String
        ' Convert.ToString turns Nothing into an empty string and dates or numbers into their
        ' text, and HtmlEncode escapes markup characters, so a subject of "A & <B>" becomes "A
        ' &amp; &lt;B&gt;".
        Return System.Net.WebUtility.HtmlEncode(Convert.ToString(value))
    End Function
    'If any settings are changed, this routine should be called to make the timer stop and then start up again
    Public Sub RefreshSettings()
        ' Stopping first and then creating a new timer makes a settings change take effect at
        ' once; the scan at the end runs even when the frequency is 0 or negative, in which case
        ' no timer is started.
        On Error GoTo ErrorHandler

        Dim errorhere As Integer = 2
        Dim refreshFrequency As Integer

        WriteToLog("RefreshTimer.RefreshSettings", "Refreshing timer intervals")
        errorhere = 230
        KillApplicationTimer()
        errorhere = 4
        refreshFrequency = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "RefreshFrequency", "0")
        If refreshFrequency > 0 Then
            ' RefreshFrequency is in minutes: 5 becomes 300 and then 300000 milliseconds. The
            ' arithmetic is Integer, so values above 35791 overflow at the second step and reach
            ' the handler with step 4 reported.
            refreshFrequency = refreshFrequency * 60    'convert to seconds
            refreshFrequency = refreshFrequency * 1000  'converrt to milliseconds
            errorhere = 6
            SetApplicationTimer(refreshFrequency)
            errorhere = 8
        End If
        errorhere = 10
        ' TimerOccurred has its own handler, so its errors are reported there rather than here.
        TimerOccurred()
        Exit Sub
ErrorHandler:
        Dim details As String = "Error occurred at line number " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(details, , "WatchFolders.RefreshSettings")
        Err.Clear()
        Exit Sub
    End Sub
    'This allows you to override the logic processing of the message in the rest of the code
    Private Function FilterCheck(ByRef olItem As Object) As Boolean
        ' Returns True when NotifyAll is nonzero (default "1"); otherwise True only if some
        ' enabled keyword group for the item's type matches. Mail and post items check subject,
        ' body and sender name; contacts last name, company and categories; tasks subject, body
        ' and owner; appointments subject and body. Any other type, or a type with no enabled
        ' group, gives False.
        On Error GoTo ErrorHandler
        Dim errorhere As Integer = 2
        Dim notifyAll As Integer
        Dim sVal As String
        Dim sCompare As String
        Dim compare As Integer
        Dim i As Integer
        Dim myKeywords As ElnetoShared.CKeywords
        Dim olMailItem As Object
        Dim olContactItem As Object
        Dim olTaskItem As Object
        Dim olAppointmentItem As Object

        ' The handler falls through to End Function without assigning, so an error returns this
        ' False.
        FilterCheck = False

        Dim yesNotify As Boolean = False
        ' NotifyAll is read as the master switch, and the same variable is then reused for each
        ' group's Enabled flag.
        notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "NotifyAll", "1")   'In case of old "All" notice semantics
        If notifyAll = 0 Then
            WriteToLog("FilterCheck", "Checking type: " & CYSUtil.OutlookTypeName(olItem))
            If (CYSUtil.OutlookTypeName(olItem) = "MailItem") Or (CYSUtil.OutlookTypeName(olItem) = "PostItem") Then
                'Filter Email items
                errorhere = 110
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailSubjectEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailSubject", "")
                ' The item text is lowercased before comparison while each keyword phrase is
                ' passed as CKeywords returns it; the first matching phrase ends this group's
                ' loop, and groups combine by OR, so one match anywhere is enough.
                If notifyAll Then
                    olMailItem = CreateObject("SSOutlook.SSSafeMailItem")
                    olMailItem.item = olItem
                    sCompare = olMailItem.Subject
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olMailItem = Nothing
                End If
                'Filter Email Body
                errorhere = 120
                ' The body group runs even when the subject already matched; a group can only set
                ' yesNotify to True, never back to False.
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailBodyEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailBody", "")
                If notifyAll Then
                    olMailItem = CreateObject("SSOutlook.SSSafeMailItem")
                    olMailItem.item = olItem
                    sCompare = olMailItem.Body
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olMailItem = Nothing
                End If
                'Filter Email From
                errorhere = 130
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailFromEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "EmailFrom", "")
                If notifyAll Then
                    olMailItem = CreateObject("SSOutlook.SSSafeMailItem")
                    olMailItem.item = olItem
                    sCompare = olMailItem.SenderName
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olMailItem = Nothing
                End If
            ElseIf CYSUtil.OutlookTypeName(olItem) = "ContactItem" Then
                'Filter Contacts
                errorhere = 210
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactLastNameEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactLastName", "")
                If notifyAll Then
                    ' Contact fields are read through a contact wrapper object, and categories are
                    ' compared as the single text the wrapper returns.
                    olContactItem = CreateObject("SSOutlook.SSSafeContactItem")
                    olContactItem.item = olItem
                    sCompare = olContactItem.LastName
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olContactItem = Nothing
                End If
                'Filter Contacts Company Name
                errorhere = 220
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactCompanyNameEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactCompanyName", "")
                If notifyAll Then
                    olContactItem = CreateObject("SSOutlook.SSSafeContactItem")
                    olContactItem.item = olItem
                    sCompare = olContactItem.CompanyName
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olContactItem = Nothing
                End If
                'Filter Contacts Categories
                errorhere = 230
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactCategoriesEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ContactCategories", "")
                If notifyAll Then
                    olContactItem = CreateObject("SSOutlook.SSSafeContactItem")
                    olContactItem.item = olItem
                    sCompare = olContactItem.Categories
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olContactItem = Nothing
                End If
            ElseIf CYSUtil.OutlookTypeName(olItem) = "TaskItem" Then
                'Filter Tasks
                errorhere = 310
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskSubjectEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskSubject", "")
                If notifyAll Then
                    olTaskItem = CreateObject("SSOutlook.SSSafeTaskItem")
                    olTaskItem.item = olItem
                    sCompare = olTaskItem.Subject
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olTaskItem = Nothing
                End If
                'Filter Tasks Body
                errorhere = 320
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskBodyEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskBody", "")
                If notifyAll Then
                    olTaskItem = CreateObject("SSOutlook.SSSafeTaskItem")
                    olTaskItem.item = olItem
                    sCompare = olTaskItem.Body
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olTaskItem = Nothing
                End If
                'Filter Tasks AssignedTo
                errorhere = 330
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskAssignedToEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TaskAssignedTo", "")
                If notifyAll Then
                    olTaskItem = CreateObject("SSOutlook.SSSafeTaskItem")
                    olTaskItem.item = olItem
                    ' The TaskAssignedTo setting is matched against the task's Owner field.
                    sCompare = olTaskItem.Owner
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olTaskItem = Nothing
                End If
            ElseIf CYSUtil.OutlookTypeName(olItem) = "AppointmentItem" Then
                'Filter Appointments
                errorhere = 410
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AppointmentSubjectEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AppointmentSubject", "")
                If notifyAll Then
                    olAppointmentItem = CreateObject("SSOutlook.SSSafeAppointmentItem")
                    olAppointmentItem.item = olItem
                    sCompare = olAppointmentItem.Subject
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olAppointmentItem = Nothing
                End If
                'Filter Appointments Body
                errorhere = 420
                notifyAll = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AppointmentBodyEnabled", "0")
                sVal = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AppointmentBody", "")
                If notifyAll Then
                    olAppointmentItem = CreateObject("SSOutlook.SSSafeAppointmentItem")
                    olAppointmentItem.item = olItem
                    sCompare = olAppointmentItem.Body
                    sCompare = LCase(sCompare)
                    myKeywords = New ElnetoShared.CKeywords()
                    myKeywords.KeywordList = sVal
                    For i = 1 To myKeywords.PhraseCount
                        sVal = myKeywords.PhraseItem(i)
                        compare = CYSUtil.YSUtil_Compare(sCompare, sVal)
                        If compare Then
                            yesNotify = True
                            Exit For
                        End If
                    Next i
                    myKeywords = Nothing
                    olAppointmentItem = Nothing
                End If
            End If
        Else    'Notify on all, no filtering
            yesNotify = True
        End If
        ' Returning here keeps control from falling into the handler below.
        Return yesNotify
ErrorHandler:
        Dim msg As String = "Error occurred at line number: " & CStr(errorhere) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, , "WatchFolders.FilterCheck")
    End Function
    'Log the incoming message to a log file in My Docs
    Public Function LogMessage(ByRef message As String) As Boolean
        On Error GoTo ErrorHandler
        Dim wFile As IO.StreamWriter
        Dim fname As String
        fname = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Elneto Software\WatchOutlookFolderLog.txt"
        ' The message is added to the end of the file, which is created when missing. No newline
        ' is added. If the Elneto Software folder does not exist, the handler runs and the
        ' function returns False.
        wFile = My.Computer.FileSystem.OpenTextFileWriter(fname, True)
        wFile.Write(message)
        wFile.Flush()
        ' Closing after the flush releases the file so the next call can reopen it for append.
        wFile.Close()
        LogMessage = True
        Exit Function
ErrorHandler:
        Dim msg As String = "Error occurred writing file.  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(msg, MsgBoxResult.Ok, "WatchFolders.LogMessage")
        Exit Function
    End Function
    Public Sub WriteToLog(ByRef moduleName As String, ByRef message As String)

        ' A new CLog is made for each call and given m_section as the section, so every entry from
        ' this module is tagged with that section and the caller name passed as moduleName.
        Dim log As ElnetoShared.CLog = New ElnetoShared.CLog
        log.SaveMessage(m_section, moduleName, message, False)
        log = Nothing

    End Sub
End Module
