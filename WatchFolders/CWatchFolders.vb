Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.EventSelectors
Imports ElnetoShared
Imports ElnetoTimers

''' <summary>
''' The ProgId sets the COM name this class is registered under, so renaming it changes the name
''' callers must use to create it.
''' </summary>
<ProgId("CWatchFolders_NET.CWatchFolders")> _
Public Class CWatchFolders
    Implements ElnetoInterfaceEngine.IModuleAPI

    ''' <summary>
    ''' Key returns this number as text, and YSStartup saves the same value as AddInId, so changing
    ''' it changes both.
    ''' </summary>
    Private Const m_addInId As Integer = 30

    Dim m_engine As IEngineAPI

    Private Sub Class_Terminate_Renamed()
        m_engine = Nothing
    End Sub


    Private ReadOnly Property IModuleAPI_Key() As String Implements IModuleAPI.Key
        Get
            Return CStr(m_addInId)
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_RegistryName() As String Implements IModuleAPI.RegistryName
        Get
            Return "WatchFolders"
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_FriendlyName() As String Implements IModuleAPI.FriendlyName
        Get
            Return "Watch Folders"
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_User() As String Implements IModuleAPI.User
        Get
            ' This returns an empty string when no user name has been saved.
            Return GetSetting(CYSUtil.YSUtil_GetAppTitle, "WatchFolders", "UserName", "")
        End Get
    End Property

    Private ReadOnly Property IModuleAPI_Version() As String Implements IModuleAPI.Version
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    ''' <summary>
    ''' Only the first engine passed in is kept, and later calls do not replace it. AddInId is saved
    ''' again on every startup. Errors are shown and cleared, and the result stays 0.
    ''' </summary>
    Private Function IModuleAPI_YSStartup(ByRef Engine As Object) As Integer Implements IModuleAPI.YSStartup
        On Error GoTo ErrorHandler

        If m_engine Is Nothing Then
            m_engine = Engine 'keep a pointer to engine
        End If

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "WatchFolders", "AddInId", CStr(m_addInId))

        Exit Function

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.Startup")
        Err.Clear()
    End Function

    ''' <summary>
    ''' Cleanup runs only while an engine is held. Clearing m_engine at the end makes a second call
    ''' do nothing. If any step fails, the engine stays set, so a later call repeats the cleanup.
    ''' </summary>
    Private Function IModuleAPI_YSShutdown() As Integer Implements IModuleAPI.YSShutdown
        On Error GoTo ErrorHandler

        If Not m_engine Is Nothing Then
            ' This must come before m_engine is cleared, because WriteToLog reads the engine.
            WriteToLog("Shutdown", CYSUtil.YSUtil_GetAppTitle & " is stopping")

            '// add code to cleanup here
            RefreshTimer.ApplicationClear()

            RefreshTimer.KillApplicationTimer()

            ' This is a late-bound COM object created by ProgID. If creation fails, control jumps
            ' to the handler.
            Dim mapiUtils As Object = CreateObject("SSOutlook.SSMAPIUtils")
            mapiUtils.Cleanup()
            mapiUtils = Nothing
            m_engine = Nothing
        End If

        Exit Function
ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error ocurred during shutdown.  Reason: " & Err.Description,, "WatchFolders.YSShutdown")
    End Function

    ''' <summary>
    ''' The message is ignored, and "noerror" is always returned.
    ''' </summary>
    Private Function IModuleAPI_YSSendMessage(ByRef theMessage As String) As String Implements IModuleAPI.YSSendMessage
        On Error GoTo ErrorHandler

        Return "noerror"

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.SendMessage")
    End Function

    ' Provide required explorer event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSExplorerOpen(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerOpen
        On Error GoTo ErrorHandler

        ' Module data has to be set before SetTimer, because SetTimer runs a check through
        ' RefreshTimer right away.
        RefreshTimer.ApplicationSet(m_engine)  'ensure module data has been initialized

        ' Each explorer open creates a new hidden form with its own timer.
        Dim frm As New frmDisplayMessage
        frm.olApp = m_engine.olApp

        ' Show raises Load and creates the window. The form then stays hidden until a tick finds
        ' something to report.
        frm.Show()
        frm.Visible = False

        ' This checks once now, then repeats only if a refresh frequency is configured.
        frm.SetTimer()

        Exit Function

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.YSExplorerOpen")
    End Function

    ' Provide required explorer event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSExplorerClose(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerClose
    End Function

    ' Provide required explorer event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSExplorerActivate(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerActivate
    End Function

    ' Provide required explorer event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSExplorerDeactivate(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerDeactivate
    End Function

    Private Function YSInspectorDeactivate(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As Integer
    End Function

    ' Provide required inspector event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSInspectorOpen(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorOpen
    End Function

    ' Provide required inspector event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSInspectorClose(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorClose
    End Function

    ' Provide required inspector event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSInspectorActivate(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorActivate
    End Function

    ' Provide required inspector event handlers if used.
    ' DO NOT change the function signature or behaviour.
    Private Function IModuleAPI_YSInspectorDeactivate(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorDeactivate
    End Function

    Private Function IModuleAPI_YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSButtonAction
    End Function

    Private Function IModuleAPI_YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSMenuAction
    End Function

    Private Function IModuleAPI_YSHotkeyAction(ByRef theHotkey As HookLibrary.KeyStroke) As Integer Implements IModuleAPI.YSHotkeyAction
    End Function

    Private Function IModuleAPI_YSItemEvent(ByRef EventSelector As EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer Implements IModuleAPI.YSItemEvent
    End Function

    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        ' A live engine is required here, which is why YSShutdown logs before it sets m_engine to
        ' Nothing.
        m_engine.WriteToLog(Me, functionName, msg)
    End Sub


End Class
