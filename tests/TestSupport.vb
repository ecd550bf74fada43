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

    ''' <summary>Runs the action on the next modal window that opens, from a timer on this thread.</summary>
    Protected Shared Sub WhenDialogOpens(ByVal answer As Action(Of Form))
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Clicks the button with this text in the next modal window.</summary>
    Protected Shared Sub WhenDialogOpensClick(ByVal buttonText As String)
        WhenDialogOpens(Sub(dialog) FindControl(Of Button)(dialog, Function(b) b.Text.Replace("&", "") = buttonText).PerformClick())
    End Sub

    Protected Shared Function FindControl(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso match(CType(child, T)) Then Return CType(child, T)
            Dim found As T = FindControl(child, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The watcher module as the engine starts it: created by ProgId, started, and an explorer opened.</summary>
    ''' <returns>The hidden window that checks and reports.</returns>
    Protected Function StartWatcher() As Object
        Watcher = CreateObject("CWatchFolders_NET.CWatchFolders")
        Watcher.YSStartup(New Example.Engine(App))
        Watcher.YSExplorerOpen(App.ActiveExplorer())
        Return Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = "frmDisplayMessage")
    End Function
End Class
