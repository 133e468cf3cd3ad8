''' <summary>The trial licence and the licence manager, from the License button.</summary>
Public Class LicenseTests
  Implements IDisposable

  Public Sub New()
    OutlookSession.ClearMachine()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    OutlookSession.ClearMachine()
  End Sub

  ''' <summary>The licence manager's trial line; Action then acts on the dialog.</summary>
  Private Shared Function LicenseManager(ByVal Outlook As OutlookSession, Optional ByVal Action As Action(Of PrideTorLicenseForm) = Nothing) As String
    Dim Line As String = ""
    Using OutlookSession.WhenShown(Of PrideTorLicenseForm)(Sub(Form)
                                                             Line = Form.lblLicense.Text
                                                             If Action Is Nothing Then Form.Close() Else Action(Form)
                                                           End Sub)
      Outlook.RibbonButton("License").PerformClick()
    End Using
    Return Line
  End Function

  <Fact>
  Public Sub FirstStartBeginsTheTrialAndKeepsItsStartOverARestart()
    Using Outlook As New OutlookSession()
      Assert.Equal("** Demo-Version, läuft in 30 Tagen ab **", LicenseManager(Outlook))
      OutlookSession.MoveTrialStartBack(10)
    End Using
    Using Outlook As New OutlookSession()
      Assert.Equal("** Demo-Version, läuft in 20 Tagen ab **", LicenseManager(Outlook))
    End Using
  End Sub

  <Fact>
  Public Sub ReminderInTheTrialsLastDaysIsShownOnceADay()
    IO.Directory.CreateDirectory(OutlookSession.CommonFolder)
    IO.File.WriteAllText(OutlookSession.SettingsFile, "[default]" & vbLf & "CloseButton=0" & vbLf)
    Using Outlook As New OutlookSession()
      OutlookSession.MoveTrialStartBack(27)
    End Using
    For Each Expected As String In {"Die Testzeit endet in 3 Tagen.", Nothing}
      Using Outlook As New OutlookSession()
        Dim Reminder As String = Nothing
        Using OutlookSession.WhenShown(Of PrideTorLicenseForm)(Sub(Form)
                                                                 Reminder = Form.lblMsg.Text
                                                                 Form.Close()
                                                               End Sub)
          Outlook.Explorer.Window.FileClose.PerformClick()
        End Using
        Assert.True(Outlook.Host.HasEnded)
        If Expected Is Nothing Then Assert.Null(Reminder) Else Assert.StartsWith(Expected, Reminder)
      End Using
    Next
  End Sub
End Class
