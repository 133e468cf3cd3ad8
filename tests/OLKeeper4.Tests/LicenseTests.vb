''' <summary>The trial licence and the licence manager, from the License button.</summary>
Public Class LicenseTests
  Inherits FreshMachine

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
    WriteSettings("[default]|CloseButton=0")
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

  ''' <summary>The licence manager's Install with that file; returns the message it shows.</summary>
  Private Shared Function Install(ByVal Outlook As OutlookSession, ByVal File As String) As String
    Dim Message As String = Nothing
    Using FileDialog As IDisposable = OutlookSession.WhenShown(Of Form)(Sub(Dialog)
                                              Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "license.txt").Text = File
                                              Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                            End Sub, "DialogForm"),
          MessageBox As IDisposable = OutlookSession.WhenShown(Of Form)(Sub(Box)
                                              Message = CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Box))
                                              Box.Close()
                                            End Sub, "MessageBoxForm")
      LicenseManager(Outlook, Sub(Form)
                                Form.BeginInvoke(New Action(Sub()
                                                              Form.cmdInstall.PerformClick()
                                                              Form.Close()
                                                            End Sub))
                              End Sub)
    End Using
    Return Message
  End Function

  Private Shared Function NewFile(ByVal Name As String, ByVal Content As String) As String
    Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    IO.Directory.CreateDirectory(Folder)
    IO.File.WriteAllText(IO.Path.Combine(Folder, Name), Content)
    Return IO.Path.Combine(Folder, Name)
  End Function

  <Fact>
  Public Sub InstallRefusesAFileNotNamedLicenseTxt()
    Using Outlook As New OutlookSession()
      Assert.Equal("Die Datei muss den Namen 'license.txt' haben.", Install(Outlook, NewFile("lizenz.txt", "v: 5, id: 1")))
      Assert.False(IO.File.Exists(OutlookSession.CommonFolder & "license.txt"))
    End Using
  End Sub

  <Fact>
  Public Sub UnreadableLicenseIsInstalledReportedAtTheNextVerifyAndTheTrialStays()
    Using Outlook As New OutlookSession()
      Assert.StartsWith("Die Lizenzdatei wurde installiert.", Install(Outlook, NewFile("license.txt", "no licence")))
      Assert.Equal("no licence", IO.File.ReadAllText(OutlookSession.CommonFolder & "license.txt"))
      Assert.Contains("Die Lizenzdatei kann leider nicht gelesen werden.", IO.File.ReadAllText(OLKeeper4.PrideTor.Log.Fullname.Replace("\"c, "/"c)))
      Assert.Equal("** Demo-Version, läuft in 30 Tagen ab **", LicenseManager(Outlook))
    End Using
  End Sub
End Class
