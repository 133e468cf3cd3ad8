' Stand-in for the MAPI library that PrideTor.Dimdo creates through CreateObject("dimdo....").
' The library is not on this machine; this one works on the stand-in Outlook's own mailbox
' (Microsoft.Office.Interop.Outlook.Application.Current), with only the members the add-in uses.
Imports System.Runtime.InteropServices
Imports Ol = Microsoft.Office.Interop.Outlook

Namespace Redemption

  Public Enum TxStoreKind
    skUnknown = 0
    skPstAnsi = 1
    skPstUnicode = 2
    skPrimaryExchangeMailbox = 3
    skDelegateExchangeMailbox = 4
    skPublicFolders = 5
    skIMAP4 = 6
    skHotmail = 7
    skBCM = 8
    skEAS = 9
  End Enum

  Public Enum rdoAccountType
    atHTTP = 1
    atIMAP = 2
    atLDAP = 4
  End Enum

  Public Enum rdoDefaultFolders
    olFolderInbox = 6
  End Enum

  <ProgId("dimdo.dimdosession")>
  Public Class RDOSession
    Private _Ns As Ol.NameSpace

    Public ReadOnly Property LoggedOn As Boolean
      Get
        Return _Ns IsNot Nothing
      End Get
    End Property

    Public Sub Logon(Optional ByVal ProfileName As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal ShowDialog As Object = Nothing, Optional ByVal NewSession As Object = Nothing)
      _Ns = Ol.Application.Current.Session
    End Sub

    Public Sub Logoff()
      _Ns = Nothing
    End Sub

    Public WriteOnly Property MAPIOBJECT As Object
      Set(ByVal value As Object)
        _Ns = CType(value, Ol.NameSpace)
      End Set
    End Property

    Public ReadOnly Property CurrentUser As Ol.Recipient
      Get
        Return _Ns.CurrentUser
      End Get
    End Property

    Public ReadOnly Property ProfileName As String
      Get
        Return _Ns.ProfileName
      End Get
    End Property

    Public ReadOnly Property Version As String
      Get
        Return GetType(RDOSession).Assembly.GetName().Version.ToString()
      End Get
    End Property

    ''' <summary>Empty: the stand-in mailbox is no Exchange mailbox.</summary>
    Public ReadOnly Property ExchangeMailboxServerVersion As String
      Get
        Return ""
      End Get
    End Property

    Public ReadOnly Property Stores As RDOStores
      Get
        Return New RDOStores(_Ns)
      End Get
    End Property

    Public Function CompareEntryIDs(ByVal EntryID1 As String, ByVal EntryID2 As String) As Boolean
      Return String.Equals(EntryID1, EntryID2, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function GetStoreFromID(ByVal StoreID As String) As RDOStore
      Return Stores.Find(StoreID)
    End Function

    Public Function GetFolderFromID(ByVal EntryID As String, Optional ByVal StoreID As String = "") As RDOFolder
      Dim Found As Ol.MAPIFolder = FindFolder(_Ns.Folders, EntryID)
      Return If(Found Is Nothing, Nothing, New RDOFolder2(Found))
    End Function

    Public Function GetMessageFromID(ByVal EntryID As String, Optional ByVal StoreID As String = "") As RDOMail
      Return FindMessage(_Ns.Folders, EntryID)
    End Function

    Private Function FindFolder(ByVal Folders As Ol.Folders, ByVal EntryID As String) As Ol.MAPIFolder
      For Each Folder As Ol.MAPIFolder In Folders
        If CompareEntryIDs(Folder.EntryID, EntryID) Then Return Folder
        Dim Found As Ol.MAPIFolder = FindFolder(Folder.Folders, EntryID)
        If Found IsNot Nothing Then Return Found
      Next
      Return Nothing
    End Function

    Private Function FindMessage(ByVal Folders As Ol.Folders, ByVal EntryID As String) As RDOMail
      For Each Folder As Ol.MAPIFolder In Folders
        Dim Found As RDOMail = Folder.HiddenItems.OfType(Of RDOMail).FirstOrDefault(Function(m) CompareEntryIDs(m.EntryID, EntryID))
        If Found Is Nothing Then Found = FindMessage(Folder.Folders, EntryID)
        If Found IsNot Nothing Then Return Found
      Next
      Return Nothing
    End Function

    Public Function GetDefaultFolder(ByVal FolderType As rdoDefaultFolders) As RDOFolder2
      Return New RDOFolder2(_Ns.GetDefaultFolder(CType(FolderType, Ol.OlDefaultFolders)))
    End Function
  End Class

  Public Class RDOStores
    Private ReadOnly _Ns As Ol.NameSpace
    Friend Sub New(ByVal Ns As Ol.NameSpace)
      _Ns = Ns
    End Sub
    Public ReadOnly Property Count As Integer
      Get
        Return _Ns.Folders.Count
      End Get
    End Property
    Public Function Item(ByVal Index As Integer) As RDOStore
      Return New RDOStore(_Ns.Folders.Item(Index))
    End Function
    Public ReadOnly Property DefaultStore As RDOStore
      Get
        Return New RDOStore(_Ns.DefaultStore)
      End Get
    End Property
    Friend Function Find(ByVal StoreID As String) As RDOStore
      For Each Root As Ol.MAPIFolder In _Ns.Folders
        If Root.StoreID = StoreID Then Return New RDOStore(Root)
      Next
      Return Nothing
    End Function
  End Class

  Public Class RDOStore
    Private ReadOnly _Root As Ol.MAPIFolder
    Friend Sub New(ByVal Root As Ol.MAPIFolder)
      _Root = Root
    End Sub
    Public ReadOnly Property EntryID As String
      Get
        Return _Root.StoreID
      End Get
    End Property
    Public ReadOnly Property Name As String
      Get
        Return _Root.Name
      End Get
    End Property
    Public ReadOnly Property StoreKind As TxStoreKind = TxStoreKind.skPstUnicode
    Public ReadOnly Property StoreAccount As RDOAccount = Nothing
    Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
      Get
        Return Nothing
      End Get
    End Property
  End Class

  Public Class RDOAccount
    Public ReadOnly Property AccountType As rdoAccountType
  End Class

  Public Class RDOFolder
    Protected ReadOnly Folder As Ol.MAPIFolder
    Friend Sub New(ByVal Folder As Ol.MAPIFolder)
      Me.Folder = Folder
    End Sub
    ''' <summary>A MAPI property of the folder; the stand-in holds none.</summary>
    Default Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
      Get
        Return Nothing
      End Get
    End Property
  End Class

  Public Class RDOFolder2
    Inherits RDOFolder
    Friend Sub New(ByVal Folder As Ol.MAPIFolder)
      MyBase.New(Folder)
    End Sub
    Public ReadOnly Property HiddenItems As RDOItems
      Get
        Return New RDOItems(Folder.HiddenItems)
      End Get
    End Property
  End Class

  Public Class RDOItems
    Private ReadOnly _List As List(Of Object)
    Friend Sub New(ByVal List As List(Of Object))
      _List = List
    End Sub
    ''' <summary>The message with that subject, or Nothing.</summary>
    Public Function Item(ByVal Subject As Object) As RDOMail
      Return _List.OfType(Of RDOMail).FirstOrDefault(Function(m) String.Equals(m.Subject, CStr(Subject), StringComparison.OrdinalIgnoreCase))
    End Function
    Public Function Add() As RDOMail
      Dim Mail As New RDOMail
      _List.Add(Mail)
      Return Mail
    End Function
  End Class

  Public Class RDOMail
    Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N").ToUpper()
    Public Property Subject As String = ""
    Public ReadOnly Property Attachments As New RDOAttachments
    ''' <summary>The message already stands in the mailbox, which lives in memory.</summary>
    Public Sub Save()
    End Sub
  End Class

  Public Class RDOAttachments
    Inherits StandInCollection(Of RDOAttachment)
    Public Function Add(ByVal Source As Object) As RDOAttachment
      Dim Att As New RDOAttachment With {.AsArray = Source}
      List.Add(Att)
      Return Att
    End Function
  End Class

  Public Class RDOAttachment
    Public Property AsArray As Object
    Public Property FileName As String = ""
    Public Property DisplayName As String = ""
  End Class

  Public Class MAPIUtils
    Public Sub Cleanup()
    End Sub
    Public Function HrArrayToString(ByVal Value As Object) As String
      If TypeOf Value Is Byte() Then Return BitConverter.ToString(CType(Value, Byte())).Replace("-", "")
      Return CStr(Value)
    End Function
  End Class

  Public Class MAPITable
  End Class

  ''' <summary>A safe wrapper of an Outlook mail item.</summary>
  <ProgId("dimdo.sfMail")>
  Public Class SafeMailItem
    Private _Item As Ol.MailItem
    Public Property Item As Object
      Get
        Return _Item
      End Get
      Set(ByVal value As Object)
        _Item = CType(value, Ol.MailItem)
      End Set
    End Property
    Public ReadOnly Property Recipients As Ol.Recipients
      Get
        Return _Item.Recipients
      End Get
    End Property
  End Class

End Namespace
