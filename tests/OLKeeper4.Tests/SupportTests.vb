''' <summary>The support mail, the licence manager's Buy and Help, and the error log.</summary>
Public Class SupportTests
  Inherits FreshMachine

  Private Shared ReadOnly Property LogFile As String
    Get
      Return OLKeeper4.PrideTor.Log.Fullname.Replace("\"c, "/"c)
    End Get
  End Property

  <Theory>
  <InlineData(1031, "OLKeeper Support Anfrage")>
  <InlineData(1033, "OLKeeper Support Request")>
  Public Sub SupportMailCarriesTheSystemInfoAndTheErrorLog(ByVal Language As Integer, ByVal Subject As String)
    Using Outlook As New OutlookSession(Language:=Language)
      IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(LogFile))
      IO.File.WriteAllText(LogFile, "an earlier error")
      Outlook.RibbonButton("Support").PerformClick()
      Dim Mail As Microsoft.Office.Interop.Outlook.MailItem = OutlookSession.ShownMail()
      Assert.Equal(Subject, Mail.Subject)
      Assert.Equal("support@product-site.example", Mail.Recipients(1).Name)
      Assert.True(Mail.Recipients(1).Resolved)
      Assert.Equal("error.txt", Mail.Attachments(1).FileName)
      For Each Line As String In {"Windows User Name: ", "Outlook User Name: " & Environment.UserName, "OLKeeper Version: 4.0.0.0 (d;0)",
                                  "Outlook Version: 16.0", "Loaded stores: " & vbNewLine & "Default store: Personal Folders (Unicode PST file)",
                                  "Outlook Profile: Outlook", "Outlook Mode: User Online = True", "Exchange Version: 0.0.0.0",
                                  "UI Language ID: " & Language, "Error Log File Location: ", "Connected COM Addins: " & vbNewLine & "Addin für Microsoft Outlook"}
        Assert.Contains(Line, Mail.Body)
      Next
    End Using
  End Sub

  <Fact>
  Public Sub LicenseManagersHelpShowsTheSupportMail()
    Using Outlook As New OutlookSession()
      Using OutlookSession.WhenShown(Of PrideTorLicenseForm)(Sub(Form) Form.cmdHelp.PerformClick())
        Outlook.RibbonButton("License").PerformClick()
      End Using
      Assert.Equal("OLKeeper Support Anfrage", OutlookSession.ShownMail().Subject)
    End Using
  End Sub

  <Fact>
  Public Sub QuoteRequestWithoutALicenceDateIsShown()
    Using Outlook As New OutlookSession()
      Call New OLKeeper4.PrideTor.Support().CreateQuoteRequest("", "", "3.0", "4.0", "", Nothing).Display()
      Assert.Equal("OLKeeper Update Preisanfrage", OutlookSession.ShownMail().Subject)
      Assert.Contains("Update von Version 3.0 auf Version 4.0", OutlookSession.ShownMail().Body)
    End Using
  End Sub

  ''' <summary>
  ''' Puts a system URL opener on the PATH that writes the URL it is handed to the returned file.
  ''' </summary>
  Private Shared Function UrlOpener() As String
    Dim Bin As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    IO.Directory.CreateDirectory(Bin)
    IO.File.WriteAllText(Bin & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$@"" > " & Bin & "/opened" & vbLf)
    Shell("chmod +x " & Bin & "/xdg-open", AppWinStyle.Hide, True)
    Environment.SetEnvironmentVariable("PATH", Bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    Return Bin & "/opened"
  End Function

  <Fact>
  Public Sub LicenseManagersBuyOpensTheWebShop()
    Dim Opened As String = UrlOpener()
    Using Outlook As New OutlookSession()
      Using OutlookSession.WhenShown(Of PrideTorLicenseForm)(Sub(Form) Form.cmdBuy.PerformClick())
        Outlook.RibbonButton("License").PerformClick()
      End Using
      OutlookSession.PumpUntil(Function() IO.File.Exists(Opened))
      Assert.Equal("http://www.product-site.example/products/olkeeper", IO.File.ReadAllText(Opened).Trim())
    End Using
  End Sub

  <Fact>
  Public Sub AboutsLogoOpensTheWebShopWithoutAMessage()
    Dim Opened As String = UrlOpener()
    Dim Message As String = Nothing
    Using Outlook As New OutlookSession()
      Using MessageBox As IDisposable = OutlookSession.WhenShown(Of Form)(Sub(Box)
                                                                           Message = Box.Text
                                                                           Box.Close()
                                                                         End Sub, "MessageBoxForm"),
            About As IDisposable = OutlookSession.WhenShown(Of PrideTorAboutForm)(Sub(Form)
                                                                                   GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Form.img, New Object() {EventArgs.Empty})
                                                                                   Form.cmdClose.PerformClick()
                                                                                 End Sub)
        Outlook.RibbonButton("About").PerformClick()
      End Using
      OutlookSession.PumpUntil(Function() IO.File.Exists(Opened))
      Assert.Equal("http://www.product-site.example/products/olkeeper", IO.File.ReadAllText(Opened).Trim())
      Assert.Null(Message)
    End Using
  End Sub

  <Fact>
  Public Sub ErrorLogIsCutBackToItsMaximumSize()
    IO.Directory.CreateDirectory(OutlookSession.CommonFolder)
    IO.File.WriteAllText(OutlookSession.CommonFolder & "license.txt", "no licence")
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(LogFile))
    IO.File.WriteAllText(LogFile, New String("x"c, OLKeeper4.ThisApp.Log.MaxFileSize), Text.Encoding.Unicode)
    Using Outlook As New OutlookSession()
      Dim Log As String = IO.File.ReadAllText(LogFile)
      Assert.Equal(OLKeeper4.ThisApp.Log.MaxFileSize, Log.Length)
      Assert.Contains("Die Lizenzdatei kann leider nicht gelesen werden.", Log)
      Assert.StartsWith("x", Log)
      Dim Other As String = IO.Path.GetTempPath() & IO.Path.GetRandomFileName() & "/"
      OLKeeper4.PrideTor.Log.WriteMsg("to another log", True, Other, "other.txt")
      Assert.Contains("to another log", IO.File.ReadAllText(Other & "other.txt"))
    End Using
  End Sub
End Class
