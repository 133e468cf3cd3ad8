' The stand-in Outlook program. Outlook is not on this machine; this does Outlook's part for a COM
' add-in and no more: it opens an explorer on the Inbox, creates the add-in's connect class, calls
' IDTExtensibility2, asks GetCustomUI for the explorer's ribbon and honours its XML, and ends when
' the last explorer has closed.
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Core = Microsoft.Office.Core
Imports Ol = Microsoft.Office.Interop.Outlook

Namespace OutlookStandIn

  Public Class Host

    Public ReadOnly Application As New Ol.Application
    Public ReadOnly AddIn As Extensibility.IDTExtensibility2
    ''' <summary>Raised after the add-in was disconnected at Outlook's end.</summary>
    Public Event Ended()
    Public ReadOnly Property HasEnded As Boolean

    Private ReadOnly _Buttons As New List(Of XElement)
    Private _CloseAction As String

    ''' <summary>
    ''' Starts Outlook with the add-in of that assembly: its public class that implements
    ''' IDTExtensibility2.
    ''' </summary>
    Public Sub New(ByVal AddInAssembly As Assembly)
      AddHandler Application.Explorers.NewExplorer, AddressOf ShowRibbon
      AddHandler Application.Quit, AddressOf Shutdown
      Application.Explorers.Add(Application.Session.GetDefaultFolder(Ol.OlDefaultFolders.olFolderInbox)).Display()

      Dim AddInType As Type = AddInAssembly.GetExportedTypes().First(Function(t) GetType(Extensibility.IDTExtensibility2).IsAssignableFrom(t))
      AddIn = CType(Activator.CreateInstance(AddInType), Extensibility.IDTExtensibility2)
      Dim Description As AssemblyDescriptionAttribute = AddInAssembly.GetCustomAttribute(Of AssemblyDescriptionAttribute)()
      Dim Info As New Core.COMAddIn With {.Description = If(Description Is Nothing, AddInType.FullName, Description.Description)}
      Application.COMAddIns.List.Add(Info)

      Dim Custom As Array = New Object() {}
      AddIn.OnConnection(Application, Extensibility.ext_ConnectMode.ext_cm_Startup, Info, Custom)
      Info.Connect = True
      ' Outlook before 2010 has no explorer ribbon.
      If CInt(Val(Application.Version)) >= 14 AndAlso TypeOf AddIn Is Core.IRibbonExtensibility Then
        LoadRibbon(CType(AddIn, Core.IRibbonExtensibility).GetCustomUI("Microsoft.Outlook.Explorer"))
      End If
      AddIn.OnStartupComplete(Custom)
    End Sub

    Private Sub LoadRibbon(ByVal Xml As String)
      If String.IsNullOrEmpty(Xml) Then Exit Sub
      Dim Root As XElement = XElement.Parse(Xml)
      Dim Command As XElement = Root.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "command" AndAlso CStr(e.Attribute("idMso")) = "FileCloseAndLogOff")
      If Command IsNot Nothing Then _CloseAction = CStr(Command.Attribute("onAction"))
      _Buttons.AddRange(Root.Descendants().Where(Function(e) e.Name.LocalName = "tab").SelectMany(Function(t) t.Descendants().Where(Function(e) e.Name.LocalName = "button")))
      For Each Exp As Ol.Explorer In Application.Explorers
        ShowRibbon(Exp)
      Next
      If Root.Attribute("onLoad") IsNot Nothing Then CallAddIn(CStr(Root.Attribute("onLoad")), New RibbonUI(Me))
    End Sub

    ''' <summary>The ribbon's buttons on an explorer window, and its File > Close.</summary>
    Private Sub ShowRibbon(ByVal Exp As Ol.Explorer)
      Exp.Window.Ribbon.Controls.Clear()
      For Each Button As XElement In _Buttons
        Dim Id As String = CStr(Button.Attribute("id"))
        Dim Action As String = CStr(Button.Attribute("onAction"))
        Dim Ctrl As New Button With {.Text = CStr(Button.Attribute("label")), .Name = Id, .AutoSize = True}
        If Button.Attribute("screentip") IsNot Nothing Then Exp.Window.Tips.SetToolTip(Ctrl, CStr(Button.Attribute("screentip")))
        AddHandler Ctrl.Click, Sub() CallAddIn(Action, New RibbonControl(Id, CStr(Button.Attribute("tag")), Exp))
        Exp.Window.Ribbon.Controls.Add(Ctrl)
      Next
      RemoveHandler Exp.Window.FileClose.Click, AddressOf FileClose
      AddHandler Exp.Window.FileClose.Click, AddressOf FileClose
    End Sub

    ''' <summary>
    ''' Outlook's Close command: a repurposing add-in is asked first, with CancelDefault ByRef; all
    ''' explorers close unless it came back True.
    ''' </summary>
    Public Sub FileClose(ByVal sender As Object, ByVal e As EventArgs)
      Dim Args() As Object = {New RibbonControl("FileCloseAndLogOff", "", Application.ActiveExplorer()), False}
      If _CloseAction IsNot Nothing Then CallAddIn(_CloseAction, Args)
      If CBool(Args(1)) Then Exit Sub
      For Each Exp As Ol.Explorer In Application.Explorers
        Exp.Window.Close()
      Next
    End Sub

    Private Sub CallAddIn(ByVal Method As String, ByVal ParamArray Args() As Object)
      AddIn.GetType().GetMethod(Method).Invoke(AddIn, Args)
    End Sub

    Private Sub Shutdown()
      Dim Custom As Array = New Object() {}
      AddIn.OnBeginShutdown(Custom)
      AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Custom)
      Application.COMAddIns.List.Clear()
      _HasEnded = True
      RaiseEvent Ended()
    End Sub

    Private Class RibbonUI
      Implements Core.IRibbonUI
      Private ReadOnly _Host As Host
      Friend Sub New(ByVal Host As Host)
        _Host = Host
      End Sub
      Public Sub Invalidate() Implements Core.IRibbonUI.Invalidate
        For Each Exp As Ol.Explorer In _Host.Application.Explorers
          _Host.ShowRibbon(Exp)
        Next
      End Sub
      Public Sub InvalidateControl(ByVal ControlID As String) Implements Core.IRibbonUI.InvalidateControl
        Invalidate()
      End Sub
    End Class

    Private Class RibbonControl
      Implements Core.IRibbonControl
      Private ReadOnly _Id As String, _Tag As String, _Context As Object
      Friend Sub New(ByVal Id As String, ByVal Tag As String, ByVal Context As Object)
        _Id = Id
        _Tag = If(Tag, "")
        _Context = Context
      End Sub
      Public ReadOnly Property Context As Object Implements Core.IRibbonControl.Context
        Get
          Return _Context
        End Get
      End Property
      Public ReadOnly Property Id As String Implements Core.IRibbonControl.Id
        Get
          Return _Id
        End Get
      End Property
      Public ReadOnly Property Tag As String Implements Core.IRibbonControl.Tag
        Get
          Return _Tag
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Outlook.exe [add-in.dll]: starts the stand-in with that add-in, by default OLKeeper4.dll
    ''' beside it, and runs until Outlook ends. It runs in an application domain of its own, which,
    ''' as under Outlook, whose process is no .NET program, has no entry assembly.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main(ByVal Args() As String)
      Dim Domain As AppDomain = AppDomain.CreateDomain("Outlook", Nothing, AppDomain.CurrentDomain.SetupInformation)
      Domain.SetData("AddIn", If(Args.Length > 0, Args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OLKeeper4.dll")))
      Domain.DoCallBack(AddressOf Run)
    End Sub

    Private Shared Sub Run()
      Dim Outlook As New Host(Assembly.LoadFrom(CStr(AppDomain.CurrentDomain.GetData("AddIn"))))
      AddHandler Outlook.Ended, Sub() System.Windows.Forms.Application.ExitThread()
      System.Windows.Forms.Application.Run()
    End Sub

  End Class

End Namespace
