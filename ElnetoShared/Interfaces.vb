' The add-in engine's interfaces (ElnetoInterfaceEngine) and the types of their signatures
' (EventSelectors, HookLibrary): the contract between the engine hosted in Outlook and its modules.
Imports Microsoft.Office.Interop

Namespace ElnetoInterfaceEngine

    ''' <summary>What the engine calls on a module it has created by its ProgId.</summary>
    Public Interface IModuleAPI
        ReadOnly Property Key() As String
        ReadOnly Property RegistryName() As String
        ReadOnly Property FriendlyName() As String
        ReadOnly Property User() As String
        ReadOnly Property Version() As String
        Function YSStartup(ByRef Engine As Object) As Integer
        Function YSShutdown() As Integer
        Function YSSendMessage(ByRef theMessage As String) As String
        Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
        Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSHotkeyAction(ByRef theHotkey As HookLibrary.KeyStroke) As Integer
        Function YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer
    End Interface

    ''' <summary>What the engine's Options dialog calls on a module's settings page.</summary>
    Public Interface IModulePropAPI
        Sub Apply()
        Sub LoadValues()
        ReadOnly Property Dirty() As Boolean
        WriteOnly Property Enabled() As Boolean
        Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String
        Sub SetHost(ByRef theHost As Object)
    End Interface

    ''' <summary>What a module calls on the engine that loaded it.</summary>
    Public Interface IEngineAPI
        ReadOnly Property olApp() As Outlook.Application
        Function YSGetFolder(ByVal entryId As String, ByVal storeId As String) As Outlook.MAPIFolder
        Function YSFolderPath(ByVal folder As Outlook.MAPIFolder) As String
        Sub WriteToLog(ByVal caller As Object, ByVal functionName As String, ByVal msg As String)
    End Interface

End Namespace

Namespace ElnetoInterfaceEngine.EventSelectors

    ''' <summary>Which item event the engine reports through YSItemEvent.</summary>
    Public Enum EventSelectorType
        ItemAdd
        ItemChange
        ItemRemove
    End Enum

End Namespace

Namespace HookLibrary

    ''' <summary>A hot key the engine reports through YSHotkeyAction.</summary>
    Public Class KeyStroke
    End Class

End Namespace
