' Property page for a folder-watching module, hosted through the IModulePropAPI interface, that
' keeps its settings in the registry under the application title and the "WatchFolders" section.
' The host calls SetHost before the Load event, and SetHost opens the RDO session that every
' folder path lookup needs. LoadValues fills the controls while m_initializing suppresses dirty
' tracking. Afterwards, each edit goes through SetDirty, which notifies the host. Apply validates
' the refresh frequency and writes the remaining settings back, but the folder picker handlers
' save the folder list as soon as a selection is made. Mouse movement over controls sends help
' text to the host, deduplicated by m_lastHotHelp.
Imports System.IO 'for Path.GetDirectoryName and GetFilename
Imports ElnetoShared

''' <summary>
''' The ProgId gives COM clients a fixed name for creating this control, and the class meets the
''' host's IModulePropAPI contract.
''' </summary>
<System.Runtime.InteropServices.ProgId("UC1_NET.UC1")> _
Public Class UC1
    Implements ElnetoInterfaceEngine.IModulePropAPI

    ''' <summary>
    ''' Late-bound host object. This control calls its OutlookApplication, OnStatusChange and
    ''' SetHotHelp members, so a host that lacks any of them fails only at run time.
    ''' </summary>
    Private m_host As Object
    Private m_isDirty As Boolean
    ''' <summary>
    ''' True while controls are being filled from the registry, so the change handlers fired by
    ''' those assignments neither mark the page dirty nor flag a frequency change.
    ''' </summary>
    Private m_initializing As Boolean
    ''' <summary>
    ''' Set by user edits of the refresh frequency. ValidateRefreshFrequency shows a restart notice
    ''' when it is set and then clears it.
    ''' </summary>
    Private m_frequencyChanged As Boolean
    ''' <summary>
    ''' One-based Collection of folder objects. Position N corresponds to the registry keys
    ''' FolderNameN, FolderEntryIdN and FolderStoreIdN.
    ''' </summary>
    Private m_synchronizeFolderList As Collection
    ''' <summary>
    ''' Name of the control whose help text was last sent to the host, so help is not resent while
    ''' the mouse stays over the same control.
    ''' </summary>
    Private m_lastHotHelp As String
    Private m_errorState As String
    ''' <summary>
    ''' Help strings keyed by control Name, built by LoadHelpText from m_langStrings.
    ''' </summary>
    Private m_helpTexts As Collection
    Private m_langStrings As Collection
    ''' <summary>
    ''' Created in SetHost and attached to the Outlook MAPI namespace. FetchRDOFolderFullPath
    ''' resolves saved IDs through it, and it is released when the control is disposed.
    ''' </summary>
    Private m_rdoSession As Redemption.RDOSession

    ''' <summary>
    ''' Every edit handler routes here. Outside initialization it sets the dirty flag and tells the
    ''' host its status changed. In either case it clears the error state and the hot help.
    ''' </summary>
    Private Sub SetDirty()
        On Error GoTo ErrHandler
        If Not m_initializing Then
            m_isDirty = True
            If Not m_host Is Nothing Then
                m_host.OnStatusChange()
            End If
        End If

        RefreshErrorState()

        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.SetDirty")
    End Sub

#Region "Event Handlers"

#Region "SendEmailTo"

    Private Sub chkSendEmailTo_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkSendEmailTo.CheckStateChanged
        SetDirty()
    End Sub

    Private Sub cmdChooseTo_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseTo.Click
        ' =================================================================================

        Dim theMapiHelper As Redemption.MAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")
        Dim theAddresses As Redemption.SafeRecipients = theMapiHelper.AddressBook(, "Select 'To' Addresses", , , 1, "To")
        Dim theRecip As Redemption.SafeRecipient
        Dim iCtr As Integer

        If Not theAddresses Is Nothing Then
            If theAddresses.Count > 0 Then
                Me.txtEmailTo.Text = ""
                For iCtr = 1 To theAddresses.Count
                    theRecip = theAddresses.Item(iCtr)
                    If Me.txtEmailTo.Text <> "" Then
                        Me.txtEmailTo.Text = Me.txtEmailTo.Text & "; "
                    End If
                    If theRecip.Address = "" Then
                        Me.txtEmailTo.Text = Me.txtEmailTo.Text & theRecip.Name
                    Else
                        If Not theRecip.AddressEntry Is Nothing Then
                            If theRecip.AddressEntry.Type = "EX" Then
                                Me.txtEmailTo.Text = Me.txtEmailTo.Text & theRecip.AddressEntry.SMTPAddress
                            Else
                                Me.txtEmailTo.Text = Me.txtEmailTo.Text & theRecip.Address
                            End If
                        Else
                            Me.txtEmailTo.Text = Me.txtEmailTo.Text & theRecip.Address
                        End If
                    End If
                    theRecip = Nothing
                Next
            End If
        End If
        theAddresses = Nothing

        ' Cleanup runs once the selection has been processed, whether or not anything was chosen.
        theMapiHelper.Cleanup()
        theMapiHelper = Nothing

    End Sub

#End Region
#Region "EmailWhen"

    ''' <summary>
    ''' Shows the filter dialog modally. Nothing is read back from it here, and the page is not
    ''' marked dirty.
    ''' </summary>
    Private Sub cmdFilters_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdfilters.Click
        Dim theForm As New frmFilters()
        theForm.ShowDialog()
    End Sub

#End Region
#Region "EmailTo"

    Private Sub txtEmailTo_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtEmailTo.TextChanged
        SetDirty()
    End Sub

#End Region
#Region "DisplayNotification"

    Private Sub chkDisplayNotification_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkdisplayNotification.CheckStateChanged
        SetDirty()
    End Sub

#End Region
#Region "RefreshFrequency"

    ''' <summary>
    ''' Only user edits count as a frequency change. The value assigned by LoadValues is ignored
    ''' because m_initializing is True at that time.
    ''' </summary>
    Private Sub txtRefreshFrequency_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtRefreshFrequency.TextChanged
        If Not m_initializing Then
            m_frequencyChanged = True
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Decides whether the refresh frequency may be saved. Non-numeric text and values under 1 are
    ''' rejected, and values from 1 to 4 need a Yes from the user. For example, "3" asks and returns
    ''' True on Yes, "0" returns False, and "120" passes without a prompt.
    ''' </summary>
    Private Function ValidateRefreshFrequency() As Boolean
        On Error GoTo ErrHandler
        ' ================================================================================

        Dim iFreq As Integer
        Dim bGoodValue As Boolean
        Dim iRes As MsgBoxResult

        bGoodValue = False
        If IsNumeric(txtRefreshFrequency.Text) Then
            iFreq = CInt(txtRefreshFrequency.Text)
            bGoodValue = True
            ' Returning here skips the restart notice below, so m_frequencyChanged stays set and
            ' the notice appears on the next validation.
            If iFreq < 1 Then
                MsgBox("The smallest number of minutes between refresh is one.", MsgBoxStyle.OkOnly, "Warning")
                Return False
            End If
            If iFreq < 5 Then
                iRes = MsgBox("Enabling refreshes for less than 5 minutes can be a drain on your network, and " & _
                              "should only be used on networks where there are 5 computers or less.  Are you sure you want " & _
                              "to continue?", _
                              MsgBoxStyle.YesNo, "Warning")
                If iRes = MsgBoxResult.Yes Then
                    bGoodValue = True
                Else
                    bGoodValue = False
                End If
            End If
        Else
            MsgBox("The number of minutes between refreshes must be a number between 1 and 999", MsgBoxStyle.OkOnly, "Warning")
            bGoodValue = False
        End If

        ' The restart notice is shown whether or not the value passed. The flag is then cleared so
        ' later Apply calls stay silent until the frequency is edited again.
        If m_frequencyChanged = True Then
            MsgBox("It is necessary to restart Outlook if the refresh frequency or list of folders to watch changes.", _
                   MsgBoxStyle.OkOnly, YSUtil_GetAppTitle & ".ValidateRefreshFrequency")
            m_frequencyChanged = False
        End If
        Return bGoodValue

ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.ValidateRefreshFrequency")
        ' On an unexpected error the result is whatever bGoodValue held at that point, False if
        ' the error came before the value was converted, e.g. a number too large for CInt.
        Return bGoodValue

    End Function

