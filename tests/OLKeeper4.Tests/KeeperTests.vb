Imports Ol = Microsoft.Office.Interop.Outlook

''' <summary>Closing Outlook by its Close command or the window's cross, as the settings say.</summary>
Public Class KeeperTests
  Inherits FreshMachine

  ''' <summary>Closes Outlook as the user does; with Button, frmClose asks and that button answers.</summary>
  Private Shared Sub CloseOutlook(ByVal Outlook As OutlookSession, ByVal ByCommand As Boolean, Optional ByVal Button As String = Nothing)
    Dim Asked As Boolean
    Using OutlookSession.WhenShown(Of frmClose)(Sub(Form)
                                                  Asked = True
                                                  Dim Target As Button = If(Button = "cmdQuit", Form.cmdQuit, If(Button = "cmdMinimize", Form.cmdMinimize, Form.cmdCancel))
                                                  Target.PerformClick()
                                                End Sub)
      If ByCommand Then
        Outlook.Explorer.Window.FileClose.PerformClick()
      Else
        Outlook.Explorer.Window.Close()
      End If
    End Using
    Assert.Equal(Button IsNot Nothing, Asked)
  End Sub

  <Theory>
  <InlineData(True, "CloseButton")>
  <InlineData(False, "CrossButton")>
  Public Sub CloseLetsOutlookEnd(ByVal ByCommand As Boolean, ByVal Setting As String)
    WriteSettings("[default]|" & Setting & "=0")
    Using Outlook As New OutlookSession()
      CloseOutlook(Outlook, ByCommand)
      Assert.True(Outlook.Host.HasEnded)
    End Using
  End Sub

  <Theory>
  <InlineData(True, "CloseButton")>
  <InlineData(False, "CrossButton")>
  Public Sub MinimizeKeepsOutlookRunningMinimized(ByVal ByCommand As Boolean, ByVal Setting As String)
    WriteSettings("[default]|" & Setting & "=1")
    Using Outlook As New OutlookSession()
      CloseOutlook(Outlook, ByCommand)
      Assert.False(Outlook.Host.HasEnded)
      Assert.Equal(1, Outlook.Host.Application.Explorers.Count)
      Assert.Equal("Inbox", Outlook.Explorer.CurrentFolder.Name)
      Assert.Equal(Ol.OlWindowState.olMinimized, Outlook.Explorer.WindowState)
    End Using
  End Sub

  <Theory>
  <InlineData(True, "cmdQuit", True, Ol.OlWindowState.olNormalWindow)>
  <InlineData(True, "cmdMinimize", False, Ol.OlWindowState.olMinimized)>
  <InlineData(True, "cmdCancel", False, Ol.OlWindowState.olNormalWindow)>
  <InlineData(False, "cmdQuit", True, Ol.OlWindowState.olNormalWindow)>
  <InlineData(False, "cmdMinimize", False, Ol.OlWindowState.olMinimized)>
  <InlineData(False, "cmdCancel", False, Ol.OlWindowState.olNormalWindow)>
  Public Sub PromptAsksAndItsButtonDecides(ByVal ByCommand As Boolean, ByVal Button As String, ByVal Ends As Boolean, ByVal State As Ol.OlWindowState)
    Using Outlook As New OutlookSession()
      CloseOutlook(Outlook, ByCommand, Button)
      Assert.Equal(Ends, Outlook.Host.HasEnded)
      If Not Ends Then Assert.Equal(State, Outlook.Explorer.WindowState)
    End Using
  End Sub

  <Fact>
  Public Sub ClosingAnExplorerWhileAnotherStaysAsksNothing()
    Using Outlook As New OutlookSession()
      Dim First As Ol.Explorer = Outlook.Explorer
      Outlook.Host.Application.Explorers.Add(First.CurrentFolder).Display()
      CloseOutlook(Outlook, False)
      Assert.False(Outlook.Host.HasEnded)
      Assert.Equal(1, Outlook.Host.Application.Explorers.Count)
    End Using
  End Sub

  <Fact>
  Public Sub ExpiredTrialStandsAsideAndOutlookClosesWithoutAsking()
    Using Outlook As New OutlookSession()
      OutlookSession.MoveTrialStartBack(31)
    End Using
    Using Outlook As New OutlookSession()
      Dim Expired As Boolean
      Using OutlookSession.WhenShown(Of PrideTorLicenseForm)(Sub(Form)
                                                               Expired = Form.lblLicense.Text = "** Testzeit beendet **"
                                                               Form.Close()
                                                             End Sub)
        CloseOutlook(Outlook, True)
      End Using
      Assert.True(Expired)
      Assert.True(Outlook.Host.HasEnded)
    End Using
  End Sub
End Class
