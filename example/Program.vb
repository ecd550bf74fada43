' The start: does the add-in engine's part and no more. It opens the stand-in Outlook on the mailbox
' folder given as the argument, starts the watcher module as the engine does, and shows the Options
' window with the module's settings page; the watcher is shut down when that window closes.
Imports Microsoft.Office.Interop
Imports ElnetoInterfaceEngine

''' <summary>The engine's services to its modules, over the Outlook it runs in.</summary>
Public Class Engine
    Implements IEngineAPI

    Private ReadOnly m_app As Outlook.Application

    Public Sub New(ByVal app As Outlook.Application)
        m_app = app
    End Sub

    Public ReadOnly Property olApp() As Outlook.Application Implements IEngineAPI.olApp
        Get
            Return m_app
        End Get
    End Property

    ''' <summary>The folder with these IDs, Nothing when Outlook can't find it.</summary>
    Public Function YSGetFolder(ByVal entryId As String, ByVal storeId As String) As Outlook.MAPIFolder Implements IEngineAPI.YSGetFolder
        Try
            Return m_app.GetNamespace("MAPI").GetFolderFromID(entryId, storeId)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function YSFolderPath(ByVal folder As Outlook.MAPIFolder) As String Implements IEngineAPI.YSFolderPath
        Return folder.FolderPath
    End Function

    Public Sub WriteToLog(ByVal caller As Object, ByVal functionName As String, ByVal msg As String) Implements IEngineAPI.WriteToLog
        Call New ElnetoShared.CLog().SaveMessage("Engine", TypeName(caller) & "." & functionName, msg, False)
    End Sub
End Class

''' <summary>The engine's Options window: hosts a settings page, shows its hot help, and applies it.</summary>
Public Class OptionsWindow
    Inherits Form

    Private ReadOnly m_app As Outlook.Application
    Private ReadOnly m_page As IModulePropAPI
    Private ReadOnly m_help As New Label With {.Dock = DockStyle.Fill, .Name = "lblHotHelp"}
    Private WithEvents m_apply As New Button With {.Text = "Apply", .Dock = DockStyle.Right, .Enabled = False}

    Public Sub New(ByVal app As Outlook.Application, ByVal page As IModulePropAPI)
        m_app = app
        m_page = page
        m_page.SetHost(Me)
        Text = "Options - Watch Folders"
        ClientSize = New Size(500, 470)
        Dim pageControl As Control = CType(page, Control)
        pageControl.Dock = DockStyle.Fill
        Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 60, .Padding = New Padding(8)}
        bottom.Controls.AddRange({m_help, m_apply})
        Controls.AddRange({pageControl, bottom})
    End Sub

    Public ReadOnly Property OutlookApplication() As Outlook.Application
        Get
            Return m_app
        End Get
    End Property

    Public Sub OnStatusChange()
        m_apply.Enabled = m_page.Dirty
    End Sub

    Public Sub SetHotHelp(ByVal helpText As String, ByVal errorState As String)
        m_help.Text = If(errorState <> "", errorState, helpText)
    End Sub

    Private Sub m_apply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_apply.Click
        m_page.Apply()
        m_apply.Enabled = m_page.Dirty
    End Sub
End Class

Public Module Program
    <STAThread>
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim app As New Outlook.Application(If(args.Length > 0, args(0), "mailbox"))
        Dim watcher As IModuleAPI = CreateObject("CWatchFolders_NET.CWatchFolders")
        watcher.YSStartup(New Engine(app))
        watcher.YSExplorerOpen(app.ActiveExplorer())
        Application.Run(New OptionsWindow(app, CreateObject("UC1_NET.UC1")))
        watcher.YSShutdown()
    End Sub
End Module