#End Region
#Region "FoldersToSynchronize"

    ''' <summary>
    ''' Lets the user pick folders and, when the picker reports success, rewrites the saved keys and
    ''' the list box at once instead of waiting for Apply. The picker receives
    ''' m_synchronizeFolderList, and the loop below reads the selection back from it.
    ''' </summary>
    Private Sub cmdChooseSingleFolder_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseSingleFolder.Click
        Dim bRes As Boolean
        Dim oHelper As CExtendedMAPIProperties
        Dim sEID As String
        Dim sStoreId As String
        Dim sFolder As String
        Dim sFName As String
        Dim iCtr As Integer
        Dim sPrompt As String
        Dim theApplication As Microsoft.Office.Interop.Outlook.Application


        theApplication = m_host.OutlookApplication
        oHelper = New CExtendedMAPIProperties()
        sPrompt = "Select the folders to monitor:"
        bRes = oHelper.PickOutlookFolders(theApplication, False, m_synchronizeFolderList, sPrompt)
        oHelper = Nothing

        If bRes Then
            Me.lstFolderName.ClearItems()
            ' The count key bounds every reader loop, so keys left over from a longer earlier list
            ' are ignored rather than deleted.
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderCount", CStr(m_synchronizeFolderList.Count))
            For iCtr = 1 To m_synchronizeFolderList.Count
                sEID = m_synchronizeFolderList(iCtr).EntryID
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId" & CStr(iCtr), sEID)
                sStoreId = m_synchronizeFolderList(iCtr).StoreID
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderStoreId" & CStr(iCtr), sStoreId)
                sFolder = m_synchronizeFolderList(iCtr).Name
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderName" & CStr(iCtr), sFolder)
                ' FetchRDOFolderFullPath returns Nothing for a folder it cannot resolve, and that
                ' value is added to the list as is.
                sFName = FetchRDOFolderFullPath(sFolder, sEID, sStoreId)
                Me.lstFolderName.AddItem(sFName)
            Next
            ' The page is marked dirty even though the folder keys are already saved, so the host
            ' still sees a pending change.
            SetDirty()
        End If
        theApplication = Nothing

    End Sub

    ''' <summary>
    ''' Identical to cmdChooseSingleFolder_Click except that True is passed to the picker, so any
    ''' change to the saving loop must be made in both handlers.
    ''' </summary>
    Private Sub cmdChooseMultiFolder_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseMultiFolder.Click
        Dim bRes As Boolean
        Dim oHelper As CExtendedMAPIProperties
        Dim sEID As String
        Dim sStoreId As String
        Dim sFolder As String
        Dim sFName As String
        Dim iCtr As Integer
        Dim sPrompt As String
        Dim theApplication As Microsoft.Office.Interop.Outlook.Application


        theApplication = m_host.OutlookApplication
        oHelper = New CExtendedMAPIProperties()
        sPrompt = "Select the folders to monitor:"
        bRes = oHelper.PickOutlookFolders(theApplication, True, m_synchronizeFolderList, sPrompt)
        oHelper = Nothing

        If bRes Then
            Me.lstFolderName.ClearItems()
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderCount", CStr(m_synchronizeFolderList.Count))
            For iCtr = 1 To m_synchronizeFolderList.Count
                sEID = m_synchronizeFolderList(iCtr).EntryID
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId" & CStr(iCtr), sEID)
                sStoreId = m_synchronizeFolderList(iCtr).StoreID
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderStoreId" & CStr(iCtr), sStoreId)
                sFolder = m_synchronizeFolderList(iCtr).Name
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderName" & CStr(iCtr), sFolder)
                sFName = FetchRDOFolderFullPath(sFolder, sEID, sStoreId)
                Me.lstFolderName.AddItem(sFName)
            Next
            SetDirty()
        End If
        theApplication = Nothing

    End Sub

#End Region
#Region "PlaySound"

    ''' <summary>
    ''' Enables the sound controls only while the box is checked. When it is checked and no file has
    ''' been chosen, Tag receives the system notify.wav path, which Play uses and Apply saves even
    ''' though the text box stays empty.
    ''' </summary>
    Private Sub chkPlaySound_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPlaySound.CheckedChanged
        If Me.chkPlaySound.CheckState = CheckState.Checked Then
            Me.txtWavFile.Enabled = True
            Me.cmdFind.Enabled = True
            Me.cmdPlay.Enabled = True
            If Me.txtWavFile.Tag Is Nothing Then
                Me.txtWavFile.Tag = Environ("SystemRoot") & "\Media\notify.wav"
            End If
        Else
            Me.txtWavFile.Enabled = False
            Me.cmdFind.Enabled = False
            Me.cmdPlay.Enabled = False
        End If

        SetDirty()
    End Sub

    Private Sub txtWavFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWavFile.TextChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Picks a WAV file, starting in the most recently used folder or, when none is saved, in the
    ''' system Media folder. The text box shows only the file name, while Tag keeps the full path
    ''' that Play and Apply use. The chosen folder is saved as the new MRU path immediately.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        On Error GoTo ErrHandler

        Dim sInitDir As String
        Dim sCurPath As String
        Dim iRes As DialogResult

        sInitDir = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "WAVMRUPath", "")
        OpenFileDialog1.Multiselect = False

        'set a suggested path
        sCurPath = Environ("SystemRoot") & "\Media\notify.wav"

        If sInitDir = "" Then
            'there is no MRU path.  Suggest the path of the known wav file
            OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(sCurPath)
        Else
            OpenFileDialog1.InitialDirectory = sInitDir
        End If

        'set the suggested file, if it is known to exist
        If My.Computer.FileSystem.FileExists(sCurPath) Then
            OpenFileDialog1.FileName = "Notify.wav"
        End If

        OpenFileDialog1.DefaultExt = "wav"
        OpenFileDialog1.Title = "Choose the sound file"
        OpenFileDialog1.Filter = "WAV Files (*.wav)|*.wav"
        OpenFileDialog1.CheckFileExists = True

        iRes = OpenFileDialog1.ShowDialog()
        If iRes = Windows.Forms.DialogResult.OK Then

            'Fetch the filename
            sCurPath = OpenFileDialog1.FileName
            'set the file name control to just the file name and extension part
            txtWavFile.Text = Path.GetFileName(sCurPath)
            'set a tag property to the full path name
            txtWavFile.Tag = sCurPath
            'save the MRU path
            sInitDir = Path.GetDirectoryName(sCurPath)
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "WAVMRUPath", sInitDir)
        End If
        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, Nothing, "WatchFolders.FetchSettingsFromNetworkLocation")

    End Sub

    ''' <summary>
    ''' Plays the full path held in Tag, not the text box contents. If no path has been set or
    ''' playback fails, the error handler reports it.
    ''' </summary>
    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click

        On Error GoTo ErrHandler

        Dim sWAVPath As String

        sWAVPath = CStr(txtWavFile.Tag)
        My.Computer.Audio.Play(sWAVPath)

        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred playing wave file: " & Err.Description, Nothing, "WatchFolders.ClickPlay")

    End Sub

