Imports System.IO
Imports Microsoft.Office.Interop
Imports ElnetoInterfaceEngine

''' <summary>
''' Tests the add-in's lifecycle through IModuleAPI, plus the message-log helper reached by
''' reflection.
''' </summary>
Public Class WatcherTests
    Inherits TestBase

    <Test>
    Public Sub StartupSavesTheAddInIdAndShutdownClearsOnce()
        Dim log As String = ElnetoShared.YSUtil_GetAppDataFolder(False) & "Engine.log"
        ' Counts the engine log lines that mention stopping, or gives 0 while no log exists. The
        ' log grows across runs, so the test compares counts rather than checking an absolute
        ' number.
        Dim stops As Func(Of Integer) = Function() If(File.Exists(log), File.ReadAllLines(log).Count(Function(l) l.Contains("is stopping")), 0)
        Dim before As Integer = stops()
        ' The watcher is created late-bound by its ProgID.
        Dim watcher As IModuleAPI = CreateObject("CWatchFolders_NET.CWatchFolders")
        Dim engine As Object = New Example.Engine(App)
        watcher.YSStartup(engine)
        ' Startup must store the watcher's own Key under AddInId.
        Assert.That(Setting("AddInId"), [Is].EqualTo(watcher.Key))
        Assert.That(watcher.YSSendMessage("anything"), [Is].EqualTo("noerror"))

        ' Opening an explorer between startup and shutdown must not add a stopping line.
        watcher.YSExplorerOpen(App.ActiveExplorer())
        watcher.YSShutdown()
        ' The second shutdown must log nothing, so the count rises by exactly one: 4 stopping
        ' lines before gives 5 after.
        watcher.YSShutdown()
        Assert.That(stops(), [Is].EqualTo(before + 1))
    End Sub

    <Test>
    Public Sub TheMessageLogKeepsEarlierMessages()
        Dim log As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Elneto Software", "WatchOutlookFolderLog.txt")
        ' The folder is created first because File.Delete throws when the directory is missing.
        ' Deleting the file makes the log start empty.
        Directory.CreateDirectory(Path.GetDirectoryName(log))
        File.Delete(log)
        ' LogMessage is looked up by name on RefreshTimer. Invoking it with Nothing as the target
        ' requires it to be Shared.
        Dim logMessage As Reflection.MethodInfo = GetType(Global.WatchFolders.CWatchFolders).Assembly.GetType("WatchFolders.RefreshTimer").GetMethod("LogMessage")
        For Each message As String In {"first ", "second"}
            Assert.That(logMessage.Invoke(Nothing, {message}), [Is].True)
        Next
        ' Messages are appended with no separator, so "first " plus "second" gives "first second".
        ' This shows the earlier text is kept, not overwritten.
        Assert.That(File.ReadAllText(log), [Is].EqualTo("first second"))
    End Sub

End Class

