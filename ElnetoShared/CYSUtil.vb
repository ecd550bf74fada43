' The maker's shared helpers (ElnetoShared.CYSUtil): settings name, message box, data folder,
' keyword compare, item kinds, language strings and COM release.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace ElnetoShared

    Public Module CYSUtil

        ''' <summary>The application name all settings are saved under.</summary>
        Public Function YSUtil_GetAppTitle() As String
            Return "Elneto Software"
        End Function

        Public Function YSUtil_MsgBox(ByVal message As String, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "") As MsgBoxResult
            If title = "" Then title = YSUtil_GetAppTitle()
            Return MsgBox(message, buttons, title)
        End Function

        ''' <summary>The program's data folder (for all users or this one), made when missing, ending with a separator.</summary>
        Public Function YSUtil_GetAppDataFolder(ByVal allUsers As Boolean) As String
            Dim root As String = Environment.GetFolderPath(If(allUsers, Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolder.ApplicationData))
            Dim folder As String = Path.Combine(root, YSUtil_GetAppTitle()) & Path.DirectorySeparatorChar
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>True when the phrase occurs in the text, whatever the case.</summary>
        Public Function YSUtil_Compare(ByVal text As String, ByVal phrase As String) As Boolean
            Return InStr(1, text, phrase, CompareMethod.Text) > 0
        End Function

        Public Function OutlookTypeName(ByVal item As Object) As String
            Select Case item.Class
                Case Outlook.OlObjectClass.olMail : Return "MailItem"
                Case Outlook.OlObjectClass.olPost : Return "PostItem"
                Case Outlook.OlObjectClass.olContact : Return "ContactItem"
                Case Outlook.OlObjectClass.olTask : Return "TaskItem"
                Case Outlook.OlObjectClass.olAppointment : Return "AppointmentItem"
                Case Outlook.OlObjectClass.olDocument : Return "DocumentItem"
            End Select
            Return TypeName(item)
        End Function

        ''' <summary>
        ''' Loads the module's strings, keyed by ID, from the file moduleName.strings beside the
        ''' program: a line a string, "ID=text".
        ''' </summary>
        Public Sub YSUtil_LoadLanguageStrings(ByRef strings As Collection, ByVal moduleName As String)
            strings = New Collection
            For Each line As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, moduleName & ".strings"))
                Dim equals As Integer = line.IndexOf("="c)
                If equals > 0 Then strings.Add(line.Substring(equals + 1), line.Substring(0, equals).Trim())
            Next
        End Sub

        Public Function YSUtil_GetHelpForControl(ByVal strings As Collection, ByVal key As String) As String
            If strings IsNot Nothing AndAlso strings.Contains(key) Then Return strings(key)
            Return ""
        End Function

        Public Sub YSUtil_DestroyComObject(ByRef comObject As Object)
            If comObject IsNot Nothing AndAlso Marshal.IsComObject(comObject) Then Marshal.FinalReleaseComObject(comObject)
            comObject = Nothing
        End Sub

    End Module

End Namespace
