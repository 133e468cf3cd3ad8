Imports Ol = Microsoft.Office.Interop.Outlook

Public Class StartTests
  Inherits FreshMachine

  Private Shared Function Labels(ByVal Outlook As OutlookSession) As String()
    Return Outlook.Explorer.Window.Ribbon.Controls.OfType(Of Button).Select(Function(b) b.Text).ToArray()
  End Function

  <Fact>
  Public Sub RibbonTabIsGermanWithLanguage1031()
    Using Outlook As New OutlookSession(Language:=1031)
      Assert.Equal({"Einstellungen", "Info", "Lizenzverwaltung", "Support"}, Labels(Outlook))
    End Using
  End Sub

  <Fact>
  Public Sub RibbonTabIsEnglishWithLanguage1033()
    Using Outlook As New OutlookSession(Language:=1033)
      Assert.Equal({"Settings", "About", "License Management", "Support"}, Labels(Outlook))
    End Using
  End Sub

  <Fact>
  Public Sub NoCommandbarHidesTheTabButKeepsTheCloseCommand()
    WriteSettings("[default]|CloseButton=1|[common]|NoCommandbar=1")
    Using Outlook As New OutlookSession()
      Assert.Empty(Labels(Outlook))
      Outlook.Explorer.Window.FileClose.PerformClick()
      Assert.Equal(Ol.OlWindowState.olMinimized, Outlook.Explorer.WindowState)
      Assert.False(Outlook.Host.HasEnded)
    End Using
  End Sub

  <Fact>
  Public Sub AboutShowsProductVersionBitnessAndEula()
    Using Outlook As New OutlookSession()
      Dim Product As String = "", Eula As String = ""
      Using OutlookSession.WhenShown(Of PrideTorAboutForm)(Sub(Form)
                                                             Product = Form.lblProductName.Text
                                                             Eula = Form.txtEula.Text
                                                             Form.cmdClose.PerformClick()
                                                           End Sub)
        Outlook.RibbonButton("About").PerformClick()
      End Using
      Assert.Equal("OLKeeper (4.0.0.0) 64-bit", Product)
      Assert.Contains("Lizenzvertrag", Eula)
    End Using
  End Sub
End Class