#End Region

#Region "Support for Dirty Tracking"


#Region "AppearAndRelations"

#End Region
#Region "FoldersToSynchronize"

#End Region
#Region "SendEmailTo"

#End Region

#End Region

#End Region

#Region "Methods used by user control"
    ''' <summary>
    ''' Runs when the control loads. Language strings must be loaded before LoadHelpText reads them,
    ''' and LoadValues fills the controls with m_initializing set so their change handlers do not
    ''' mark the page dirty.
    ''' </summary>
    Private Sub UserControl_Show() Handles MyBase.Load
        On Error GoTo ErrHandler

        m_initializing = True

        YSUtil_LoadLanguageStrings(m_langStrings, "WatchFolders")

        LoadHelpText()

        Call SetControlsWithLocalStrings()

        ' LoadValues clears m_initializing itself at its end. The dirty flag is reset again after
        ' all loading so the page opens clean.
        Call LoadValues()
        RefreshErrorState()
        m_isDirty = False

        Me.m_initializing = False

        Exit Sub
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.UserControl_Show")

    End Sub

    ''' <summary>
    ''' On disposal, releases the RDO session through YSUtil_DestroyComObject and drops the
    ''' references to the folder list, help texts and host.
    ''' </summary>
    Private Sub UserControl_Terminate() Handles MyBase.Disposed
        YSUtil_DestroyComObject(m_rdoSession)
        m_rdoSession = Nothing
        m_synchronizeFolderList = Nothing
        m_helpTexts = Nothing
        m_host = Nothing
    End Sub

#End Region

#Region "Methods and Properties used by application core"

    ''' <summary>
    ''' Sets Enabled on each control in Me.Controls through late binding. Controls nested inside
    ''' containers follow their container's state.
    ''' </summary>
    Public WriteOnly Property Enabled() As Boolean Implements ElnetoInterfaceEngine.IModulePropAPI.Enabled
        Set(ByVal Value As Boolean)
            Dim ctrl As Object
            For Each ctrl In Me.Controls
                ctrl.Enabled = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Creates a new log object for each call and records the message under the WatchFolders module
    ''' name.
    ''' </summary>
    Public Sub WriteToLog(ByVal moduleName As String, ByVal message As String)
        Dim theLog = New ElnetoShared.CLog
        theLog.SaveMessage("WatchFolders", moduleName, message, False)
        theLog = Nothing
    End Sub

    ''' <summary>
    ''' The host hands over its object here, and the order of steps matters. LoadValues writes
    ''' defaults on the first run, the Inbox IDs are filled in, the RDO session is opened, and only
    ''' then is the folder list rebuilt, because each path lookup uses that session. iLineNo is a
    ''' progress marker that the error handler reports.
    ''' </summary>
    Public Sub SetHost(ByRef theHost As Object) Implements ElnetoInterfaceEngine.IModulePropAPI.SetHost
        '==========================================================================================

        On Error GoTo LoadErrHandler

        'This is called after the UserControl_Initialize() and before the UserControl_Show()

        Dim iFolderCount As Integer
        Dim oNewFolder As CFolder
        Dim iCtr As Integer
        Dim sEID As String
        Dim sFName As String
        Dim sFullPath As String
        Dim sFolderStoreId As String
        Dim iLineNo As Integer

        iLineNo = 2

        m_initializing = True

        m_host = theHost
        ' The defaults, with the Inbox placeholder below, are written on the first run.
        Call LoadValues()

        iLineNo = 4
        'populate the initial inbox id, if it is not already in the registry
        sFName = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderName1", "")
        ' The match ignores case, so the first-run default "Inbox" qualifies. While its entry ID
        ' is still the "Uninitialized" placeholder, the default Inbox's entry and store IDs
        ' replace it so later lookups can resolve it directly.
        If sFName.ToLower = "inbox" Then
            sEID = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId1", "Uninitialized")
            If sEID = "Uninitialized" Then
                'the entry ID is not yet in the registry.  Fetch it from the inbox folder
                Dim oApp As Microsoft.Office.Interop.Outlook.Application
                Dim oNS As Microsoft.Office.Interop.Outlook.NameSpace
                Dim oFolder As Microsoft.Office.Interop.Outlook.Folder

                oApp = m_host.OutlookApplication
                oNS = oApp.GetNamespace("MAPI")
                oFolder = oNS.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox)

                If Not (oFolder Is Nothing) Then
                    SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId1", oFolder.EntryID)
                    SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderStoreId1", oFolder.StoreID)
                End If

                oFolder = Nothing
                oNS = Nothing
                oApp = Nothing
            End If
        End If

        iLineNo = 14
        ' A missing count key gives 0, and the loop below then adds nothing.
        iFolderCount = CInt(GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderCount", "0"))
        iLineNo = 16

        WriteToLog("LoadValues", "Establishing RDOSession")
        ' Without a host, the session stays Nothing and FetchRDOFolderFullPath can resolve no
        ' folder.
        m_rdoSession = Nothing
        If Not m_host Is Nothing Then
            Dim theApplication As Microsoft.Office.Interop.Outlook.Application
            Dim theNameSpace As Microsoft.Office.Interop.Outlook.NameSpace
            theApplication = m_host.OutlookApplication
            theNameSpace = theApplication.GetNamespace("MAPI")
            m_rdoSession = CreateObject("SSOutlook.SSRDOSession")
            ' Attaches the new session to the MAPI session behind the Outlook namespace, so saved
            ' entry and store IDs refer to the same profile.
            m_rdoSession.MAPIOBJECT = theNameSpace.MAPIOBJECT
        End If

        iLineNo = 20
        ' The collection is rebuilt from scratch on each call, so a repeated SetHost does not
        ' duplicate entries.
        m_synchronizeFolderList = New Collection
        Me.lstFolderName.AddItemTitles("Folders Being Watched")

        Me.lstFolderName.ExtendRightColumn = True

        'blank out any previous items in the list
        Me.lstFolderName.ClearItems()
        'add any folders found in the saved settings
        For iCtr = 1 To iFolderCount
            sFName = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderName" & CStr(iCtr), "Not Found")
            ' Entries with a missing name or entry ID are skipped, which shifts positions. For
            ' example, if key 2 is missing, the folder saved as 3 becomes item 2 in the collection
            ' until the picker rewrites the keys.
            If sFName <> "Not Found" Then
                sEID = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId" & CStr(iCtr), "Not Found")
                sFolderStoreId = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderStoreId" & CStr(iCtr), "")
                If sEID <> "Not Found" Then
                    sFullPath = FetchRDOFolderFullPath(sFName, sEID, sFolderStoreId)
                    Me.lstFolderName.AddItem(sFullPath)
                    oNewFolder = New CFolder
                    oNewFolder.Name = sFName
                    oNewFolder.EntryId = sEID
                    ' An empty saved store ID leaves StoreId at the CFolder default instead of
                    ' assigning "".
                    If sFolderStoreId <> "" Then
                        oNewFolder.StoreId = sFolderStoreId
                    End If
                    m_synchronizeFolderList.Add(oNewFolder)
                    oNewFolder = Nothing
                End If
            End If
        Next

        ' finished with initialization
        m_initializing = False

        Exit Sub

LoadErrHandler:
        YSUtil_MsgBox("Error occurred at line " & CStr(iLineNo) & ".  Reason: " & Err.Description, Nothing, "WatchFolders.SetHost")
    End Sub

    ''' <summary>
    ''' Saves only when ValidateRefreshFrequency passes; otherwise nothing is written and the page
    ''' stays dirty. Folder choices are not written here because the picker handlers have already
    ''' saved them. Check states are stored as numbers, for example "1" for Checked, which
    ''' LoadValues converts back with CInt.
    ''' </summary>
    Public Sub Apply() Implements ElnetoInterfaceEngine.IModulePropAPI.Apply
        On Error GoTo LoadErrHandler

        If ValidateRefreshFrequency() = True Then
            ' Save the values to the registry
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "RefreshFrequency", Me.txtRefreshFrequency.Text)
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "SendEmailTo", CStr(chkSendEmailTo.CheckState))
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "EmailTo", Me.txtEmailTo.Text)
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "DisplayNotification", CStr(Me.chkdisplayNotification.CheckState))
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "PlaySoundWanted", CStr(chkPlaySound.CheckState))
            ' The WAV path is saved only while sound is enabled, so unchecking leaves the
            ' previously saved path in the registry.
            If Me.chkPlaySound.Checked Then
                SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "WAVFilePathName", CStr(Me.txtWavFile.Tag))
            End If

            ' clear dirty flag
            m_isDirty = False
        End If

        Exit Sub

LoadErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, Nothing, "WatchFoldersProp.Apply")
    End Sub

    ''' <summary>
    ''' Fills the controls from the registry and writes first-run defaults when RefreshFrequency is
    ''' absent. The "Uninitialized" entry and store IDs for Inbox are placeholders that SetHost
    ''' replaces with the real Inbox IDs. SetHost and the Load handler both call this, and each call
    ''' resets the dirty and frequency-change flags and selects the first tab.
    ''' </summary>
    Public Sub LoadValues() Implements ElnetoInterfaceEngine.IModulePropAPI.LoadValues
        On Error GoTo LoadErrHandler

        Dim iLineNo As Integer

        iLineNo = 2
        m_initializing = True

        iLineNo = 4
        'Check if key has been initialized.  Write defaults if it hasn't
        If GetSetting(YSUtil_GetAppTitle, "WatchFolders", "RefreshFrequency", "Not Found") = "Not Found" Then
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "RefreshFrequency", "120")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "SendEmailTo", "0")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "EmailTo", "")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "DisplayNotification", "1")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderCount", "1")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderName1", "Inbox")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderEntryId1", "Uninitialized")
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "FolderStoreId1", "Uninitialized")
        End If

        'Retrieve code from registry/file.  Populate controls
        iLineNo = 6
        Me.txtRefreshFrequency.Value = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "RefreshFrequency", "120")
        iLineNo = 11
        Me.chkSendEmailTo.CheckState = CInt(GetSetting(YSUtil_GetAppTitle, "WatchFolders", "SendEmailTo", "0"))

        iLineNo = 12
        txtEmailTo.Text = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "EmailTo", "")

        iLineNo = 12
        chkdisplayNotification.CheckState = CInt(GetSetting(YSUtil_GetAppTitle, "WatchFolders", "DisplayNotification", "1"))

        ' Setting the check state fires chkPlaySound_CheckedChanged, which, when the box is
        ' checked, puts the default notify.wav path into Tag. A non-empty saved path then
        ' overwrites it below.
        chkPlaySound.CheckState = CInt(GetSetting(YSUtil_GetAppTitle, "WatchFolders", "PlaySoundWanted", "0"))
        If chkPlaySound.Checked Then
            Dim sWAV As String
            sWAV = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "WAVFilePathName", "")
            If sWAV <> "" Then
                txtWavFile.Text = IO.Path.GetFileName(sWAV)
                txtWavFile.Tag = sWAV
            End If
        End If

        'Set dirty flag to false
        m_isDirty = False
        m_initializing = False
        m_frequencyChanged = False


        ' Set mouse pointer back to a normal state
        Cursor.Current = Cursors.Default

        tabControl1.SelectedIndex = 0

        Exit Sub

LoadErrHandler:
        YSUtil_MsgBox("Error occurred at line number " & CStr(iLineNo) & ".  Reason: " & Err.Description, _
                      MsgBoxResult.Ok, "WatchFolders.LoadValues")

    End Sub

    ''' <summary>
    ''' Reflects user edits since the last load or successful Apply, because programmatic loads do
    ''' not set the flag.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean Implements ElnetoInterfaceEngine.IModulePropAPI.Dirty
        Get
            Dirty = m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Only "ResetHelpText" has an effect: clearing m_lastHotHelp makes the next mouse move resend
    ''' help, even over the same control. Every message is answered with "ok".
    ''' </summary>
    Public Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String Implements ElnetoInterfaceEngine.IModulePropAPI.SendPropMessage
        If theMessage = "ResetHelpText" Then
            m_lastHotHelp = ""
        End If
        Return "ok"
    End Function

    ''' <summary>
    ''' Resolves a saved folder to its display path by trying, in order, the entry ID alone, then
    ''' the entry ID with its store ID, then the default folder whose name matches "Inbox", "Sent
    ''' Items" or "Deleted Items". On Error Resume Next lets each failed lookup leave theFolder as
    ''' Nothing and fall through to the next attempt. If none resolves, reading FolderPath fails as
    ''' well and the function returns Nothing. For example, entry ID "Uninitialized" with the name
    ''' "Inbox" fails both ID lookups and yields the default Inbox path.
    ''' </summary>
    Private Function FetchRDOFolderFullPath(ByVal folderName As String, ByVal entryId As String, ByVal storeId As String) As String
        On Error Resume Next

        Dim sPath As String = Nothing
        Dim iLineNo As Integer
        Dim theFolder As Redemption.RDOFolder = Nothing

        iLineNo = 2
        If entryId <> "" Then
            theFolder = m_rdoSession.GetFolderFromID(entryId)
        End If

        iLineNo = 4
        If theFolder Is Nothing Then
            If entryId <> "" And storeId <> "" Then
                theFolder = m_rdoSession.GetFolderFromID(entryId, storeId)
            End If
        End If

        iLineNo = 6
        If theFolder Is Nothing Then
            'the stored entry id must be old.  See if we can find what we want with just the folder name
        End If

        iLineNo = 8
        If theFolder Is Nothing Then
            'See if the folder is one of the standard folder names we can rediscover, for appearance folder type folders
            If folderName = "Inbox" Then
                theFolder = m_rdoSession.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderInbox)
            ElseIf folderName = "Sent Items" Then
                theFolder = m_rdoSession.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderSentMail)
            ElseIf folderName = "Deleted Items" Then
                theFolder = m_rdoSession.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderDeletedItems)
            End If
        End If

        iLineNo = 18

        ' FolderPath is read through the RDOFolder2 interface of the same folder object.
        Dim theFolder2 As Redemption.RDOFolder2 = theFolder
        sPath = theFolder2.FolderPath
        theFolder2 = Nothing

        theFolder = Nothing
        Return sPath

        YSUtil_MsgBox("Error occurred at line " & CStr(iLineNo) & ".  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.FetchRDOFolderFullPath")
        YSUtil_MsgBox("More Info: Name=>" & folderName & ";", MsgBoxResult.Ok, "WatchFolders.FetchRDOFolderFullPath")

        Return sPath
    End Function

