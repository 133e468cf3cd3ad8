Imports Core = Microsoft.Office.Core

''' <summary>Outlook before 2010: the OLKeeper toolbar instead of the ribbon tab.</summary>
Public Class ToolbarTests
  Inherits FreshMachine

  Private Shared Function Bar(ByVal Outlook As OutlookSession) As Core.CommandBar
    Return Outlook.Explorer.CommandBars.Cast(Of Core.CommandBar).Single()
  End Function

  <Fact>
  Public Sub ToolbarHasTheFourButtonsDoingWhatTheRibbonsDo()
    Using Outlook As New OutlookSession(Version:="12.0")
      Assert.Empty(Outlook.Explorer.Window.Ribbon.Controls)
      Dim Buttons As ToolStripItem() = Bar(Outlook).Strip.Items.Cast(Of ToolStripItem).ToArray()
      Assert.Equal({"Einstellungen", "Info", "Lizenzverwaltung", "Support"}, Buttons.Select(Function(b) b.Text))
      Dim Shown As Boolean
      Using OutlookSession.WhenShown(Of PrideTorAboutForm)(Sub(Form)
                                                             Shown = True
                                                             Form.Close()
                                                           End Sub)
        Buttons(1).PerformClick()
      End Using
      Assert.True(Shown)
    End Using
  End Sub

  <Fact>
  Public Sub HidingTheToolbarWritesItToTheSettings()
    Using Outlook As New OutlookSession(Version:="12.0")
      Bar(Outlook).HideByUser()
      Assert.Contains("ShowExplorerCommandbar=0", IO.File.ReadAllText(OutlookSession.SettingsFile))
    End Using
    Using Outlook As New OutlookSession(Version:="12.0")
      Assert.False(Bar(Outlook).Visible)
    End Using
  End Sub

  <Fact>
  Public Sub ToolbarPositionIsKeptOverARestart()
    WriteSettings("[default]|CrossButton=0")
    Using Outlook As New OutlookSession(Version:="12.0")
      Bar(Outlook).Position = Core.MsoBarPosition.msoBarBottom
      Bar(Outlook).Left = 40
      Bar(Outlook).RowIndex = 2
      Outlook.Explorer.Window.Close()
      Assert.True(Outlook.Host.HasEnded)
    End Using
    Using Outlook As New OutlookSession(Version:="12.0")
      Assert.Equal(Core.MsoBarPosition.msoBarBottom, Bar(Outlook).Position)
      Assert.Equal(40, Bar(Outlook).Left)
      Assert.Equal(2, Bar(Outlook).RowIndex)
    End Using
  End Sub
End Class
