' Stand-in for the Outlook Redemption library (namespace Redemption), which can't be had here. Its
' classes are made by the ProgIds SSOutlook.SS... that the code names and work on the stand-in
' Outlook's mailbox folder. Only the members this project calls.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace Redemption

    Public Enum rdoDefaultFolders
        olFolderDeletedItems = 3
        olFolderSentMail = 5
        olFolderInbox = 6
    End Enum

    <ProgId("SSOutlook.SSRDOSession")>
    Public Class RDOSession
        ''' <summary>
        ''' Unlike Redemption, whose MAPIOBJECT is set from Outlook's Namespace.MAPIOBJECT and
        ''' returns its own MAPI session object, this stub stores and returns an Outlook NameSpace,
        ''' so a value of any other type fails on assignment.
        ''' </summary>
        Private m_namespace As Outlook.NameSpace

        ''' <summary>Attaches the session to the one Outlook has open.</summary>
        Public Property MAPIOBJECT() As Object
            Get
                Return m_namespace
            End Get
            Set(ByVal value As Object)
                m_namespace = value
            End Set
        End Property

        Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As String = "") As RDOFolder
            Return New RDOFolder2(m_namespace.GetFolderFromID(entryIDFolder, entryIDStore))
        End Function

        Public Function GetDefaultFolder(ByVal folderType As rdoDefaultFolders) As RDOFolder
            Return New RDOFolder2(m_namespace.GetDefaultFolder(CType(folderType, Outlook.OlDefaultFolders)))
        End Function
    End Class

    Public Class RDOFolder
        Protected ReadOnly m_folder As Outlook.MAPIFolder

        Friend Sub New(ByVal folder As Outlook.MAPIFolder)
            m_folder = folder
        End Sub
    End Class

    Public Class RDOFolder2
        Inherits RDOFolder

        Friend Sub New(ByVal folder As Outlook.MAPIFolder)
            MyBase.New(folder)
        End Sub

        Public ReadOnly Property FolderPath() As String
            Get
                Return m_folder.FolderPath
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSMAPIUtils")>
    Public Class MAPIUtils
        ''' <summary>
        ''' The address book dialog over the mailbox's address list, the file "Address Book.txt" in the
        ''' mailbox folder: a line an entry, Name, Type (SMTP or EX), Address and SMTP address
        ''' separated by tabs. Nothing when cancelled.
        ''' </summary>
        Public Function AddressBook(Optional ByVal recipients As Object = Nothing, Optional ByVal title As String = "Address Book", Optional ByVal oneAddress As Boolean = False,
                                    Optional ByVal forceResolution As Boolean = False, Optional ByVal recipLists As Integer = 1, Optional ByVal toLabel As String = "To") As SafeRecipients
            ' The recipients, forceResolution and recipLists arguments are ignored here, where
            ' Redemption's dialog fills its recipient boxes from recipients and shows recipLists
            ' of them; this stub only reads the file, and uses oneAddress and toLabel just for
            ' single selection and the title.
            Dim bookFile As String = Path.Combine(Outlook.Application.Current.GetNamespace("MAPI").Root, "Address Book.txt")
            Dim entries As New List(Of SafeRecipient)
            If File.Exists(bookFile) Then
                For Each line As String In File.ReadAllLines(bookFile).Where(Function(l) l.Trim() <> "")
                    Dim columns() As String = (line & vbTab & vbTab & vbTab).Split(vbTab)
                    entries.Add(New SafeRecipient(columns(0), columns(2), New AddressEntry(columns(1), If(columns(3) = "", columns(2), columns(3)))))
                Next
            End If
            Dim picked As List(Of Integer) = PickDialog.Show(title & " - " & toLabel, entries.Select(Function(e) e.Name & " <" & e.Address & ">"), Not oneAddress)
            If picked Is Nothing Then Return Nothing
            Return New SafeRecipients(picked.Select(Function(i) entries(i)).ToList())
        End Function

        ''' <summary>Releases the MAPI session Redemption keeps; this stand-in opens none, so there is nothing to free.</summary>
        Public Sub Cleanup()
        End Sub
    End Class

    Public Class SafeRecipients
        Private ReadOnly m_recipients As List(Of SafeRecipient)

        Friend Sub New(ByVal recipients As List(Of SafeRecipient))
            m_recipients = recipients
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_recipients.Count
            End Get
        End Property

        ''' <summary>Recipients are numbered from 1.</summary>
        Public Function Item(ByVal index As Object) As SafeRecipient
            Return m_recipients(CInt(index) - 1)
        End Function
    End Class

    Public Class SafeRecipient
        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String
        Public ReadOnly Property AddressEntry As AddressEntry

        Friend Sub New(ByVal name As String, ByVal address As String, ByVal entry As AddressEntry)
            Me.Name = name
            Me.Address = address
            AddressEntry = entry
        End Sub
    End Class

    Public Class AddressEntry
        Public ReadOnly Property Type As String
        Public ReadOnly Property SMTPAddress As String

        Friend Sub New(ByVal type As String, ByVal smtpAddress As String)
            Me.Type = type
            Me.SMTPAddress = smtpAddress
        End Sub
    End Class

    ''' <summary>The Safe...Item wrappers: set item, then read the wrapped item's fields.</summary>
    Public MustInherit Class SafeItem
        Public Property item As Object

        Public ReadOnly Property Subject() As String
            Get
                Return item.Subject
            End Get
        End Property

        Public ReadOnly Property Body() As String
            Get
                Return item.Body
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSSafeMailItem")>
    Public Class SafeMailItem
        Inherits SafeItem

        Public ReadOnly Property SenderName() As String
            Get
                Return item.SenderName
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSSafeContactItem")>
    Public Class SafeContactItem
        Inherits SafeItem

        Public ReadOnly Property LastName() As String
            Get
                Return item.LastName
            End Get
        End Property

        Public ReadOnly Property CompanyName() As String
            Get
                Return item.CompanyName
            End Get
        End Property

        Public ReadOnly Property Categories() As String
            Get
                Return item.Categories
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSSafeTaskItem")>
    Public Class SafeTaskItem
        Inherits SafeItem

        Public ReadOnly Property Owner() As String
            Get
                Return item.Owner
            End Get
        End Property
    End Class

    <ProgId("SSOutlook.SSSafeAppointmentItem")>
    Public Class SafeAppointmentItem
        Inherits SafeItem
    End Class

End Namespace
