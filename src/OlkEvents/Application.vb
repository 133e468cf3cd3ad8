Option Explicit On

Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Catches Outlook's close, by the Close command or by the last window's cross, and asks the
''' registered callbacks what to do.
''' </summary>
Public Class Application

  ''' <summary>Who asks to close Outlook.</summary>
  Public Enum CloseRequest
    adClose   ' the Close command
    adStop    ' the window's cross
  End Enum

  ''' <summary>
  ''' A handler's answer. Each pair is one value; 0 lets Outlook close, as ThisApp.Settings.ClickResult
  ''' Close does.
  ''' </summary>
  Public Enum CloseResult
    adSave = 0
    Quit = 0
    adMinimize = 1
    Minimize = 1
    contCANCEL = 2
    Cancel = 2
    ''' <summary>The keeper stands aside (an expired licence or an error), so Outlook closes.</summary>
    adStop = 3
  End Enum

  Private Class Callback
    Friend Name As String
    Friend Handler As IOutlookClose
    Friend DebugMode As Boolean
  End Class

  Private ReadOnly _Callbacks As New List(Of Callback)

  ''' <summary>
  ''' Wraps the host's explorers, so that closing the last one is caught.
  ''' </summary>
  Public Sub New(ByVal Host As Outlook.Application, ByVal AddInInst As Object, ByVal LangId As Integer)
    ThisApp.Application.Keeper = Me
    ThisApp.Application.Closing = False
    PrideTorOutlook.Application.Startup(Host)
  End Sub

  ''' <summary>
  ''' Args: name, IOutlookClose handler, licence version name, password, debug mode. A callback
  ''' whose password fails is not registered.
  ''' </summary>
  Public Sub AddPrideTorCallback(ByVal Args() As Object)
    If Not modPwd.Check(CStr(Args(3))) Then Exit Sub
    _Callbacks.Add(New Callback With {.Name = CStr(Args(0)), .Handler = CType(Args(1), IOutlookClose), .DebugMode = CBool(Args(4))})
  End Sub

  Public Sub RemoveCallback(ByVal Name As String)
    _Callbacks.RemoveAll(Function(c) c.Name = Name)
  End Sub

  ''' <summary>
  ''' The Close command. Minimize minimizes the active explorer and Cancel does nothing; any other
  ''' answer sets Result to 0, so Outlook's own close goes on.
  ''' </summary>
  Public Sub CloseButtonClicked(ByRef Result As CloseResult)
    Dim Action As CloseResult = Ask(CloseRequest.adClose)
    Select Case Action
      Case CloseResult.Minimize
        PrideTor.Outlook.MsOutlook.ActiveExplorer().WindowState = Outlook.OlWindowState.olMinimized
        Result = Action
      Case CloseResult.Cancel
        Result = Action
      Case Else
        ThisApp.Application.Closing = True
        Result = CloseResult.Quit
    End Select
  End Sub

  ''' <summary>
  ''' Asks the callbacks in order; the first answer that keeps Outlook open stands.
  ''' </summary>
  Friend Function Ask(ByVal Request As CloseRequest) As CloseResult
    Dim Answer As CloseResult = CloseResult.Quit
    For Each Item As Callback In _Callbacks.ToList()
      Dim Action As CloseResult = CloseResult.Quit
      Item.Handler.BeforeClose(Request, Action)
      If Item.DebugMode Then PrideTor.Log.WriteMsg("{0}: {1} -> {2}", Item.Name, Request.ToString(), Action.ToString())
      If Action = CloseResult.Minimize OrElse Action = CloseResult.Cancel Then Return Action
      Answer = Action
    Next
    Return Answer
  End Function

  ''' <summary>Outlook ends: each callback's Quit is called, and they are dropped.</summary>
  Friend Sub Quit()
    For Each Item As Callback In _Callbacks.ToList()
      Item.Handler.Quit()
    Next
    _Callbacks.Clear()
  End Sub

End Class
