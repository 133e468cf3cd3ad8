Imports OLKeeper4.ThisApp

''' <summary>settings.ini, read at the start and shown and saved by the Settings dialog.</summary>
Public Class SettingsTests
  Inherits FreshMachine

  ''' <summary>Opens Settings from the ribbon and runs Action on the dialog.</summary>
  Private Shared Sub WithSettingsDialog(ByVal Outlook As OutlookSession, ByVal Action As Action(Of frmOption))
    Dim Done As Boolean
    Using OutlookSession.WhenShown(Of frmOption)(Sub(Form)
                                                   Action(Form)
                                                   Done = True
                                                 End Sub)
      Outlook.RibbonButton("Settings").PerformClick()
    End Using
    Assert.True(Done)
  End Sub

  <Fact>
  Public Sub DialogShowsTheSavedChoicesAndOkSavesBothForTheNextStart()
    WriteSettings("[default]|CloseButton=1|CrossButton=0|")
    Using Outlook As New OutlookSession()
      WithSettingsDialog(Outlook, Sub(Form)
                                    Assert.True(Form.optMinimize0.Checked)
                                    Assert.True(Form.optQuit1.Checked)
                                    Form.optAsk0.Checked = True
                                    Form.optMinimize1.Checked = True
                                    Form.cmdOK.PerformClick()
                                  End Sub)
    End Using
    Using Outlook As New OutlookSession()
      Assert.Equal(Settings.ClickResult.Prompt, Settings.CloseButton)
      Assert.Equal(Settings.ClickResult.Minimize, Settings.CrossButton)
    End Using
  End Sub

  <Fact>
  Public Sub CancelAndTheTitleBarsCloseWriteNothing()
    WriteSettings("[default]|CloseButton=1|CrossButton=0|")
    Using Outlook As New OutlookSession()
      For Each Leave As Action(Of frmOption) In {Sub(Form As frmOption) Form.cmdCancel.PerformClick(), Sub(Form As frmOption) Form.Close()}
        WithSettingsDialog(Outlook, Sub(Form)
                                      Form.optAsk0.Checked = True
                                      Form.optAsk1.Checked = True
                                      Leave(Form)
                                    End Sub)
        Assert.Equal("[default]" & vbLf & "CloseButton=1" & vbLf & "CrossButton=0" & vbLf, IO.File.ReadAllText(OutlookSession.SettingsFile))
      Next
    End Using
  End Sub

  <Fact>
  Public Sub SettingsTheUserCannotWriteLeaveOnlyCancelEnabled()
    WriteSettings("[default]|CloseButton=1|")
    IO.File.SetAttributes(OutlookSession.SettingsFile, IO.FileAttributes.ReadOnly)
    Using Outlook As New OutlookSession()
      WithSettingsDialog(Outlook, Sub(Form)
                                    Assert.False(Form.gb0.Enabled)
                                    Assert.False(Form.gb1.Enabled)
                                    Assert.False(Form.cmdOK.Enabled)
                                    Assert.True(Form.cmdCancel.Enabled)
                                    Form.cmdCancel.PerformClick()
                                  End Sub)
    End Using
  End Sub

  <Fact>
  Public Sub ValuesOutOfRangeOrNoNumbersArePromptAndTheOtherValuesAreRead()
    WriteSettings("[default]|CloseButton=7|CrossButton=x|[common]|DebugMode=1|ShowExplorerCommandbar=0|NoCommandbar=1|")
    Using Outlook As New OutlookSession()
      Assert.Equal(Settings.ClickResult.Prompt, Settings.CloseButton)
      Assert.Equal(Settings.ClickResult.Prompt, Settings.CrossButton)
      Assert.True(Settings.DebugMode)
      Assert.False(Settings.ShowExplorerCommandbar)
      Assert.True(Settings.NoCommandbar)
    End Using
  End Sub
End Class
