' Stand-in for Microsoft Outlook's object model (Microsoft.Office.Interop.Outlook), which can't be had
' here. The mailbox is a folder on disk: each subfolder is an Outlook folder, each file in it an item
' of "Field: value" lines, then a blank line and the body. LastModificationTime is the file's write
' time; EntryIDs and the StoreID are the hex of the paths. Only the members this project calls.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderSentMail = 5
        olFolderInbox = 6
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlBodyFormat
        olFormatPlain = 1
        olFormatHTML = 2
    End Enum

    Public Enum OlInspectorClose
        olSave = 0
        olDiscard = 1
    End Enum

    Public Enum OlObjectClass
        olAppointment = 26
        olContact = 40
        olDocument = 41
        olMail = 43
        olPost = 45
        olTask = 48
    End Enum

    Public Class Application
        ''' <summary>The running Outlook, which Redemption's MAPIUtils reaches without being handed it.</summary>
        Public Shared Current As Application
        Private ReadOnly m_namespace As [NameSpace]

        Public Sub New(ByVal mailboxFolder As String)
            m_namespace = New [NameSpace](Path.GetFullPath(mailboxFolder))
            Current = Me
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return "Outlook"
            End Get
        End Property

        ''' <summary>
        ''' This stub ignores the type argument and hands back its one namespace for any string,
        ''' unlike Outlook, which accepts only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return m_namespace
        End Function

        ''' <summary>
        ''' This stub ignores itemType and always makes a MailItem with no file behind it, unlike
        ''' Outlook, which creates an item of the requested type.
        ''' </summary>
        Public Function CreateItem(ByVal itemType As OlItemType) As Object
            Dim item As New MailItem
            item.Attach(m_namespace, Nothing, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
            Return item
        End Function

        ''' <summary>
        ''' This stub returns a new, empty Explorer on each call, where Outlook returns its topmost
        ''' explorer window, or Nothing when none is open.
        ''' </summary>
        Public Function ActiveExplorer() As Explorer
            Return New Explorer
        End Function
    End Class

    ''' <summary>An Outlook window; the module is handed one and calls nothing on it.</summary>
    Public Class Explorer
    End Class

    Public Class [NameSpace]
        Friend ReadOnly Root As String

        Friend Sub New(ByVal root As String)
            Me.Root = root
            For Each name As String In {"Inbox", "Sent Items", "Deleted Items"}
                Directory.CreateDirectory(Path.Combine(root, name))
            Next
        End Sub

        ''' <summary>The session's MAPI object, which Redemption attaches to.</summary>
        Public ReadOnly Property MAPIOBJECT() As Object
            Get
                ' The namespace itself stands in for the MAPI session here, where Outlook returns
                ' the session's IUnknown.
                Return Me
            End Get
        End Property

        Friend ReadOnly Property StoreID() As String
            Get
                Return ToId(Root)
            End Get
        End Property

        Public Function GetDefaultFolder(ByVal folderType As OlDefaultFolders) As MAPIFolder
            Select Case folderType
                Case OlDefaultFolders.olFolderInbox : Return New Folder(Me, "Inbox")
                Case OlDefaultFolders.olFolderSentMail : Return New Folder(Me, "Sent Items")
                ' This stub gives Deleted Items for any folder type other than Inbox or Sent Mail,
                ' unlike Outlook, which returns the folder asked for, such as Calendar or
                ' Contacts.
                Case Else : Return New Folder(Me, "Deleted Items")
            End Select
        End Function

        Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As String = "") As MAPIFolder
            Dim relative As String = FromId(entryIDFolder, entryIDStore)
            If Not Directory.Exists(Path.Combine(Root, relative)) Then Throw New COMException("The operation failed. An object could not be found.")
            Return New Folder(Me, relative)
        End Function

        Public Function GetItemFromID(ByVal entryIDItem As String, Optional ByVal entryIDStore As String = "") As Object
            Dim relative As String = FromId(entryIDItem, entryIDStore)
            If Not File.Exists(Path.Combine(Root, relative)) Then Throw New COMException("The operation failed. An object could not be found.")
            Return OutlookItem.Load(Me, relative)
        End Function

        ''' <summary>Outlook's Select Folder dialog: Nothing when cancelled.</summary>
        Public Function PickFolder() As MAPIFolder
            Dim folders As New List(Of String)
            For Each dir As String In Directory.GetDirectories(Root, "*", SearchOption.AllDirectories).OrderBy(Function(d) d)
                folders.Add(dir.Substring(Root.Length + 1))
            Next
            Dim picked As List(Of Integer) = PickDialog.Show("Select Folder", folders.Select(Function(f) New Folder(Me, f).FolderPath), False)
            If picked Is Nothing OrElse picked.Count = 0 Then Return Nothing
            Return New Folder(Me, folders(picked(0)))
        End Function

        Friend Shared Function ToId(ByVal text As String) As String
            Return BitConverter.ToString(Encoding.UTF8.GetBytes(text)).Replace("-", "")
        End Function

        Private Function FromId(ByVal entryId As String, ByVal storeId As String) As String
            If storeId <> "" AndAlso storeId <> Me.StoreID Then Throw New COMException("The store could not be found.")
            Dim bytes(entryId.Length \ 2 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                bytes(i) = Convert.ToByte(entryId.Substring(i * 2, 2), 16)
            Next
            Return Encoding.UTF8.GetString(bytes)
        End Function
    End Class

    Public MustInherit Class MAPIFolder
        Private ReadOnly m_namespace As [NameSpace]
        Private ReadOnly m_relative As String

        Protected Sub New(ByVal ns As [NameSpace], ByVal relative As String)
            m_namespace = ns
            m_relative = relative
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return Path.GetFileName(m_relative)
            End Get
        End Property

        Public ReadOnly Property EntryID() As String
            Get
                Return [NameSpace].ToId(m_relative)
            End Get
        End Property

        Public ReadOnly Property StoreID() As String
            Get
                Return m_namespace.StoreID
            End Get
        End Property

        Public ReadOnly Property FolderPath() As String
            Get
                Return "\\" & Path.GetFileName(m_namespace.Root) & "\" & m_relative.Replace("/", "\")
            End Get
        End Property

        Public ReadOnly Property Items() As Items
            Get
                Dim found As New List(Of Object)
                For Each file As String In Directory.GetFiles(Path.Combine(m_namespace.Root, m_relative)).OrderBy(Function(f) f)
                    found.Add(OutlookItem.Load(m_namespace, Path.Combine(m_relative, Path.GetFileName(file))))
                Next
                Return New Items(found)
            End Get
        End Property
    End Class

    Public Class Folder
        Inherits MAPIFolder

        Friend Sub New(ByVal ns As [NameSpace], ByVal relative As String)
            MyBase.New(ns, relative)
        End Sub
    End Class

    Public Class Items
        Private ReadOnly m_items As List(Of Object)

        Friend Sub New(ByVal items As List(Of Object))
            m_items = items
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        ''' <summary>Items are numbered from 1.</summary>
        Public Function Item(ByVal index As Object) As Object
            ' This stub takes only a number, whereas Outlook's Items.Item also accepts the value
            ' of the items' default property; here such a string fails in CInt.
            Return m_items(CInt(index) - 1)
        End Function

        ''' <summary>Takes the one form of filter this project writes: "[Property] &gt; 'date'".</summary>
        Public Function Restrict(ByVal filter As String) As Items
            Dim condition As RegularExpressions.Match = RegularExpressions.Regex.Match(filter, "^\[(\w+)\]\s*>\s*'(.*)'$")
            If Not condition.Success Then Throw New COMException("Cannot parse condition. Error at """ & filter & """.")
            Dim after As Date = CDate(condition.Groups(2).Value)
            Return New Items(m_items.Where(Function(i) CallByName(i, condition.Groups(1).Value, CallType.Get) > after).ToList())
        End Function
    End Class

    ''' <summary>What every item file holds; each item class adds the fields of its kind.</summary>
    Public MustInherit Class OutlookItem
        Protected m_namespace As [NameSpace]
        Protected m_relative As String
        Protected m_fields As Dictionary(Of String, String)

        Friend Shared Function Load(ByVal ns As [NameSpace], ByVal relative As String) As OutlookItem
            Dim fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim lines() As String = File.ReadAllLines(Path.Combine(ns.Root, relative))
            Dim i As Integer = 0
            Do While i < lines.Length AndAlso lines(i).Trim() <> ""
                Dim colon As Integer = lines(i).IndexOf(":"c)
                If colon > 0 Then fields(lines(i).Substring(0, colon).Trim()) = lines(i).Substring(colon + 1).Trim()
                i += 1
            Loop
            If i < lines.Length Then fields("Body") = String.Join(vbCrLf, lines, i + 1, lines.Length - i - 1)

            Dim item As OutlookItem
            Select Case Field(fields, "Class")
                Case "PostItem" : item = New PostItem
                Case "ContactItem" : item = New ContactItem
                Case "TaskItem" : item = New TaskItem
                Case "AppointmentItem" : item = New AppointmentItem
                Case "DocumentItem" : item = New DocumentItem
                Case Else : item = New MailItem
            End Select
            item.Attach(ns, relative, fields)
            Return item
        End Function

        Friend Sub Attach(ByVal ns As [NameSpace], ByVal relative As String, ByVal fields As Dictionary(Of String, String))
            m_namespace = ns
            m_relative = relative
            m_fields = fields
        End Sub

        Protected Shared Function Field(ByVal fields As Dictionary(Of String, String), ByVal name As String) As String
            Dim value As String = ""
            fields.TryGetValue(name, value)
            Return value
        End Function

        Public MustOverride ReadOnly Property [Class]() As OlObjectClass

        Public ReadOnly Property EntryID() As String
            Get
                Return [NameSpace].ToId(m_relative)
            End Get
        End Property

        Public ReadOnly Property Parent() As MAPIFolder
            Get
                Return New Folder(m_namespace, Path.GetDirectoryName(m_relative))
            End Get
        End Property

        Public ReadOnly Property LastModificationTime() As Date
            Get
                Return File.GetLastWriteTime(Path.Combine(m_namespace.Root, m_relative))
            End Get
        End Property

        Public Property Subject() As String
            Get
                Return Field(m_fields, "Subject")
            End Get
            Set(ByVal value As String)
                m_fields("Subject") = value
            End Set
        End Property

        ''' <summary>
        ''' Body is read-only in this stub, while Outlook also lets it be set.
        ''' </summary>
        Public ReadOnly Property Body() As String
            Get
                Return Field(m_fields, "Body")
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor() As PropertyAccessor
            Get
                Return New PropertyAccessor(m_fields)
            End Get
        End Property

        Public Function GetInspector() As Inspector
            Return New Inspector(Subject & " - " & TypeName(Me).Replace("Item", ""), File.ReadAllText(Path.Combine(m_namespace.Root, m_relative)))
        End Function

        Public Sub Display()
            GetInspector().Display()
        End Sub
    End Class

    Public Class MailItem
        Inherits OutlookItem

        Public ReadOnly Recipients As New Recipients

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olMail
            End Get
        End Property

        Public ReadOnly Property SenderName() As String
            Get
                Return Field(m_fields, "SenderName")
            End Get
        End Property

        ''' <summary>
        ''' This stub returns the file's text for ReceivedTime, as it does for Start and End below,
        ''' where Outlook returns a Date.
        ''' </summary>
        Public ReadOnly Property ReceivedTime() As String
            Get
                Return Field(m_fields, "ReceivedTime")
            End Get
        End Property

        Public Property BodyFormat() As OlBodyFormat

        ''' <summary>
        ''' Setting HTMLBody only replaces the Body field here; Outlook also switches BodyFormat to
        ''' HTML, which this stub leaves as it was.
        ''' </summary>
        Public WriteOnly Property HTMLBody() As String
            Set(ByVal value As String)
                m_fields("Body") = value
            End Set
        End Property

        ''' <summary>Like Outlook, files the sent mail in Sent Items.</summary>
        Public Sub Send()
            m_fields("Class") = "MailItem"
            m_fields("To") = String.Join("; ", Recipients)
            m_fields("BodyFormat") = BodyFormat.ToString()
            m_fields("ReceivedTime") = CStr(Now)
            Dim text As New StringBuilder
            For Each pair As KeyValuePair(Of String, String) In m_fields.Where(Function(f) f.Key <> "Body")
                text.AppendLine(pair.Key & ": " & pair.Value)
            Next
            text.AppendLine().Append(Field(m_fields, "Body"))
            m_relative = Path.Combine("Sent Items", Now.ToString("yyyyMMdd-HHmmss-") & Guid.NewGuid().ToString("N") & ".txt")
            File.WriteAllText(Path.Combine(m_namespace.Root, m_relative), text.ToString())
        End Sub
    End Class

    Public Class PostItem
        Inherits MailItem

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olPost
            End Get
        End Property
    End Class

    Public Class ContactItem
        Inherits OutlookItem

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olContact
            End Get
        End Property

        Public ReadOnly Property LastName() As String
            Get
                Return Field(m_fields, "LastName")
            End Get
        End Property

        Public ReadOnly Property CompanyName() As String
            Get
                Return Field(m_fields, "CompanyName")
            End Get
        End Property

        Public ReadOnly Property Categories() As String
            Get
                Return Field(m_fields, "Categories")
            End Get
        End Property
    End Class

    Public Class TaskItem
        Inherits OutlookItem

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olTask
            End Get
        End Property

        Public ReadOnly Property Owner() As String
            Get
                Return Field(m_fields, "Owner")
            End Get
        End Property
    End Class

    Public Class AppointmentItem
        Inherits OutlookItem

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olAppointment
            End Get
        End Property

        Public ReadOnly Property Start() As String
            Get
                Return Field(m_fields, "Start")
            End Get
        End Property

        Public ReadOnly Property [End]() As String
            Get
                Return Field(m_fields, "End")
            End Get
        End Property

        Public ReadOnly Property Location() As String
            Get
                Return Field(m_fields, "Location")
            End Get
        End Property
    End Class

    Public Class DocumentItem
        Inherits OutlookItem

        Public Overrides ReadOnly Property [Class]() As OlObjectClass
            Get
                Return OlObjectClass.olDocument
            End Get
        End Property
    End Class

    Public Class Recipients
        Inherits List(Of String)
    End Class

    ''' <summary>Reads MAPI properties by their DASL names; those this stand-in holds are item fields.</summary>
    Public Class PropertyAccessor
        Private Shared ReadOnly PropertyTags As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"0x3FFA001F", "LastModifierName"}}
        Private ReadOnly m_fields As Dictionary(Of String, String)

        Friend Sub New(ByVal fields As Dictionary(Of String, String))
            m_fields = fields
        End Sub

        ''' <summary>
        ''' This stub finds only PR_LAST_MODIFIER_NAME, and only when the item file has a
        ''' LastModifierName line, whereas Outlook reads any MAPI property; both throw a
        ''' COMException for a property they can't find.
        ''' </summary>
        Public Function GetProperty(ByVal schemaName As String) As Object
            Dim fieldName As String = Nothing
            If PropertyTags.TryGetValue(schemaName.Substring(schemaName.LastIndexOf("/"c) + 1), fieldName) AndAlso m_fields.ContainsKey(fieldName) Then
                Return m_fields(fieldName)
            End If
            Throw New COMException("The property """ & schemaName & """ is unknown or cannot be found.")
        End Function
    End Class

    ''' <summary>An item's window: its caption, and the item file's text.</summary>
    Public Class Inspector
        Private ReadOnly m_window As New Form

        Friend Sub New(ByVal caption As String, ByVal text As String)
            m_window.Text = caption
            m_window.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both, .Text = text})
        End Sub

        Public ReadOnly Property Caption() As String
            Get
                Return m_window.Text
            End Get
        End Property

        ''' <summary>
        ''' This stub ignores saveMode and only disposes the window, so nothing is saved even with
        ''' olSave, unlike Outlook.
        ''' </summary>
        Public Sub Close(ByVal saveMode As OlInspectorClose)
            m_window.Dispose()
        End Sub

        Friend Sub Display()
            m_window.Show()
        End Sub
    End Class

End Namespace
