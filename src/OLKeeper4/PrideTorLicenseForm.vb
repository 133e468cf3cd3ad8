' Shows a modal licence dialog whose message, licence label, version line and buttons follow the
' current licence state, and returns a support or quote mail if the user asked for help. Each
' public Display entry sets the form mode and builds a message from the localized resource table.
' It then calls Display, which clears the previous mail, re-verifies the licence, labels the
' controls and blocks in ShowDialog. The buttons run while the dialog is open: Buy opens the web
' shop, Install copies a licence file, and Help may fill _Mail according to the mode and closes
' the form. After ShowDialog returns, the entry hands back _Mail, which stays Nothing unless Help
' produced one.
Imports OLKeeper4.PrideTor
Imports OLKeeper4.PrideTor.ControlsTT
Imports OLKeeper4.PrideTor.Support
Imports OLKeeper4.PrideTorLicense

''' <summary>
''' Implements IControlResource through Formular, which returns the form itself, and GetResource,
''' the localized text table keyed by integer.
''' </summary>
Friend Class PrideTorLicenseForm
    Implements PrideTor.IControlResource

#Region "Declarations"
    ''' <summary>
    ''' Chooses what the Help button produces: Default builds a support request, UpdateTrial a quote
    ''' request, and NormalTrial no mail at all.
    ''' </summary>
    Private Enum FormularModeEnum
        FormModeDefault
        FormModeNormalTrial
        FormModeUpdateTrial
    End Enum
    ''' <summary>
    ''' Set by each public entry before Display runs, and read only by cmdHelp_Click while the
    ''' dialog is open.
    ''' </summary>
    Private _FormMode As FormularModeEnum
    ''' <summary>
    ''' Result handed back to callers. It is reset to Nothing at the start of every Display call and
    ''' set only by the Help handler, so closing the dialog any other way returns Nothing.
    ''' </summary>
    Private _Mail As SupportMail = Nothing
#End Region

