' Stand-in for Outlook's interop assembly (Microsoft.Office.Interop.Outlook), with the types the SMS
' program's Outlook import uses. There is no Outlook here: the contacts folder is read from a text
' file named by the environment variable OUTLOOK_CONTACTS_FILE, UTF-8, one contact a line:
'   FullName<TAB>CompanyName<TAB>MobileTelephoneNumber
' Blank lines and lines starting with # are skipped; missing fields are empty. A line
'   DistList<TAB>Name
' is a distribution list, an item of the folder that is not a ContactItem. Without that file,
' creating the Application fails as it does on a machine without Outlook.
Imports System.Runtime.InteropServices

''' <summary>The default folders GetDefaultFolder knows.</summary>
Public Enum OlDefaultFolders
    olFolderContacts
End Enum

''' <summary>The Outlook application; its creation fails when there is no contacts file.</summary>
Public Class Application

    Friend ReadOnly ContactsFile As String

    Public Sub New()
        ContactsFile = Environment.GetEnvironmentVariable("OUTLOOK_CONTACTS_FILE")
        If String.IsNullOrEmpty(ContactsFile) OrElse Not File.Exists(ContactsFile) Then
            ' What a machine without Outlook answers: the class is not registered.
            Throw New COMException("Creating an instance of the Outlook application failed: class not registered (Outlook is not installed).", &H80040154)
        End If
    End Sub

    Public Function GetNamespace(ByVal Type As String) As [NameSpace]
        If Not String.Equals(Type, "MAPI", StringComparison.OrdinalIgnoreCase) Then
            Throw New COMException("The namespace type '" & Type & "' is not supported.", &H80070057)
        End If
        Return New [NameSpace](Me)
    End Function

End Class

''' <summary>The MAPI namespace, which hands out the default folders.</summary>
Public Class [NameSpace]

    Private ReadOnly _app As Application

    Friend Sub New(ByVal app As Application)
        _app = app
    End Sub

    Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
        Return New MAPIFolder(_app.ContactsFile)
    End Function

End Class

''' <summary>A folder; the contacts folder's items are read from the contacts file.</summary>
Public Class MAPIFolder

    Private ReadOnly _file As String

    Friend Sub New(ByVal file As String)
        _file = file
    End Sub

    Public ReadOnly Property Items As Items
        Get
            Dim list As New List(Of Object)
            For Each line As String In File.ReadAllLines(_file, System.Text.Encoding.UTF8)
                If line.Trim().Length = 0 OrElse line.TrimStart().StartsWith("#") Then Continue For
                Dim fields() As String = line.Split(ControlChars.Tab)
                If fields(0) = "DistList" Then
                    list.Add(New DistListItem)
                    Continue For
                End If
                Dim contact As New ContactItem
                contact.FullName = Field(fields, 0)
                contact.CompanyName = Field(fields, 1)
                contact.MobileTelephoneNumber = Field(fields, 2)
                list.Add(contact)
            Next
            Return New Items(list)
        End Get
    End Property

    Private Shared Function Field(ByVal fields() As String, ByVal index As Integer) As String
        If index < fields.Length Then Return fields(index).Trim()
        Return ""
    End Function

End Class

''' <summary>The items of a folder, walked with GetFirst and GetNext.</summary>
Public Class Items

    Private ReadOnly _list As List(Of Object)
    Private _position As Integer = -1

    Friend Sub New(ByVal list As List(Of Object))
        _list = list
    End Sub

    Public Function GetFirst() As Object
        _position = 0
        Return Current()
    End Function

    Public Function GetNext() As Object
        _position += 1
        Return Current()
    End Function

    Private Function Current() As Object
        If _position >= 0 AndAlso _position < _list.Count Then Return _list(_position)
        _position = _list.Count
        Return Nothing
    End Function

End Class

''' <summary>A distribution list of the contacts folder.</summary>
Public Class DistListItem
End Class

''' <summary>A contact; a change to a property stays in this item (nothing is saved back).</summary>
Public Class ContactItem
    Public Property FullName As String = ""
    Public Property CompanyName As String = ""
    Public Property MobileTelephoneNumber As String = ""
End Class
