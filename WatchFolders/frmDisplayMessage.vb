' Runs a hidden form that checks watched folders on a timer and shows the result as an HTML page.
' Each tick calls RefreshTimer.TimerOccurred; if that leaves a message body and notification is
' enabled, the header and body are written to an HTML file, the form is shown, and the browser
' loads the file. After each page loads, every link gets a click handler that opens the linked
' Outlook item. The header and body live in shared RefreshTimer fields, so the properties and the
' tick read the same state. olApp must be set before any link is clicked.
Imports Microsoft.Office.Interop
Imports ElnetoShared
Imports ElnetoTimers

Public Class frmDisplayMessage

    Private m_olApp As Outlook.Application

    ''' <summary>
    ''' Stores the value in the shared RefreshTimer field rather than on this form, so every
    ''' instance sees the same header.
    ''' </summary>
    Public Property MessageHeader() As String
        Set(ByVal value As String)
            RefreshTimer.m_messageHeader = value
        End Set
        Get
            Return RefreshTimer.m_messageHeader
        End Get
    End Property

    Public Property MessageBody() As String
        Set(ByVal value As String)
            RefreshTimer.m_messageBody = value
        End Set
        Get
            Return RefreshTimer.m_messageBody
        End Get
    End Property

    Public Property olApp() As Outlook.Application
        Get
            Return m_olApp
        End Get

        Set(ByVal value As Outlook.Application)
            m_olApp = value
        End Set
    End Property

    ''' <summary>
    ''' Runs one check at once, then arms the repeating timer from RefreshFrequency in minutes. For
    ''' example, 5 gives 5*60*1000 = 300000 ms. A setting of zero or less leaves the timer off, so
    ''' only the first check happens. A non-numeric setting, or one above 35791 minutes that
    ''' overflows Integer, goes to the handler.
    ''' </summary>
    Public Sub SetTimer()
        On Error GoTo ErrorHandler

        Timer1_Tick(Me, New System.EventArgs)

        Dim interval As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "WatchFolders", "RefreshFrequency", "0")
        If interval > 0 Then
            interval *= 60
            interval *= 1000
            Timer1.Interval = interval
            Timer1.Enabled = True
        End If

        Exit Sub

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.SetTimer")
    End Sub

    ''' <summary>
    ''' Closing is cancelled and the form is only hidden, so the instance and its timer survive and
    ''' a later tick can show it again.
    ''' </summary>
    Private Sub frmDisplayMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Show triggers Load, which turns the timer off, so SetTimer must be called after Show or its
    ''' timer would be disabled.
    ''' </summary>
    Private Sub frmDisplayMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Overwrites the file with a full HTML page. The header goes in as the title and the body is
    ''' inserted as raw markup. Returns True only after the file is closed; on error it warns and
    ''' returns False.
    ''' </summary>
    Private Function WriteToFile(ByVal msgHeader As String, ByVal msgBody As String, ByVal fullPathName As String) As Boolean
        On Error GoTo ErrorHandler

        WriteToFile = False
        Dim sout As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fullPathName, False)

        Dim msgText As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">"
        msgText = msgText & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf & "<title>" & msgHeader & "</title></head>"
        sout.Write(msgText)

        msgText = "<body>" & msgBody & "</body></html>"
        sout.Write(msgText)

        sout.Flush()
        sout.Close()
        sout.Dispose()
        sout = Nothing

        WriteToFile = True

        Exit Function

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Warning: Could not write to file '" & fullPathName & "'.  Reason: " & Err.Description,, "WatchFolders.WriteToFile")
        Err.Clear()
    End Function

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        On Error GoTo ErrorHandler


        ' When the browser's error page appears, it goes back instead of wiring links.
        If WebBrowser1.DocumentTitle = "The webpage cannot be displayed" Then
            WebBrowser1.GoBack()
        Else
            Dim links As HtmlElementCollection = WebBrowser1.Document.Links
            Dim i As Integer
            ' Each load replaces the document, so handlers are attached again every time. Index
            ' i-1 walks the zero-based collection.
            For i = 1 To links.Count

                Dim element As HtmlElement = links(i - 1)
                element.AttachEventHandler("onclick", AddressOf LinkClicked)
            Next
        End If

        Exit Sub

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.DocumentComplete")
    End Sub

    Private Sub LinkClicked(ByVal sender As Object, ByVal e As EventArgs)
        On Error GoTo ErrorHandler

        ' The active element is taken to be the clicked link. For example, an href of
        ' "x:mail:ABC:DEF" gives entry id "ABC" and store id "DEF". An href with fewer than four
        ' colon parts fails into the handler.
        Dim element As HtmlElement = WebBrowser1.Document.ActiveElement
        Dim hrefValue As String = element.GetAttribute("href")

        RefreshTimer.WriteToLog("LinkClicked", "Link: " & element.InnerText)
        RefreshTimer.WriteToLog("LinkClicked", "Destination URL: " & hrefValue)
        Dim hrefParts() As String = hrefValue.Split(":")
        Dim hrefType As String = hrefParts(1)
        Dim entryId As String = hrefParts(2)
        Dim storeId As String = hrefParts(3)

        Dim olNS As Outlook.NameSpace
        olNS = m_olApp.GetNamespace("MAPI")

        Dim item As Object
        ' From here on, errors are ignored: a failed lookup by entry id alone falls back to entry
        ' plus store, and if both fail nothing opens.
        On Error Resume Next
        item = olNS.GetItemFromID(entryId)
        If item Is Nothing Then
            item = olNS.GetItemFromID(entryId, storeId)
        End If

        If Not item Is Nothing Then
            item.Display()
        End If

        Exit Sub

ErrorHandler:
        RefreshTimer.WriteToLog("LinkClicked", "Error occurred.  Reason: " & Err.Description)
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.LinkClicked")
        Err.Clear()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        On Error GoTo ErrorHandler

        ' This master switch defaults to "True" and is converted to Boolean.
        If GetSetting(CYSUtil.YSUtil_GetAppTitle, "ElnetoSoftware", "WatchFolders", "True") Then
            RefreshTimer.TimerOccurred()

            If RefreshTimer.m_messageBody <> "" Then
                ' DisplayNotification defaults to 0, which stops here, so the check runs but the
                ' form stays hidden.
                Dim displayNotification As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "WatchFolders", "DisplayNotification", "0")
                If displayNotification = 0 Then Exit Sub

                Me.Visible = True
                Dim dataFolder As String = CYSUtil.YSUtil_GetAppDataFolder(False)
                Dim filename As String = dataFolder & "WatchFolders.html"
                WriteToFile(RefreshTimer.m_messageHeader, RefreshTimer.m_messageBody, filename)

                Me.Text = "Watch Folders"
                Me.WebBrowser1.Navigate(filename)
            End If
        End If

        Exit Sub

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,, "WatchFolders.Timer1_Tick")
    End Sub

End Class