#Region "Interface to Clients"
    ''' <summary>
    ''' Opens the licence manager with the buy/install hint (3000) and asks Display for the licensee
    ''' panel. Display still falls back to the message panel for demo or free-basic licences.
    ''' </summary>
    Friend Function DisplayLicenseManager() As SupportMail
        _FormMode = FormularModeEnum.FormModeDefault
        Dim MSG As String = GetResource(3000)
        Me.Display(MSG, True)
        Return _Mail
    End Function

    ''' <summary>
    ''' With showCloseOnly True the message stays empty and Display hides Buy, Install and Help,
    ''' leaving only Close. Otherwise it behaves like the parameterless overload.
    ''' </summary>
    Friend Function DisplayLicenseManager(showCloseOnly As Boolean) As SupportMail
        _FormMode = FormularModeEnum.FormModeDefault
        Dim MSG As String = ""
        If showCloseOnly = False Then
            MSG = GetResource(3000)
        End If
        Me.Display(MSG, True, showCloseOnly)
        Return _Mail
    End Function

    ''' <summary>
    ''' Announces a paid update trial. The period fills the {0} of resource 3001, so 30 gives "You
    ''' can test the update now for 30 days." UpdateTrial mode makes Help produce a quote request.
    ''' </summary>
    Friend Function DisplayUpdateTrial(ByVal TrialPeriod As Integer) As SupportMail
        _FormMode = FormularModeEnum.FormModeUpdateTrial
        Dim MSG As String = GetResource(3001)
        MSG = String.Format(MSG, TrialPeriod)
        Me.Display(MSG, False)
        Return _Mail
    End Function

    ''' <summary>
    ''' When a new licence is required, resource 3002 gets the licensed version in its "({0}.*)"
    ''' hint, so "3" yields "(3.*)". Otherwise 3003 is used unformatted and LicensedVersion is
    ''' ignored.
    ''' </summary>
    Friend Function DisplayUpdateTrialExpired(ByVal LicensedVersion As String, ByVal NewLicenseIsRequired As Boolean) As SupportMail
        _FormMode = FormularModeEnum.FormModeUpdateTrial
        Dim MSG As String = ""

        If NewLicenseIsRequired Then
            MSG = GetResource(3002)
            MSG = String.Format(MSG, LicensedVersion)
        Else
            MSG = GetResource(3003)
        End If
        Me.Display(MSG, False)
        Return _Mail
    End Function

    ''' <summary>
    ''' NormalTrial mode means the Help button closes the dialog without creating any mail, so this
    ''' entry always returns Nothing unless Display never ran.
    ''' </summary>
    Friend Function DisplayNormalTrialExpired() As SupportMail
        _FormMode = FormularModeEnum.FormModeNormalTrial
        Dim MSG As String = GetResource(3004)
        Me.Display(MSG, False)
        Return _Mail
    End Function

    ''' <summary>
    ''' Picks dedicated today/tomorrow texts for 0 and 1. Any other value, including a negative one,
    ''' goes through the formatted 3007 text, so 7 gives "The trial period expires in 7 days."
    ''' </summary>
    Friend Function DisplayNormalReminder(ByVal DaysRemaining As Integer) As SupportMail
        _FormMode = FormularModeEnum.FormModeDefault
        Dim MSG As String = ""
        Select Case DaysRemaining
            Case 0
                MSG = GetResource(3005)
            Case 1
                MSG = GetResource(3006)
            Case Else
                MSG = String.Format(GetResource(3007), DaysRemaining)
        End Select
        Me.Display(MSG, False)
        Return _Mail
    End Function

    ''' <summary>
    ''' Mirrors DisplayNormalReminder with the update texts 3008 to 3010, but runs in UpdateTrial
    ''' mode so Help yields a quote request.
    ''' </summary>
    Friend Function DisplayUpdateReminder(ByVal DaysRemaining As Integer) As SupportMail
        _FormMode = FormularModeEnum.FormModeUpdateTrial
        Dim MSG As String = ""
        Select Case DaysRemaining
            Case 0
                MSG = GetResource(3008)
            Case 1
                MSG = GetResource(3009)
            Case Else
                MSG = String.Format(GetResource(3010), DaysRemaining)
        End Select
        Me.Display(MSG, False)
        Return _Mail
    End Function

    ''' <summary>
    ''' Shows caller-supplied text. params is used as format arguments only when it is non-Nothing
    ''' and an array; otherwise msg is shown exactly as given, placeholders included.
    ''' </summary>
    Friend Function DisplayByApp(ByVal msg As String, Optional ByVal params As Object = Nothing) As SupportMail
        _FormMode = FormularModeEnum.FormModeDefault

        If Not params Is Nothing Then
            If IsArray(params) Then
                msg = String.Format(msg, params)
            End If
        End If

        Me.Display(msg)
        Return _Mail
    End Function

    ''' <summary>
    ''' Shared worker behind every public entry. The caller sets _FormMode first because the Help
    ''' handler reads it while this method is blocked in ShowDialog. Any exception here is shown in
    ''' a message box, leaving _Mail as Nothing.
    ''' </summary>
    Private Sub Display(ByVal msg As String, Optional ByVal DisplayLicenseInfo As Boolean = False, Optional ByVal showCloseOnly As Boolean = False)
        Try
            Dim app As LicenseItem
            Dim IsTrial As Boolean
            Dim Mode As String = ""
            Dim Days As Integer

            ' Clearing here means a mail from an earlier showing of this instance is never
            ' returned again.
            _Mail = Nothing
            Me.Tag = Nothing

            ' Licence state is refreshed before any of the License properties below are read.
            Call License.Verify(False, False, True)
            ' The branches are tested in order, so an expired demo wins over IsDemo. A running
            ' demo gets no tag here and instead receives its countdown text further down. A Cal of
            ' -1 uses resource 2001, and any other count is passed as the string argument for the
            ' {0} of 2002.
            If License.IsDemoExpired Then
                lblLicense.Tag = New ControlDescription(2014)
            ElseIf License.IsDemo Then
                IsTrial = True
            ElseIf License.Cal = -1 Then
                lblLicense.Tag = New ControlDescription(2001)
            ElseIf License.IsStateSet(License.LicenseStateEnum.lsFreeBasic, False) Then
                lblLicense.Tag = New ControlDescription(2013)
            Else
                lblLicense.Tag = New ControlDescription(2002, 0, {License.Cal.ToString})
            End If

            ' The second key in each ControlDescription is the matching hint text, for example
            ' 2004 for the Buy caption 2003. Close and the licensee label get a caption key only.
            cmdBuy.Tag = New ControlDescription(2003, 2004)
            cmdInstall.Tag = New ControlDescription(2006, 2007)
            cmdHelp.Tag = New ControlDescription(2009, 2010)
            cmdClose.Tag = New ControlDescription(2011)
            lblLicensee.Tag = New ControlDescription(2015)

            ' Runs only after all the tags above have been assigned, since it is handed the whole
            ' form that carries them. For trials, lblLicense.Text is written after this call.
            PrideTor.ControlsTT.LabelControls(Me, New ToolTip())

            If showCloseOnly Then
                cmdBuy.Visible = False
                cmdInstall.Visible = False
                cmdHelp.Visible = False
            End If

            ' Countdown example: 0 days inserts 2102 "today" into 2101, giving "** Trial Version,
            ' expires today **". 1 inserts "tomorrow" the same way, and 12 goes straight into 2100
            ' as "** Trial Version, expires in 12 days **".
            If IsTrial Then
                Days = License.DaysRemaining
                Select Case Days
                    Case 0
                        Mode = GetResource(2102)
                        Mode = String.Format(GetResource(2101), Mode)
                    Case 1
                        Mode = GetResource(2103)
                        Mode = String.Format(GetResource(2101), Mode)
                    Case Else
                        Mode = String.Format(GetResource(2100), Days)
                End Select
                lblLicense.Text = Mode
            End If
            Me.Text = ThisApp.DisplayNamePrideTor

            app = License.AppRunning
            Dim s() As String

            ' ReDim s(2) gives three slots, matching the three placeholders of the product-name
            ' format.
            ReDim s(2)
            s(0) = ThisApp.DisplayName
            s(1) = app.AppMajorMinorVersion
            s(2) = License.AppRunsAsVersionName
            lblProductName.Text = String.Format("{0} {1} {2}", s)
            ' The " [limited]" suffix (2012) is added only for a non-expired licence with limited
            ' features. Otherwise the array is cut to two slots for the two-placeholder format.
            If (License.IsDemoExpired = False) AndAlso (License.HasLimitedFeatures = True) Then
                s(0) = app.AppVersion
                s(1) = PrideTor.App.GetBitness
                s(2) = GetResource(2012)
                lblProductVersion.Text = String.Format("Version: {0} ({1}) {2}", s)
            Else
                Array.Resize(s, 2)
                s(0) = app.AppVersion
                s(1) = PrideTor.App.GetBitness
                lblProductVersion.Text = String.Format("Version: {0} ({1})", s)
            End If

            ' The licensee panel is withheld for demo and free-basic licences even when requested,
            ' so those cases show the message panel.
            If DisplayLicenseInfo = True Then
                If License.IsDemo = True Then
                    DisplayLicenseInfo = False
                ElseIf License.IsStateSet(License.LicenseStateEnum.lsFreeBasic, False) Then
                    DisplayLicenseInfo = False
                End If
            End If
            If DisplayLicenseInfo = True Then
                pnLicensee.Visible = True
                pnMsg.Visible = False
                txtLicensee.Text = License.Customer
            Else
                pnLicensee.Visible = False
                pnMsg.Visible = True
            End If
            ' The message is assigned even when its panel is hidden. ShowDialog then blocks until
            ' a button handler or the window closes the form.
            lblMsg.Text = msg
            Me.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Shared by the Buy button and img_Click.
    ''' </summary>
    Private Sub CallWebshop()
        Process.OpenWebsite(ThisApp.WebShop)
    End Sub

    ''' <summary>
    ''' The file dialog suggests the expected licence file name in lower case and filters on it. A
    ''' picked file is copied only if its name matches case-insensitively, and the copy overwrites
    ''' any existing file of that name in the common application data folder.
    ''' </summary>
    Private Sub InstallLicense()
        Dim LicenseFile As String = License.LicenseFileName.ToLower
        Dim SourceFile As PrideTor.File
        Dim TargetFile As String
        Dim FileName As String

        OpenFile.Filter = String.Format(GetResource(2016), LicenseFile)
        OpenFile.FileName = LicenseFile
        OpenFile.Multiselect = False
        OpenFile.Title = GetResource(2017)
        If OpenFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SourceFile = New PrideTor.File(OpenFile.FileName)
            FileName = SourceFile.Name
            If FileName.ToLower = LicenseFile Then
                TargetFile = PrideTor.Folder.GetFolderCommonAppData
                TargetFile &= FileName
                ' CopyTo signals success by returning a non-Nothing result. On failure nothing is
                ' reported here.
                If SourceFile.CopyTo(TargetFile, True) Is Nothing = False Then
                    MsgBox(GetResource(2019), MsgBoxStyle.Information)
                    Call License.Verify(False, False, True) 'update form title
                End If
            Else
                ' Wrong file name: nothing is copied, and the user is told the required name.
                MsgBox(String.Format(GetResource(2018), LicenseFile), MsgBoxStyle.Information)
            End If
        End If
    End Sub
