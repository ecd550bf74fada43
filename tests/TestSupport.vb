Imports System.IO
Imports System.Threading
Imports Microsoft.Office.Interop
Imports ElnetoInterfaceEngine
Imports ElnetoShared

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>What the tests share: a fresh mailbox and settings, the module as the engine starts it, and dialogs answered.</summary>
Public MustInherit Class TestBase
    Protected Mailbox As String
    Protected App As Outlook.Application
    Protected Watcher As IModuleAPI

    <SetUp>
    Public Sub NewMailboxAndSettings()
        For Each section As String In {"WatchFolders", "ElnetoSoftware"}
            Try
                DeleteSetting(YSUtil_GetAppTitle(), section)
            Catch ex As ArgumentException
            End Try
        Next
        Mailbox = Path.Combine(Path.GetTempPath(), "mailbox-" & Guid.NewGuid().ToString("N"))
        App = New Outlook.Application(Mailbox)
    End Sub

    <TearDown>
    Public Sub CloseForms()
        If Watcher IsNot Nothing Then Watcher.YSShutdown()
        Watcher = Nothing
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        Directory.Delete(Mailbox, True)
    End Sub

    Protected Shared Sub Save(ByVal key As String, ByVal value As String)
        SaveSetting(YSUtil_GetAppTitle(), "WatchFolders", key, value)
    End Sub

    Protected Shared Function Setting(ByVal key As String) As String
        Return GetSetting(YSUtil_GetAppTitle(), "WatchFolders", key, "")
    End Function

    ''' <summary>Writes an item file of "Field: value" lines into a mailbox folder, modified at the given time.</summary>
    Protected Function WriteItem(ByVal folder As String, ByVal name As String, ByVal modified As Date, ByVal ParamArray fields() As String) As String
        Directory.CreateDirectory(Path.Combine(Mailbox, folder))
        Dim file As String = Path.Combine(Mailbox, folder, name)
        IO.File.WriteAllLines(file, fields)
        IO.File.SetLastWriteTime(file, modified)
        Return file
    End Function

    ''' <summary>Answers the modal windows that open next, one answer each in turn, from a timer on this thread.</summary>
    Protected Shared Sub AnswerDialogs(ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim answered As New List(Of Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso Not answered.Contains(f))
                                   If dialog Is Nothing Then Return
                                   answered.Add(dialog)
                                   If pending.Count = 1 Then timer.Stop()
                                   pending.Dequeue()(dialog)
                               End Sub
        timer.Start()
    End Sub

    Protected Shared Function ClickButton(ByVal text As String) As Action(Of Form)
        Return Sub(dialog) Press(FindControl(Of Button)(dialog, Function(b) b.Text.Replace("&", "") = text))
    End Function

    ''' <summary>Clicks a button as the user does, on whichever tab it stands.</summary>
    Protected Shared Sub Press(ByVal button As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    ''' <summary>Picks the list entries that hold these texts, then OK.</summary>
    Protected Shared Function Pick(ByVal ParamArray entries() As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim list As ListBox = FindControl(Of ListBox)(dialog, Function(l) True)
                   For Each entry As String In entries
                       list.SetSelected(list.Items.Cast(Of String)().ToList().FindIndex(Function(i) i.Contains(entry)), True)
                   Next
                   ClickButton("OK")(dialog)
               End Sub
    End Function

    Protected Shared Function Named(ByVal parent As Control, ByVal name As String) As Object
        Return FindControl(Of Control)(parent, Function(c) c.Name = name)
    End Function

    Protected Shared Function FindControl(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso match(CType(child, T)) Then Return CType(child, T)
            Dim found As T = FindControl(child, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The engine's Options window holding the settings page, shown.</summary>
    Protected Function OpenOptions() As Form
        Dim window As New Example.OptionsWindow(App, CreateObject("UC1_NET.UC1"))
        window.Show()
        Return window
    End Function

    ''' <summary>The watcher module as the engine starts it: created by ProgId, started, and an explorer opened.</summary>
    ''' <returns>The hidden window that checks and reports.</returns>
    Protected Function StartWatcher() As Object
        Watcher = CreateObject("CWatchFolders_NET.CWatchFolders")
        Watcher.YSStartup(New Example.Engine(App))
        Watcher.YSExplorerOpen(App.ActiveExplorer())
        Return Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = "frmDisplayMessage")
    End Function

    ''' <summary>Starts watching the Inbox; the first check is done and the next one looks back an hour.</summary>
    Protected Function WatchInbox() As Object
        Save("FolderCount", "1")
        Dim window As Object = StartWatcher()
        Save("FolderLastCheck", CStr(Now.AddHours(-1)))
        Return window
    End Function

    ''' <summary>A short silent WAV file.</summary>
    Protected Function WriteWave() As String
        Dim sound As String = Path.Combine(Mailbox, "ring.wav")
        Dim samples(799) As Byte
        Using wave As New BinaryWriter(File.Create(sound))
            wave.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            wave.Write(36 + samples.Length)
            wave.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            For Each value As Integer In {16, &H10001, 8000, 16000, &H100002}
                wave.Write(value)
            Next
            wave.Write(Text.Encoding.ASCII.GetBytes("data"))
            wave.Write(samples.Length)
            wave.Write(samples)
        End Using
        Return sound
    End Function

    ''' <summary>Waits until playing has read the file, which moves its access time on from the one given.</summary>
    Protected Shared Sub AssertPlayed(ByVal sound As String, ByVal untouched As Date)
        Assert.That(New Constraints.ActualValueDelegate(Of Date)(Function() File.GetLastAccessTime(sound)), [Is].GreaterThan(untouched).After(5000, 100))
    End Sub
End Class