#End Region

#Region "Common code related to help"

    ''' <summary>
    ''' Clears the error text and sends empty hot help to the host, which also resets m_lastHotHelp.
    ''' </summary>
    Private Sub RefreshErrorState()
        m_errorState = ""
        Me.HandleMouseMove("")
    End Sub

    ''' <summary>
    ''' Sends a control's help text to the host only when that control differs from the last one
    ''' sent. An empty name always sends empty help along with the current error state. Nothing
    ''' happens when there is no host.
    ''' </summary>
    Private Sub HandleMouseMove(ByRef theControlName As String)
        Dim sHelpText As String
        sHelpText = ""
        If Not (m_host Is Nothing) Then
            If theControlName = "" Then
                m_lastHotHelp = ""
                m_host.SetHotHelp(sHelpText, m_errorState)
            Else
                If m_lastHotHelp <> theControlName Then
                    m_lastHotHelp = theControlName
                    sHelpText = YSUtil_GetHelpForControl(m_helpTexts, theControlName)
                    m_host.SetHotHelp(sHelpText, m_errorState)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Common code related to having local language strings"

    ''' <summary>
    ''' Maps control names to language strings by numeric ID, and several controls share an ID, such
    ''' as 4 for the frequency label, text box and units label. Each control name can be added only
    ''' once, because Collection.Add rejects a duplicate key.
    ''' </summary>
    Private Sub LoadHelpText()

        Dim sID As String
        m_helpTexts = New Collection

        sID = CStr(0)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.lstFolderName.Name)
        sID = CStr(1)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.cmdChooseSingleFolder.Name)
        sID = CStr(2)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.cmdChooseMultiFolder.Name)
        sID = CStr(3)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.lblFilters.Name)
        sID = CStr(3)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.cmdfilters.Name)
        sID = CStr(4)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.lblRefreshFrequency.Name)
        sID = CStr(4)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.txtRefreshFrequency.Name)
        sID = CStr(4)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.lblRefreshFrequencyUnits.Name)
        sID = CStr(5)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.chkSendEmailTo.Name)
        sID = CStr(6)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.cmdChooseTo.Name)
        sID = CStr(7)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.txtEmailTo.Name)
        sID = CStr(8)
        m_helpTexts.Add(YSUtil_GetHelpForControl(m_langStrings, sID), Me.chkdisplayNotification.Name)

    End Sub

    Private Sub SetControlsWithLocalStrings()
        ' Put code here to set local language strings into controls.
        ' AFTER LoadLanguageStrings() has loaded the correct language
        ' and BEFORE OnShow event (when other text probably has merge fields replaced by data)
    End Sub

#End Region

#Region "Support for generating help topics"
    ''' <summary>
    ''' Each handler passes its control's Name, which must match a key added in LoadHelpText for
    ''' help text to be found.
    ''' </summary>
    Private Sub lstFolderName_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstFolderName.MouseMove
        Me.HandleMouseMove(Me.lstFolderName.Name)
    End Sub
    Private Sub cmdChooseSingleFolder_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdChooseSingleFolder.MouseMove
        Me.HandleMouseMove(Me.cmdChooseSingleFolder.Name)
    End Sub
    Private Sub cmdChooseMultiFolder_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdChooseMultiFolder.MouseMove
        Me.HandleMouseMove(Me.cmdChooseMultiFolder.Name)
    End Sub
    Private Sub lblFilters_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblFilters.MouseMove
        Me.HandleMouseMove(Me.lblFilters.Name)
    End Sub

    Private Sub cmdFilters_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdfilters.MouseMove
        Me.HandleMouseMove(Me.cmdfilters.Name)
    End Sub

    Private Sub lblRefreshFrequency_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblRefreshFrequency.MouseMove
        Me.HandleMouseMove(Me.lblRefreshFrequency.Name)
    End Sub
    Private Sub txtRefreshFrequency_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtRefreshFrequency.MouseMove
        Me.HandleMouseMove(Me.txtRefreshFrequency.Name)
    End Sub
    Private Sub lblRefreshFrequencyUnits_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblRefreshFrequencyUnits.MouseMove
        Me.HandleMouseMove(Me.lblRefreshFrequencyUnits.Name)
    End Sub

    Private Sub chkSendEmailTo_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkSendEmailTo.MouseMove
        Me.HandleMouseMove(Me.chkSendEmailTo.Name)
    End Sub
    Private Sub cmdChooseTo_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdChooseTo.MouseMove
        Me.HandleMouseMove(Me.cmdChooseTo.Name)
    End Sub
    Private Sub txtEmailTo_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtEmailTo.MouseMove
        Me.HandleMouseMove(Me.txtEmailTo.Name)
    End Sub
    Private Sub chkDisplayNotification_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkdisplayNotification.MouseMove
        Me.HandleMouseMove(Me.chkdisplayNotification.Name)
    End Sub
#End Region

End Class