#End Region

#Region "Control Events"
    ''' <summary>
    ''' Errors from opening the shop are logged and shown instead of leaving the click handler.
    ''' </summary>
    Private Sub cmdBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuy.Click
        Try
            Call CallWebshop()
        Catch ex As Exception
            Log.WriteErr(Err)
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Only this handler sets _Mail. Default mode builds a support request from licence and
    ''' customer info, NormalTrial builds nothing, and UpdateTrial builds a quote request that
    ''' includes the last licensed and running major.minor versions. The form closes in every mode,
    ''' so ShowDialog returns and the caller receives _Mail.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Dim support As New PrideTor.Support

            Select Case _FormMode
                Case FormularModeEnum.FormModeDefault
                    _Mail = support.CreateSupportRequest(License.GetLicenseInfo, License.GetCustomerInfo, "")
                Case FormularModeEnum.FormModeNormalTrial
                Case FormularModeEnum.FormModeUpdateTrial
                    _Mail = support.CreateQuoteRequest(License.GetLicenseInfo, License.GetCustomerInfo, License.AppLastLicensed.AppMajorMinorVersion, License.AppRunning.AppMajorMinorVersion, License.LicenseID, License.LicenseDate)
            End Select

            Me.Close()
        Catch ex As Exception
            Log.WriteErr(Err)
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Any failure while picking or copying the file is logged and shown, and the dialog stays
    ''' open.
    ''' </summary>
    Private Sub cmdInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstall.Click
        Try
            Call InstallLicense()
        Catch ex As Exception
            Log.WriteErr(Err)
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same web shop action as the Buy button, with the same logging on error.
    ''' </summary>
    Private Sub img_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Call CallWebshop()
        Catch ex As Exception
            Log.WriteErr(Err)
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
#End Region

#Region "Localisation"
    ''' <summary>
    ''' Returns the form itself for IControlResource.
    ''' </summary>
    Public ReadOnly Property Formular() As System.Windows.Forms.Form Implements PrideTor.IControlResource.Formular
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Adds Language.Offset to the tag to pick the language block. With offset 0, tag 2003 gives
    ''' "&amp;Kaufen"; with 10000 it becomes 12003 and gives "&amp;Buy". Tag 0 and any key not
    ''' listed return an empty string, so a missing text shows as blank instead of raising an error.
    ''' </summary>
    Public Function GetResource(ByVal Tag As Integer) As String Implements PrideTor.IControlResource.GetResource
        Dim mKey As Integer = 0
        Dim ptext As String = ""

        If Tag <> 0 Then
            mKey = Tag + Language.Offset
            Select Case mKey
                Case 2001
                    ptext = "Firmenlizenz"
                Case 2002
                    ptext = "Anzahl Lizenzen: {0}"
                Case 2003
                    ptext = "&Kaufen"
                Case 2004
                    ptext = "Klicken Sie hier, um die Website aufzurufen. Dort finden Sie Preise und weitere Infos."
                Case 2006
                    ptext = "&Installieren"
                Case 2007
                    ptext = "Klicken Sie hier, um eine vorhandene Lizenzdatei zu installieren."
                Case 2009
                    ptext = "&Hilfe"
                Case 2010
                    ptext = "Haben Sie noch Fragen? Klicken Sie hier, um eine Email zu erstellen."
                Case 2011
                    ptext = "&Schließen"
                Case 2012
                    ptext = " [eingeschränkt]"
                Case 2013
                    ptext = "Kostenlose Version für Privatanwender"
                Case 2014
                    ptext = "** Testzeit beendet **"
                Case 2015
                    ptext = "Diese Software ist lizenziert für:"
                Case 2016
                    ptext = "Lizenzdatei|{0}"
                Case 2017
                    ptext = "Lizenzdatei installieren"
                Case 2018
                    ptext = "Die Datei muss den Namen '{0}' haben."
                Case 2019
                    ' 2019 and 12019 join their two lines with a single newline, whereas the
                    ' 3000-range messages put a blank line between paragraphs.
                    ptext = "Die Lizenzdatei wurde installiert." & ControlChars.NewLine
                    ptext = ptext & "Die Änderung wird mit dem nächsten Start Outlooks wirksam."
                ' Keys 2100 to 2103 build the trial countdown in Display, where 2101 takes 2102 or
                ' 2103 as its {0}.
                Case 2100
                    ptext = "** Demo-Version, läuft in {0} Tagen ab **"
                Case 2101
                    ptext = "** Demo-Version, läuft {0} ab **"
                Case 2102
                    ptext = "heute"
                Case 2103
                    ptext = "morgen"
                ' Keys from 3000 up are the long dialog messages chosen by the public Display
                ' entries. Those containing {0} are formatted by the caller.
                Case 3000
                    ptext = "Über die 'Kaufen'-Schaltfläche können Sie Lizenzen erwerben." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Installieren'-Schaltfläche können Sie eine vorhandene Lizenzdatei installieren."
                Case 3001
                    ptext = "Es wurde ein kostenpflichtiges Update mit neuen Funktionen installiert." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Sie können das Update jetzt für {0} Tage testen."
                Case 3002
                    ptext = "Die Testzeit für das Update ist abgelaufen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Bitte aktualisieren Sie die Lizenzdatei, " & _
                        "oder deinstallieren Sie die aktuelle und installieren dann die alte Programmversion ({0}.*)."
                Case 3003
                    ptext = "Die Testzeit für das Update ist abgelaufen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Bitte aktualisieren Sie die Lizenzdatei, " & _
                        "wenn Sie die neuen Funktionen weiterhin nutzen möchten."
                Case 3004
                    ptext = "Die Testzeit ist abgelaufen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3005
                    ptext = "Die Testzeit endet heute." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3006
                    ptext = "Die Testzeit endet morgen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3007
                    ptext = "Die Testzeit endet in {0} Tagen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3008
                    ptext = "Die Testzeit für das Update endet heute." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3009
                    ptext = "Die Testzeit für das Update endet morgen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."
                Case 3010
                    ptext = "Die Testzeit für das Update endet in {0} Tagen." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Über die 'Kaufen'-Schaltfläche können Sie die Lizenz zur Freischaltung der Software erwerben."

                ''============USA================
                Case 12001
                    ' The English block repeats the German keys plus 10000. A key added to only
                    ' one block returns empty text in the other language.
                    ptext = "Site License"
                Case 12002
                    ptext = "Number of licenses: {0}"
                Case 12003
                    ptext = "&Buy"
                Case 12004
                    ptext = "Click to visit the website where you will find prices and more details."
                Case 12006
                    ptext = "&Install"
                Case 12007
                    ptext = "Click to install an existing license file."
                Case 12009
                    ptext = "&Help"
                Case 12010
                    ptext = "Do you have any question? Click to create an email."
                Case 12011
                    ptext = "&Close"
                Case 12012
                    ptext = " [limited]"
                Case 12013
                    ptext = "Free Version for Private Users"
                Case 12014
                    ptext = "** Trial Period Expired **"
                Case 12015
                    ptext = "This software is licensed for:"
                Case 12016
                    ptext = "License file|{0}"
                Case 12017
                    ptext = "Install license file"
                Case 12018
                    ptext = "The file must be named '{0}'"
                Case 12019
                    ptext = "The license file has been installed." & ControlChars.NewLine
                    ptext = ptext & "The change will take effect with the next startup of Outlook."
                Case 12100
                    ptext = "** Trial Version, expires in {0} days **"
                Case 12101
                    ptext = "** Trial Version, expires {0} **"
                Case 12102
                    ptext = "today"
                Case 12103
                    ptext = "tomorrow"
                Case 13000
                    ptext = "Click the 'Buy' button to order licenses." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Install' button to install an existing license file."
                Case 13001
                    ptext = "An update with costs has been installed." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "You can test the update now for {0} days."
                Case 13002
                    ptext = "The trial period for the update has expired." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Please renew the license, " & _
                        "or uninstall the current version and then reinstall the previous one ({0}.*)."
                Case 13003
                    ptext = "The trial period for the update has expired." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Please renew the license " & _
                        "if you want to keep the new features."
                Case 13004
                    ptext = "The trial period has expired." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13005
                    ptext = "The trial period expires today." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13006
                    ptext = "The trial period expires tomorrow." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13007
                    ptext = "The trial period expires in {0} days." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13008
                    ptext = "The trial period for the update expires today." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13009
                    ptext = "The trial period for the update expires tomorrow." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
                Case 13010
                    ptext = "The trial period for the update expires in {0} days." & _
                        ControlChars.NewLine & ControlChars.NewLine
                    ptext = ptext & "Click the 'Buy' button and get the license to unlock the software."
            End Select
        End If
        Return ptext
    End Function

#End Region

End Class