''' <summary>
''' Drives the watcher window through late-bound SetTimer calls, then checks the saved settings, the
''' message header and body, the HTML report, the sent mail and the sound file.
''' </summary>
Public Class WatchingTests
    Inherits TestBase

    ''' <summary>
    ''' Deleted before every test, so an existence check sees only what that test produced.
    ''' </summary>
    Private ReadOnly Report As String = ElnetoShared.YSUtil_GetAppDataFolder(False) & "WatchFolders.html"

    <SetUp>
    Public Sub NoReportYet()
        File.Delete(Report)
    End Sub

    ''' <summary>Watches the Inbox (by default), Sent Items and a folder gone since; the last check was an hour ago.</summary>
    Private Sub WatchInboxAndSentItems()
        Save("FolderCount", "3")
        Save("FolderEntryId3", "476F6E65")
        ' Unlike entry 2, this entry gets no store id.
        Save("FolderEntryId1", "Uninitialized")
        Dim sent As Outlook.MAPIFolder = App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
        Save("FolderEntryId2", sent.EntryID)
        Save("FolderStoreId2", sent.StoreID)
        ' Items stamped before this moment count as old, and items stamped after it count as newly
        ' changed.
        Save("FolderLastCheck", CStr(Now.AddHours(-1)))
    End Sub

    <Test>
    Public Sub StartingChecksAtOnceAndArmsTheTimerForTheRefreshFrequency()
        Save("FolderCount", "1")
        ' With 0 minutes the timer must stay off. With 2 minutes the interval is 2 × 60000 =
        ' 120000 ms.
        For Each minutes As Integer In {0, 2}
            Save("RefreshFrequency", CStr(minutes))
            ' "First Time" is not a date, so a date here after starting proves a check ran at
            ' once.
            Save("FolderLastCheck", "First Time")
            Dim window As Form = StartWatcher()
            Assert.That(window.Visible, [Is].False)
            Assert.That(IsDate(Setting("FolderLastCheck")), [Is].True)
            ' Timer1 is a non-public instance property, so it is read through reflection.
            Dim timer As Timer = window.GetType().GetProperty("Timer1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(window)
            Assert.That(timer.Enabled, [Is].EqualTo(minutes > 0))
            If minutes > 0 Then Assert.That(timer.Interval, [Is].EqualTo(minutes * 60000))
            ' The watcher is shut down and dropped before the next frequency is tried.
            Watcher.YSShutdown()
            Watcher = Nothing
        Next
    End Sub

    <Test>
    Public Sub FirstCheckReportsNothingAndALaterOneOnlyItemsChangedSince()
        Save("FolderCount", "2")
        Save("DisplayNotification", "1")
        WriteItem("Inbox", "old.txt", Now.AddMinutes(-5), "Subject: Before watching")
        Dim window As Object = StartWatcher()
        ' The first check reports nothing, not even the item written before watching, and writes
        ' no report.
        Assert.That(window.MessageBody, [Is].Empty)
        Assert.That(File.Exists(Report), [Is].False)
        ' An unparsable last-check value is handled like a first check: the body stays empty and a
        ' date replaces the value.
        Save("FolderLastCheck", "unreadable")
        window.SetTimer()
        Assert.That(window.MessageBody, [Is].Empty)
        Assert.That(IsDate(Setting("FolderLastCheck")), [Is].True)

        WatchInboxAndSentItems()
        ' Against a last check one hour ago, this two-hour-old item and the future-stamped one are
        ' left out. The 30- and 20-minute items from two folders make 2.
        WriteItem("Inbox", "old.txt", Now.AddHours(-2), "Subject: Before the last check")
        WriteItem("Inbox", "new.txt", Now.AddMinutes(-30), "Subject: Changed in the inbox", "SenderName: Alice")
        WriteItem("Inbox", "later.txt", Now.AddHours(1), "Subject: Stamped in the future")
        WriteItem("Sent Items", "sent.txt", Now.AddMinutes(-20), "Subject: Changed in sent items")
        window.SetTimer()
        Assert.That(window.MessageHeader, [Is].EqualTo("Found 2 newly changed items"))
        Assert.That(window.MessageBody, Does.Contain("Changed in the inbox").And.Contains("Changed in sent items").And.Contains("From: Alice"))
        Assert.That(window.MessageBody, Does.Not.Contain("Before the last check").And.Not.Contains("Stamped in the future"))
    End Sub

    <Test>
    Public Sub KeywordFiltersPassOnlyItemsWhoseEnabledFieldsHoldAPhrase()
        Dim window As Object = WatchInbox()
        ' With NotifyAll off, only items matching an enabled keyword filter are reported.
        Save("NotifyAll", "0")
        ' Each filter saves a phrase and a matching Enabled flag. The subject filter is saved but
        ' left disabled, and the company filter holds two comma-separated phrases.
        For Each filter As String() In {({"EmailFrom", "billing"}), ({"ContactCompanyName", "acme, Initech"}), ({"TaskAssignedTo", "Bob"}), ({"AppointmentBody", "budget"}), ({"EmailSubject", "lunch"})}
            Save(filter(0) & "Enabled", If(filter(0) = "EmailSubject", "0", "1"))
            Save(filter(0), filter(1))
        Next
        Dim changed As Date = Now.AddMinutes(-30)
        ' Traced: item 1 passes on its sender, ignoring case. Item 2 fails because only its
        ' disabled subject matches. Item 3 passes on company, ignoring case. Item 4 passes on
        ' owner. Item 5 fails. Item 6 passes on its body. Item 7 fails because "lunch" is only in
        ' its subject. That gives 4.
        WriteItem("Inbox", "1.txt", changed, "Subject: Lunch invoice", "SenderName: Billing Dept")
        WriteItem("Inbox", "2.txt", changed, "Subject: Lunch on Friday", "SenderName: Alice")
        WriteItem("Inbox", "3.txt", changed, "Class: ContactItem", "Subject: Peter Gibbons", "CompanyName: INITECH")
        WriteItem("Inbox", "4.txt", changed, "Class: TaskItem", "Subject: Report", "Owner: Bob Jones", "LastModifierName: Bob Jones")
        WriteItem("Inbox", "5.txt", changed, "Class: TaskItem", "Subject: Filing", "Owner: Carol")
        WriteItem("Inbox", "6.txt", changed, "Class: AppointmentItem", "Subject: Review", "Location: Room 1", "", "Go through the budget.")
        WriteItem("Inbox", "7.txt", changed, "Class: AppointmentItem", "Subject: Team lunch", "", "Pizza.")
        window.SetTimer()
        Assert.That(window.MessageHeader, [Is].EqualTo("Found 4 newly changed items"))
        Assert.That(window.MessageBody, Does.Contain("Lunch invoice").And.Contains("Peter Gibbons - Contact").And.Contains("Report - Task").And.Contains("Review - Appointment"))
        ' The detail lines show the last modifier's name, "(Unknown)" where an item has none, and
        ' an appointment's location.
        Assert.That(window.MessageBody, Does.Contain("Last Changed By: Bob Jones").And.Contains("Last Changed By: (Unknown)").And.Contains("Location: Room 1"))

        ' With every field filter off and NotifyAll still 0, no item can pass, so the body must be
        ' empty.
        For Each field As String In {"EmailFrom", "ContactCompanyName", "TaskAssignedTo", "AppointmentBody"}
            Save(field & "Enabled", "0")
        Next
        ' Moving the last check back makes the same items newly changed again.
        Save("FolderLastCheck", CStr(Now.AddHours(-1)))
        window.SetTimer()
        Assert.That(window.MessageBody, [Is].Empty)
    End Sub

    <Test>
    Public Sub TheDesktopWindowShowsTheEncodedSummaryOnlyWhenWanted()
        Dim window As Object = WatchInbox()
        ' The ampersand and angle brackets exercise the HTML encoding of the report.
        Dim item As String = WriteItem("Inbox", "a.txt", Now.AddMinutes(-30), "Subject: Q&A <draft>", "SenderName: Tom & Jerry")
        Save("DisplayNotification", "0")
        window.SetTimer()
        Assert.That(window.Visible, [Is].False)
        Assert.That(File.Exists(Report), [Is].False)

        Save("DisplayNotification", "1")
        ' The last check is reset so the item counts again on this check.
        Save("FolderLastCheck", CStr(Now.AddHours(-1)))
        window.SetTimer()
        Assert.That(window.Visible, [Is].True)
        Dim inbox As Outlook.MAPIFolder = App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        Dim entryId As String = inbox.Items.Item(1).EntryID
        ' Each item links as outlook:MailItem:EntryID:StoreID, and the link text is HTML-encoded.
        Assert.That(File.ReadAllText(Report), Does.Contain("<title>Found 1 newly changed items</title>").And.Contains("Folder: " & inbox.FolderPath).And.Contains("From: Tom &amp; Jerry").And.Contains(">Q&amp;A &lt;draft&gt;</a>").And.Contains("href=""outlook:MailItem:" & entryId & ":" & inbox.StoreID & """"))
    End Sub

    <Test>
    Public Sub ASummaryMailGoesToTheRecipientsWhenWanted()
        Dim window As Object = WatchInbox()
        WriteItem("Inbox", "a.txt", Now.AddMinutes(-30), "Subject: Quarterly figures")
        Save("SendEmailTo", "1")
        Save("EmailTo", "bob@example.com")
        window.SetTimer()
        ' Exactly one file in the mailbox's Sent Items means exactly one summary mail was sent.
        Dim sent() As String = Directory.GetFiles(Path.Combine(Mailbox, "Sent Items"))
        Assert.That(sent.Length, [Is].EqualTo(1))
        Assert.That(File.ReadAllText(sent(0)), Does.Contain("Subject: Watch Outlook Folder Notification for Inbox").And.Contains("To: bob@example.com").And.Contains(">Quarterly figures</a>").And.Contains("outlook:"))
    End Sub

    <Test>
    Public Sub TheSoundFileIsPlayedOnlyWhenWanted()
        Dim window As Object = WatchInbox()
        WriteItem("Inbox", "a.txt", Now.AddMinutes(-30), "Subject: Ring")
        Dim sound As String = WriteWave()
        Save("WAVFilePathName", sound)
        Dim untouched As Date = Now.AddDays(-1)
        ' The access time is set back a day so that any read of the file would show.
        File.SetLastAccessTime(sound, untouched)
        ' Playing reads the file, which moves its access time on.
        Save("PlaySoundWanted", "0")
        window.SetTimer()
        ' The pause gives a background playback time to touch the file before the access time is
        ' compared.
        Threading.Thread.Sleep(1000)
        Assert.That(File.GetLastAccessTime(sound), [Is].EqualTo(untouched))

        Save("PlaySoundWanted", "1")
        Save("FolderLastCheck", CStr(Now.AddHours(-1)))
        window.SetTimer()
        AssertPlayed(sound, untouched)
    End Sub

    <Test>
    Public Sub SwitchedOffTheWatcherDoesNotCheck()
        ' Saving False under WatchFolders switches the watcher off.
        SaveSetting(ElnetoShared.YSUtil_GetAppTitle(), "ElnetoSoftware", "WatchFolders", "False")
        Save("FolderCount", "1")
        StartWatcher()
        ' No check runs, so FolderLastCheck is never written.
        Assert.That(Setting("FolderLastCheck"), [Is].Empty)
    End Sub
End Class
