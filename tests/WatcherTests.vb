Imports System.IO
Imports ElnetoInterfaceEngine

Public Class WatcherTests
    Inherits TestBase

    <Test>
    Public Sub StartupSavesTheAddInIdAndShutdownClearsOnce()
        Dim watcher As IModuleAPI = CreateObject("CWatchFolders_NET.CWatchFolders")
        Dim engine As Object = New Example.Engine(App)
        watcher.YSStartup(engine)
        Assert.That(Setting("AddInId"), [Is].EqualTo(watcher.Key))
        Assert.That(watcher.YSSendMessage("anything"), [Is].EqualTo("noerror"))

        watcher.YSExplorerOpen(App.ActiveExplorer())
        watcher.YSShutdown()
        Dim logged As Integer = File.ReadAllLines(ElnetoShared.YSUtil_GetAppDataFolder(False) & "Engine.log").Count(Function(l) l.Contains("is stopping"))
        watcher.YSShutdown()
        Assert.That(File.ReadAllLines(ElnetoShared.YSUtil_GetAppDataFolder(False) & "Engine.log").Count(Function(l) l.Contains("is stopping")), [Is].EqualTo(logged))
    End Sub

End Class
