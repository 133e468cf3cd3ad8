' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook). Outlook is not on this
' machine: this is a small Outlook of its own, with one mailbox in memory, explorer windows made of
' Windows Forms and plain mail windows, and only the members the add-in uses.
Imports System.Windows.Forms
Imports Core = Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Outlook

  Public Enum OlDefaultFolders
    olFolderOutbox = 4
    olFolderInbox = 6
  End Enum

  Public Enum OlItemType
    olMailItem = 0
  End Enum

  Public Enum OlBodyFormat
    olFormatUnspecified = 0
    olFormatPlain = 1
    olFormatHTML = 2
  End Enum

  Public Enum OlWindowState
    olMaximized = 0
    olMinimized = 1
    olNormalWindow = 2
  End Enum

  Public Class Application
    ''' <summary>The running stand-in Outlook, which the MAPI stand-in logs on to.</summary>
    Public Shared Current As Application

    ''' <summary>Raised when the last explorer has closed and Outlook ends.</summary>
    Public Event Quit()

    Public ReadOnly Property Session As New [NameSpace]
    Public ReadOnly Property Explorers As Explorers
    Public ReadOnly Property Inspectors As New Inspectors
    Public ReadOnly Property LanguageSettings As New Core.LanguageSettings
    Public ReadOnly Property COMAddIns As New Core.COMAddIns
    Friend LastActive As Explorer

    Public Sub New()
      Explorers = New Explorers(Me)
      Current = Me
    End Sub

    ''' <summary>The setting OUTLOOK_STANDIN_VERSION, default 16.0.</summary>
    Public ReadOnly Property Version As String
      Get
        Dim Value As String = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_VERSION")
        If String.IsNullOrEmpty(Value) Then Return "16.0.0.0"
        Return Value
      End Get
    End Property

    Public Function GetNamespace(ByVal Type As String) As [NameSpace]
      Return Session
    End Function

    Public Function ActiveExplorer() As Explorer
      Return LastActive
    End Function

    Public Function ActiveWindow() As Object
      Return LastActive
    End Function

    Public Function ActiveInspector() As Inspector
      Return Nothing
    End Function

    Public Function CreateItem(ByVal ItemType As OlItemType) As Object
      Return New MailItem
    End Function

    Friend Sub ExplorerClosed()
      If Explorers.Count = 0 Then RaiseEvent Quit()
    End Sub
  End Class

  Public Class [NameSpace]
    Public ReadOnly Property Folders As New Folders
    Public Property Offline As Boolean
    Public ReadOnly Property CurrentUser As New Recipient(Environment.UserName)
    Public ReadOnly Property ProfileName As String = "Outlook"
    Public ReadOnly Property DefaultStore As MAPIFolder

    Public Sub New()
      DefaultStore = New Folder("Personal Folders", Nothing)
      Folders.List.Add(DefaultStore)
      DefaultStore.Folders.List.Add(New Folder("Inbox", DefaultStore))
      DefaultStore.Folders.List.Add(New Folder("Outbox", DefaultStore))
    End Sub

    Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
      Select Case FolderType
        Case OlDefaultFolders.olFolderOutbox : Return DefaultStore.Folders.Item("Outbox")
        Case Else : Return DefaultStore.Folders.Item("Inbox")
      End Select
    End Function
  End Class

  Public Class MAPIFolder
    Public ReadOnly Property Name As String
    Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N").ToUpper()
    Public ReadOnly Property StoreID As String
    Public ReadOnly Property DefaultMessageClass As String = "IPM.Note"
    Public ReadOnly Property Items As New Items
    Public ReadOnly Property Folders As New Folders
    ''' <summary>Messages that the user does not see, as the MAPI library stores them.</summary>
    Friend ReadOnly HiddenItems As New List(Of Object)

    Friend Sub New(ByVal Name As String, ByVal Store As MAPIFolder)
      Me.Name = Name
      StoreID = If(Store Is Nothing, EntryID, Store.StoreID)
    End Sub
  End Class

  Public Class Folder
    Inherits MAPIFolder
    Friend Sub New(ByVal Name As String, ByVal Store As MAPIFolder)
      MyBase.New(Name, Store)
    End Sub
  End Class

  Public Class Folders
    Inherits StandInCollection(Of MAPIFolder)
    Default Public Overloads ReadOnly Property Item(ByVal Name As String) As MAPIFolder
      Get
        Return List.Find(Function(f) f.Name = Name)
      End Get
    End Property
  End Class

  Public Class Items
    Inherits StandInCollection(Of Object)
  End Class

  Public Class Selection
    Inherits Items
  End Class

  Public Class Explorers
    Inherits StandInCollection(Of Explorer)

    Public Event NewExplorer(ByVal Explorer As Explorer)

    Private ReadOnly _App As Application

    Friend Sub New(ByVal App As Application)
      _App = App
    End Sub

    Public Function Add(ByVal Folder As Object, Optional ByVal DisplayMode As Object = Nothing) As Explorer
      Dim Exp As New Explorer(_App, CType(Folder, MAPIFolder))
      List.Add(Exp)
      RaiseEvent NewExplorer(Exp)
      Return Exp
    End Function
  End Class

  Public Class Explorer
    Public Event Activate()
    Public Event Deactivate()
    Public Event Close()

    Private ReadOnly _App As Application
    Public ReadOnly Property CurrentFolder As MAPIFolder
    Public ReadOnly Property Selection As New Selection
    Public ReadOnly Property CommandBars As Core.CommandBars
    ''' <summary>The window as the user sees it.</summary>
    Public ReadOnly Window As New ExplorerWindow

    Friend Sub New(ByVal App As Application, ByVal Folder As MAPIFolder)
      _App = App
      CurrentFolder = Folder
      Window.Text = Folder.Name
      CommandBars = New Core.CommandBars(Window.BarHost)
      AddHandler Window.Activated, Sub()
                                     _App.LastActive = Me
                                     RaiseEvent Activate()
                                   End Sub
      AddHandler Window.Deactivate, Sub() RaiseEvent Deactivate()
      AddHandler Window.FormClosed, Sub() Closed()
    End Sub

    Public Sub Display()
      Window.Show()
      _App.LastActive = Me
    End Sub

    ''' <summary>The state Outlook last gave the window (an X server without a window manager keeps none).</summary>
    Public Property WindowState As OlWindowState
      Get
        Return _WindowState
      End Get
      Set(ByVal value As OlWindowState)
        _WindowState = value
        Select Case value
          Case OlWindowState.olMinimized : Window.WindowState = FormWindowState.Minimized
          Case OlWindowState.olMaximized : Window.WindowState = FormWindowState.Maximized
          Case Else : Window.WindowState = FormWindowState.Normal
        End Select
      End Set
    End Property
    Private _WindowState As OlWindowState = OlWindowState.olNormalWindow

    ''' <summary>Close is raised while Explorers still counts this explorer; then it leaves.</summary>
    Private Sub Closed()
      RaiseEvent Close()
      _App.Explorers.List.Remove(Me)
      If _App.LastActive Is Me Then _App.LastActive = If(_App.Explorers.Count > 0, _App.Explorers(_App.Explorers.Count), Nothing)
      _App.ExplorerClosed()
    End Sub
  End Class

  ''' <summary>An explorer's window: the File menu, the ribbon's buttons and the toolbars.</summary>
  Public Class ExplorerWindow
    Inherits Form
    Public ReadOnly MenuBar As New MenuStrip
    Public ReadOnly FileClose As New ToolStripMenuItem("Close")
    Public ReadOnly Ribbon As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Public ReadOnly BarHost As New Panel With {.Dock = DockStyle.Top, .AutoSize = True}
    Public ReadOnly Tips As New ToolTip

    Public Sub New()
      Dim FileMenu As New ToolStripMenuItem("File")
      FileMenu.DropDownItems.Add(FileClose)
      MenuBar.Items.Add(FileMenu)
      Controls.Add(BarHost)
      Controls.Add(Ribbon)
      Controls.Add(MenuBar)
      MainMenuStrip = MenuBar
      Size = New Drawing.Size(640, 400)
    End Sub
  End Class

  Public Class Inspectors
    Inherits StandInCollection(Of Inspector)
    Public Event NewInspector(ByVal Inspector As Inspector)
  End Class

  Public Class Inspector
    Public Event Activate()
    Public Event Deactivate()
    Public Event Close()
    Public ReadOnly Property CurrentItem As Object
    Public ReadOnly Property Caption As String = ""
    Public ReadOnly Property CommandBars As Core.CommandBars
  End Class

  Public Class MailItem
    Private _Window As Form
    Private ReadOnly _BodyBox As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
    Private _Body As String = ""

    Public ReadOnly Property Recipients As New Recipients
    Public ReadOnly Property Attachments As New Attachments
    Public ReadOnly Property EntryID As String = Guid.NewGuid().ToString("N").ToUpper()
    Public ReadOnly Property MessageClass As String = "IPM.Note"
    Public Property Subject As String = ""
    Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatHTML

    Public Property Body As String
      Get
        Return _Body
      End Get
      Set(ByVal value As String)
        _Body = value
        _BodyBox.Text = value
      End Set
    End Property

    ''' <summary>A plain window with the recipients, subject, attachments and body.</summary>
    Public Sub Display(Optional ByVal Modal As Object = Nothing)
      _Window = New Form With {.Text = Subject, .Size = New Drawing.Size(600, 450), .Tag = Me}
      Dim Head As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
      Head.Text = "To: " & String.Join("; ", Recipients.List.Select(Function(r) r.Name)) & vbNewLine &
                  "Subject: " & Subject & vbNewLine &
                  "Attachments: " & String.Join("; ", Attachments.List.Select(Function(a) a.FileName))
      _Window.Controls.Add(_BodyBox)
      _Window.Controls.Add(Head)
      _Window.Show()
    End Sub
  End Class

  Public Class Recipients
    Inherits StandInCollection(Of Recipient)
    Public Function Add(ByVal Name As String) As Recipient
      Dim Recip As New Recipient(Name)
      List.Add(Recip)
      Return Recip
    End Function
  End Class

  Public Class Recipient
    Public ReadOnly Property Name As String
    Public Property Resolved As Boolean
    Public Sub New(ByVal Name As String)
      Me.Name = Name
    End Sub
    ''' <summary>Resolves an address that has the form of one.</summary>
    Public Function Resolve() As Boolean
      Resolved = Name.Contains("@")
      Return Resolved
    End Function
  End Class

  Public Class Attachments
    Inherits StandInCollection(Of Attachment)
    Public Function Add(ByVal Source As Object) As Attachment
      Dim Att As New Attachment(CStr(Source))
      List.Add(Att)
      Return Att
    End Function
  End Class

  Public Class Attachment
    ''' <summary>The attached file's content, read when it is attached.</summary>
    Public ReadOnly Content As Byte()
    Public ReadOnly Property FileName As String
    Public ReadOnly Property PathName As String
    Friend Sub New(ByVal Path As String)
      PathName = Path
      FileName = IO.Path.GetFileName(Path.Replace("\"c, "/"c))
      Content = IO.File.ReadAllBytes(Path)
    End Sub
  End Class

End Namespace
