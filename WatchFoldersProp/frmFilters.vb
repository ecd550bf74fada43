Imports ElnetoShared

''' <summary>
''' The filters RefreshTimer.FilterCheck reads, in section WatchFolders: NotifyAll (1 reports every
''' change, 0 only items matching an enabled filter) and, for each field, its switch
''' (&lt;Field&gt;Enabled, 0/1) and keyword list (&lt;Field&gt;). OK saves them; Cancel leaves them as they were.
''' </summary>
Public Class frmFilters

    Private ReadOnly m_fields() As String = {"EmailSubject", "EmailBody", "EmailFrom", "ContactLastName", "ContactCompanyName", "ContactCategories",
                                             "TaskSubject", "TaskBody", "TaskAssignedTo", "AppointmentSubject", "AppointmentBody"}

    Private Sub frmFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        chkNotifyAll.Checked = GetSetting(YSUtil_GetAppTitle, "WatchFolders", "NotifyAll", "1") <> "0"
        For Each sField As String In m_fields
            CType(Me.Controls("chk" & sField), CheckBox).Checked = GetSetting(YSUtil_GetAppTitle, "WatchFolders", sField & "Enabled", "0") <> "0"
            Me.Controls("txt" & sField).Text = GetSetting(YSUtil_GetAppTitle, "WatchFolders", sField, "")
        Next
        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.frmFilters_Load")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrHandler

        SaveSetting(YSUtil_GetAppTitle, "WatchFolders", "NotifyAll", If(chkNotifyAll.Checked, "1", "0"))
        For Each sField As String In m_fields
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", sField & "Enabled", If(CType(Me.Controls("chk" & sField), CheckBox).Checked, "1", "0"))
            SaveSetting(YSUtil_GetAppTitle, "WatchFolders", sField, Me.Controls("txt" & sField).Text)
        Next
        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "WatchFolders.frmFilters_OK")
    End Sub

End Class
