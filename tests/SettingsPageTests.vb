Imports System.IO
Imports Microsoft.Office.Interop
Imports ElnetoInterfaceEngine

Public Class SettingsPageTests
    Inherits TestBase

    ''' <summary>
    ''' Finds the control by Name anywhere under the window and raises its Click through Press, so a
    ''' button on a tab that is not showing still responds.
    ''' </summary>
    Private Shared Sub Click(ByVal window As Form, ByVal name As String)
        Press(Named(window, name))
    End Sub

    ''' <summary>
    ''' The settings page is the first control under the window that implements IModulePropAPI; the
    ''' tests call Apply, Dirty and SendPropMessage on it directly rather than through the window's
    ''' buttons.
    ''' </summary>
    Private Shared Function Page(ByVal window As Form) As IModulePropAPI
        Return FindControl(Of Control)(window, Function(c) TypeOf c Is IModulePropAPI)
    End Function

    <Test>
    Public Sub OpeningWritesTheDefaultsThenListsTheWatchedInboxByItsPath()
        ' Settings are cleared before each test, so this first opening has to write the defaults
        ' itself: a frequency of 120, notification on, and the Inbox as the one watched folder.
        Dim first As Form = OpenOptions()
        Dim inbox As Outlook.MAPIFolder = App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        Assert.That(Setting("RefreshFrequency"), [Is].EqualTo("120"))
        Assert.That(Named(first, "txtRefreshFrequency").Text, [Is].EqualTo("120"))
        Assert.That(Named(first, "chkdisplayNotification").Checked, [Is].True)
        Assert.That(Named(first, "lstFolderName").Items, [Is].EqualTo({inbox.FolderPath}))
        first.Dispose()

        ' The second opening reads back what the first one saved: the Inbox's entry and store IDs
        ' are stored under index 1, and the list still shows the Inbox path.
        Dim window As Form = OpenOptions()
        Assert.That(Setting("FolderEntryId1"), [Is].EqualTo(inbox.EntryID))
        Assert.That(Setting("FolderStoreId1"), [Is].EqualTo(inbox.StoreID))
        Assert.That(Named(window, "lstFolderName").Items, [Is].EqualTo({inbox.FolderPath}))
        Assert.That(Named(window, "tabControl1").SelectedIndex, [Is].EqualTo(0))
        window.Dispose()

        ' A folder whose saved ID is out of date is found again by its standard name.
        Save("FolderName1", "Sent Items")
        ' Only the name and entry ID are replaced; FolderStoreId1 still holds the Inbox's store
        ' ID. The expected list holds the Sent Items path, so the page must fall back to the saved
        ' name.
        Save("FolderEntryId1", "476F6E65")
        window = OpenOptions()
        Assert.That(Named(window, "lstFolderName").Items, [Is].EqualTo({App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).FolderPath}))
    End Sub

    <Test>
    Public Sub ChosenFoldersAreSavedAtOnceAndCancelChangesNothing()
        Directory.CreateDirectory(Path.Combine(Mailbox, "Projects"))
        Dim window As Form = OpenOptions()
        Dim list As ListBox = Named(window, "lstFolderName")
        AnswerDialogs(Pick("\Projects"))
        Click(window, "cmdChooseSingleFolder")
        Assert.That({Setting("FolderCount"), Setting("FolderName1")}, [Is].EqualTo({"1", "Projects"}))
        Dim projects As Outlook.MAPIFolder = App.GetNamespace("MAPI").GetFolderFromID(Setting("FolderEntryId1"), Setting("FolderStoreId1"))
        Assert.That(list.Items, [Is].EqualTo({projects.FolderPath}))

        ' The multi-folder chooser keeps opening Select Folder dialogs until one is cancelled. Two
        ' picks and then Cancel replace the single Projects entry with two folders, numbered in
        ' the order they were picked.
        AnswerDialogs(Pick("\Inbox"), Pick("\Sent Items"), ClickButton("Cancel"))
        Click(window, "cmdChooseMultiFolder")
        Assert.That({Setting("FolderCount"), Setting("FolderName1"), Setting("FolderName2")}, [Is].EqualTo({"2", "Inbox", "Sent Items"}))
        Assert.That(list.Items.Count, [Is].EqualTo(2))

        ' A cancelled single pick leaves both the saved count and the list as they were, rather
        ' than clearing them.
        AnswerDialogs(ClickButton("Cancel"))
        Click(window, "cmdChooseSingleFolder")
        Assert.That({Setting("FolderCount"), Setting("FolderName1")}, [Is].EqualTo({"2", "Inbox"}))
        Assert.That(list.Items.Count, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub ToFillsTheRecipientsFromTheAddressBookAndCancelKeepsThem()
        ' The first line has only three columns, so the stub uses its address as the SMTP address.
        ' The second is an Exchange entry whose SMTP address differs from its address, and the
        ' expected text shows the page joins SMTP addresses with "; ".
        File.WriteAllLines(Path.Combine(Mailbox, "Address Book.txt"), {"Alice Smith" & vbTab & "SMTP" & vbTab & "alice@example.com",
                                                                        "Bob Jones" & vbTab & "EX" & vbTab & "/o=Example/cn=bob" & vbTab & "bob@example.com"})
        Dim window As Form = OpenOptions()
        AnswerDialogs(Pick("Alice", "Bob"))
        Click(window, "cmdChooseTo")
        Assert.That(Named(window, "txtEmailTo").Text, [Is].EqualTo("alice@example.com; bob@example.com"))
        AnswerDialogs(ClickButton("Cancel"))
        Click(window, "cmdChooseTo")
        Assert.That(Named(window, "txtEmailTo").Text, [Is].EqualTo("alice@example.com; bob@example.com"))
    End Sub

    <Test>
    Public Sub TheSoundFileIsFoundKeptPlayedAndApplied()
        Dim sound As String = WriteWave()
        Dim window As Form = OpenOptions()
        ' Checking and then unchecking makes sure the change handler runs whatever the box's
        ' starting state was, so the disabled buttons checked next come from that handler.
        Named(window, "chkPlaySound").Checked = True
        Named(window, "chkPlaySound").Checked = False
        Assert.That(Named(window, "cmdFind").Enabled OrElse Named(window, "cmdPlay").Enabled, [Is].False)
        Named(window, "chkPlaySound").Checked = True
        Assert.That(Named(window, "cmdFind").Enabled AndAlso Named(window, "cmdPlay").Enabled, [Is].True)

        ' Answers the open-file dialog by typing the full path into its editable file-name combo
        ' box and pressing Open.
        AnswerDialogs(Sub(dialog)
                          FindControl(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sound
                          ClickButton("Open")(dialog)
                      End Sub)
        Click(window, "cmdFind")
        ' The text box shows only the file name, while the folder is kept separately as the most
        ' recently used path.
        Assert.That(Named(window, "txtWavFile").Text, [Is].EqualTo("ring.wav"))
        Assert.That(Setting("WAVMRUPath"), [Is].EqualTo(Mailbox))

        ' Moving the access time back a day lets AssertPlayed tell that playing the sound actually
        ' read the file.
        Dim untouched As Date = Now.AddDays(-1)
        File.SetLastAccessTime(sound, untouched)
        Click(window, "cmdPlay")
        AssertPlayed(sound, untouched)
        Page(window).Apply()
        Assert.That({Setting("PlaySoundWanted"), Setting("WAVFilePathName")}, [Is].EqualTo({"1", sound}))
    End Sub

    <Test>
    Public Sub ApplyRefusesABadFrequencyAsksUnderFiveAndSavesOtherwise()
        Dim window As Form = OpenOptions()
        Named(window, "chkSendEmailTo").Checked = True
        Named(window, "txtEmailTo").Text = "bob@example.com"
        Dim frequency As Control = Named(window, "txtRefreshFrequency")
        frequency.Text = "soon"
        ' Each AnswerDialogs list must match exactly the modal windows Apply opens, because the
        ' timer stops after its last answer and any further dialog would block the test. A
        ' non-number brings two messages, while zero and an overflowing number bring one each.
        AnswerDialogs(ClickButton("OK"), ClickButton("OK"))
        Page(window).Apply()
        frequency.Text = "0"
        AnswerDialogs(ClickButton("OK"))
        Page(window).Apply()
        frequency.Text = "99999999999"
        AnswerDialogs(ClickButton("OK"))
        Page(window).Apply()
        frequency.Text = "3"
        ' At 3, below five, Apply asks first; after No one more message follows. The checks below
        ' show that no rejected Apply wrote anything, including the email flag that was switched
        ' on.
        AnswerDialogs(ClickButton("No"), ClickButton("OK"))
        Page(window).Apply()
        Assert.That({Setting("RefreshFrequency"), Setting("SendEmailTo")}, [Is].EqualTo({"120", "0"}))
        Assert.That(Page(window).Dirty, [Is].True)

        ' Answering Yes saves 3 without any further dialog.
        AnswerDialogs(ClickButton("Yes"))
        Page(window).Apply()
        Assert.That(Setting("RefreshFrequency"), [Is].EqualTo("3"))
        frequency.Text = "7"
        ' A valid 7 still brings one message and then saves every field. The notification and
        ' sound flags keep their defaults, and Dirty is cleared.
        AnswerDialogs(ClickButton("OK"))
        Page(window).Apply()
        Assert.That({Setting("RefreshFrequency"), Setting("SendEmailTo"), Setting("EmailTo"), Setting("DisplayNotification"), Setting("PlaySoundWanted")},
                    [Is].EqualTo({"7", "1", "bob@example.com", "1", "0"}))
        Assert.That(Page(window).Dirty, [Is].False)
    End Sub

    <Test>
    Public Sub ChangesMarkThePageDirtyAndHelpIsSentOncePerControl()
        Dim window As Form = OpenOptions()
        Dim apply As Button = FindControl(Of Button)(window, Function(b) b.Text = "Apply")
        ' Opening alone must leave the page clean, with Apply disabled until something is edited.
        Assert.That(Page(window).Dirty OrElse apply.Enabled, [Is].False)
        Named(window, "txtEmailTo").Text = "carol@example.com"
        Assert.That(Page(window).Dirty AndAlso apply.Enabled, [Is].True)

        Dim help As Label = Named(window, "lblHotHelp")
        ' Raises OnMouseMove through reflection because no real pointer is involved. The help
        ' label is filled from the control the pointer moved over.
        Dim moveOver As Action = Sub() GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Named(window, "cmdChooseTo"), {New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0)})
        moveOver()
        Assert.That(help.Text, Does.Contain("address book"))
        ' A second move over the same control leaves the cleared label empty, so help is only sent
        ' when the pointer reaches a different control, until "ResetHelpText" makes the page
        ' forget that control.
        help.Text = ""
        moveOver()
        Assert.That(help.Text, [Is].Empty)
        Assert.That(Page(window).SendPropMessage("ResetHelpText", ""), [Is].EqualTo("ok"))
        moveOver()
        Assert.That(help.Text, Does.Contain("address book"))

        ' Disabling the page must disable its tab control, and with it everything on the tabs.
        Page(window).Enabled = False
        Assert.That(Named(window, "tabControl1").Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub TheFiltersDialogShowsAndSavesTheFiltersTheWatcherApplies()
        ' These are saved before the page opens, so the filters dialog has to read them from
        ' settings.
        Save("NotifyAll", "0")
        Save("EmailSubjectEnabled", "1")
        Save("EmailSubject", "invoice")
        Dim window As Form = OpenOptions()
        Dim shown As String = ""
        AnswerDialogs(Sub(dialog)
                          shown = Named(dialog, "chkNotifyAll").Checked & " " & Named(dialog, "chkEmailSubject").Checked & " " & Named(dialog, "txtEmailSubject").Text
                          Named(dialog, "txtEmailSubject").Text = "report"
                          ClickButton("OK")(dialog)
                      End Sub)
        Click(window, "cmdfilters")
        Assert.That(shown, [Is].EqualTo("False True invoice"))
        ' EmailBodyEnabled was never saved, yet OK writes it as "0" along with the changed
        ' subject.
        Assert.That({Setting("NotifyAll"), Setting("EmailSubjectEnabled"), Setting("EmailSubject"), Setting("EmailBodyEnabled")}, [Is].EqualTo({"0", "1", "report", "0"}))

        AnswerDialogs(Sub(dialog)
                          Named(dialog, "chkNotifyAll").Checked = True
                          Named(dialog, "txtEmailSubject").Text = "lunch"
                          ClickButton("Cancel")(dialog)
                      End Sub)
        ' Cancel discards both edits, even though they were made in the dialog.
        Click(window, "cmdfilters")
        Assert.That({Setting("NotifyAll"), Setting("EmailSubject")}, [Is].EqualTo({"0", "report"}))

        ' The watcher finds the Inbox through the folder entry that the OpenOptions call above
        ' wrote. WatchInbox then moves the last check an hour back, so items changed 30 minutes
        ' ago fall inside the window.
        Dim watcherWindow As Object = WatchInbox()
        WriteItem("Inbox", "1.txt", Now.AddMinutes(-30), "Subject: Monthly Report")
        WriteItem("Inbox", "2.txt", Now.AddMinutes(-30), "Subject: Lunch")
        ' The asserts that follow show the check has run by the time SetTimer returns. The saved
        ' subject filter "report" matches "Monthly Report" in any case, so only one of the two
        ' items is reported.
        watcherWindow.SetTimer()
        Assert.That(watcherWindow.MessageHeader, [Is].EqualTo("Found 1 newly changed items"))
        Assert.That(watcherWindow.MessageBody, Does.Contain("Monthly Report").And.Not.Contains("Lunch"))
    End Sub
End Class
