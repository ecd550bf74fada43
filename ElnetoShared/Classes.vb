' The maker's shared classes (ElnetoShared): the log, keyword lists, a watched folder, and the MAPI
' helpers that pick folders and read an item's last modifier.
Imports System.IO
Imports Microsoft.Office.Interop

Namespace ElnetoShared

    Public Class CLog
        ''' <summary>Appends a dated line to the section's log file in the program's data folder.</summary>
        Public Sub SaveMessage(ByVal section As String, ByVal moduleName As String, ByVal message As String, ByVal isError As Boolean)
            File.AppendAllText(YSUtil_GetAppDataFolder(False) & section & ".log",
                               Now & vbTab & moduleName & vbTab & If(isError, "ERROR: ", "") & message & vbCrLf)
        End Sub
    End Class

    ''' <summary>A keyword list as typed: phrases separated by commas, semicolons or line breaks.</summary>
    Public Class CKeywords
        Private m_keywordList As String = ""
        Private m_phrases As New List(Of String)

        Public Property KeywordList() As String
            Get
                Return m_keywordList
            End Get
            Set(ByVal value As String)
                m_keywordList = value
                m_phrases = value.Split({","c, ";"c, ChrW(13), ChrW(10)}).Select(Function(p) p.Trim().Trim(""""c).Trim()).Where(Function(p) p <> "").ToList()
            End Set
        End Property

        Public ReadOnly Property PhraseCount() As Integer
            Get
                Return m_phrases.Count
            End Get
        End Property

        ''' <summary>Phrases are numbered from 1.</summary>
        Public Function PhraseItem(ByVal index As Integer) As String
            Return m_phrases(index - 1)
        End Function
    End Class

    Public Class CFolder
        Public Property Name As String = ""
        Public Property EntryId As String = ""
        Public Property StoreId As String = ""
    End Class

    Public Class CExtendedMAPIProperties
        Private Const PR_LAST_MODIFIER_NAME As String = "http://schemas.microsoft.com/mapi/proptag/0x3FFA001F"

        ''' <summary>
        ''' Outlook's folder picker, once, or again until Cancel when multiSelect is True. The picked
        ''' folders replace the list; False, and the list untouched, when none was picked.
        ''' </summary>
        Public Function PickOutlookFolders(ByVal app As Outlook.Application, ByVal multiSelect As Boolean, ByRef folderList As Collection, ByVal prompt As String) As Boolean
            Dim picked As New Collection
            Dim folder As Outlook.MAPIFolder
            Do
                folder = app.GetNamespace("MAPI").PickFolder()
                If folder Is Nothing Then Exit Do
                picked.Add(New CFolder With {.Name = folder.Name, .EntryId = folder.EntryID, .StoreId = folder.StoreID})
            Loop While multiSelect
            If picked.Count = 0 Then Return False
            folderList = picked
            Return True
        End Function

        ''' <summary>The item's PR_LAST_MODIFIER_NAME, "" when unknown.</summary>
        Public Function GetLastModifierName(ByVal item As Object) As String
            On Error GoTo Unknown
            Return CStr(item.PropertyAccessor.GetProperty(PR_LAST_MODIFIER_NAME))
Unknown:
            Return ""
        End Function
    End Class

End Namespace

Namespace ElnetoTimers

    ''' <summary>A timer on Outlook's own thread: raises TimerTick every Interval ms while started.</summary>
    Public Class COutlookTimer
        Private WithEvents m_timer As New Timer
        Public Event TimerTick()
        Public Property CallerSection As String = ""
        Public Property CallerFriendlyName As String = ""

        Public Property Interval() As Integer
            Get
                Return m_timer.Interval
            End Get
            Set(ByVal value As Integer)
                m_timer.Interval = value
            End Set
        End Property

        Public Sub StartTimer()
            Call New ElnetoShared.CLog().SaveMessage(CallerSection, CallerFriendlyName, "Timer every " & Interval & " ms", False)
            m_timer.Start()
        End Sub

        Public Sub StopTimer()
            m_timer.Stop()
        End Sub

        Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
            RaiseEvent TimerTick()
        End Sub
    End Class

End Namespace
