Imports Ol = Microsoft.Office.Interop.Outlook
Imports CloseResult = OlkEvents.Application.CloseResult

''' <summary>The rules of OlkEvents.Application's callbacks, on an Outlook without the add-in.</summary>
Public Class OlkEventsTests
  Implements IDisposable

  ''' <summary>A callback that answers Action and notes each request.</summary>
  Private Class Handler
    Implements OlkEvents.IOutlookClose
    Friend ReadOnly Asked As New List(Of String)
    Private ReadOnly _Action As CloseResult
    Friend Sub New(ByVal Action As CloseResult)
      _Action = Action
    End Sub
    Public Sub BeforeClose(ByVal CloseRequestedBy As OlkEvents.Application.CloseRequest, ByRef Action As CloseResult) Implements OlkEvents.IOutlookClose.BeforeClose
      Asked.Add(CloseRequestedBy.ToString())
      Action = _Action
    End Sub
    Public Sub Quit() Implements OlkEvents.IOutlookClose.Quit
      Asked.Add("Quit")
    End Sub
  End Class

  Private ReadOnly _Outlook As New Ol.Application
  Private ReadOnly _Keeper As OlkEvents.Application

  Public Sub New()
    ' A new Outlook process: nothing left of an earlier Outlook's end, whatever test ran before.
    OutlookSession.ResetSharedState(GetType(OlkEvents.Application).Assembly)
    _Outlook.Explorers.Add(_Outlook.Session.GetDefaultFolder(Ol.OlDefaultFolders.olFolderInbox)).Display()
    _Keeper = New OlkEvents.Application(_Outlook, Nothing, 1031)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    For Each Exp As Ol.Explorer In _Outlook.Explorers
      Exp.Window.Dispose()
    Next
  End Sub

  Private Function Register(ByVal Name As String, ByVal Action As CloseResult, Optional ByVal Password As String = Nothing, Optional ByVal DebugMode As Boolean = False) As Handler
    Dim Callback As New Handler(Action)
    _Keeper.AddPrideTorCallback(New Object() {Name, Callback, "Basic", If(Password, OLKeeper4.modPwd.GetP()), DebugMode})
    Return Callback
  End Function

  Private Function CloseCommand() As CloseResult
    Dim Result As CloseResult = CloseResult.Cancel
    _Keeper.CloseButtonClicked(Result)
    Return Result
  End Function

  <Fact>
  Public Sub CallbackWithAWrongPasswordIsNotRegistered()
    Dim Callback As Handler = Register("OLKeeper", CloseResult.Cancel, Password:="wrong")
    Assert.Equal(CloseResult.Quit, CloseCommand())
    Assert.Empty(Callback.Asked)
  End Sub

  <Fact>
  Public Sub CallbacksAreAskedInOrderAndTheFirstThatKeepsOutlookOpenStands()
    Dim First As Handler = Register("First", CloseResult.adStop)
    Dim Second As Handler = Register("Second", CloseResult.Minimize)
    Dim Third As Handler = Register("Third", CloseResult.Cancel)
    Assert.Equal(CloseResult.Minimize, CloseCommand())
    Assert.Equal({"adClose"}, First.Asked)
    Assert.Equal({"adClose"}, Second.Asked)
    Assert.Empty(Third.Asked)
    Assert.Equal(Ol.OlWindowState.olMinimized, _Outlook.ActiveExplorer().WindowState)
  End Sub

  <Fact>
  Public Sub RemovedCallbackIsNotAsked()
    Dim Callback As Handler = Register("OLKeeper", CloseResult.Cancel)
    _Keeper.RemoveCallback("OLKeeper")
    Assert.Equal(CloseResult.Quit, CloseCommand())
    Assert.Empty(Callback.Asked)
  End Sub

  <Fact>
  Public Sub ClosingTheLastExplorerQuitsTheCallbacks()
    Dim Callback As Handler = Register("OLKeeper", CloseResult.Quit)
    _Outlook.ActiveExplorer().Window.Close()
    Assert.Equal({"adStop", "Quit"}, Callback.Asked)
  End Sub

  <Fact>
  Public Sub DebugModeLogsEachRequestAndItsAnswer()
    Dim Log As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PrideTor/OlkEvents/error.txt")
    If IO.File.Exists(Log) Then IO.File.Delete(Log)
    Register("OLKeeper", CloseResult.Cancel, DebugMode:=True)
    _Outlook.ActiveExplorer().Window.Close()
    Assert.Contains("OLKeeper: adStop -> Cancel", IO.File.ReadAllText(Log))
  End Sub
End Class
