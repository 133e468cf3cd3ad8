Option Explicit On 

Imports System
Imports Microsoft.VisualBasic

Friend Class PrideTorLicense
#Region "LicenseExt (Class)"

    Friend Class LicenseExt
        Private m_Mask As String
        Private m_ProjectID As String
        Private m_ProductID As String

        Private m_AppPublished As Date
        Private m_MaxDays As Integer
        Private m_ReminderDays As Integer
        Private m_UpdadeDays As Integer
        Private m_HiddenMsgSubject As String
        Private m_FreeBasicForPrivateUsers As Boolean
        Private m_DefaultMajorVersion As Integer
        Private m_DemoAccessAllowed As Integer
        Private m_DemoLicenseVersionAllowed As License.LicenseStateEnum
        Private m_Features As Collection

        Enum FeaturesEnum As Integer
            feBasic = 1
        End Enum

        ''' <summary>
        ''' The product's licence values: a 30-day trial and a 30-day update trial, a reminder in
        ''' the trial's last 5 days, and the one feature feBasic of major version 4.
        ''' </summary>
        Friend Sub New()
            Me.m_Mask = "Ea7Fm4lQoghtf0BGsREs7mCJ7aHd7GUYjBVnyRLl3nPvaCn13t5rQ9UhqBrqmXqr"
            Me.m_ProjectID = ThisApp.ProjectId
            Me.m_ProductID = "WPS8XkYPPegLDOW7sawnveqNoJeSUJZK"
            Me.m_AppPublished = New Date(2026, 12, 1)
            Me.m_MaxDays = 30
            Me.m_UpdadeDays = 30
            Me.m_ReminderDays = 5
            Me.m_HiddenMsgSubject = "PrideTor " & Me.m_ProjectID
            Me.m_FreeBasicForPrivateUsers = False
            Me.m_DefaultMajorVersion = 4
            Me.m_DemoAccessAllowed = 1
            Me.m_Features = New Collection
            Me.AddFeature(FeaturesEnum.feBasic, 4, True, License.LicenseStateEnum.lsBasic)
        End Sub
        Friend Function GetFeatureName(ByVal Index As FeaturesEnum) As String
            Select Case Index
                Case FeaturesEnum.feBasic : Return "basic"
            End Select
            Return ""
        End Function

        Friend Function IsValid(ByVal ID As String) As Boolean
            ID = ID.ToUpper
            Select Case ID
                Case "0A184939-876D-4AF9-95D1-10D13D34F500" : Return False
            End Select
            Return True
        End Function

        Private Function GetResource(ByVal Tag As Integer) As String
            Dim Index As Integer = 0,
                ResStr As String = ""
            If Tag Then
                Index = Tag + PrideTor.Language.Offset
                Select Case Index
                    Case 2000
                        ResStr = ControlChars.NewLine
                        ResStr &= ""
                    Case 2000 + 10000
                        ResStr = ControlChars.NewLine
                        ResStr &= ""
                End Select
            End If
            Return ResStr
        End Function

        Private m_CheckFreeBasicHasFeatures As Boolean
        Private m_CheckLicenseIsRequired As Boolean

        Private m_ProductVersionHasFeature As Boolean
        Private m_FeatureVersionToHigh As Boolean
        Private m_CheckDemoLicenseVersionAllowed As Boolean
        Private Sub AddFeature(ByVal Index As FeaturesEnum, ByVal MajorVersion As Integer, ByVal UpdateRequired As Boolean, ByVal RequiredProductVersion As License.LicenseStateEnum)
            If RequiredProductVersion > Me.m_DemoLicenseVersionAllowed Then Me.m_DemoLicenseVersionAllowed = RequiredProductVersion
            Try
                Dim Name As String = Me.GetFeatureName(Index),
                    Feature As New LicenseFeature(Name, Index,
                                                  MajorVersion, UpdateRequired, RequiredProductVersion)
                Me.m_Features.Add(Feature, Name)

                If PrideTor.App.InIDE Then
                    Select Case MajorVersion
                        Case Is > My.Application.Info.Version.Major
                            Me.m_FeatureVersionToHigh = True
                        Case My.Application.Info.Version.Major
                            Me.m_ProductVersionHasFeature = True
                    End Select

                    If Me.m_FreeBasicForPrivateUsers Then
                        If RequiredProductVersion = License.LicenseStateEnum.lsBasic Then
                            Me.m_CheckFreeBasicHasFeatures = True
                        End If
                    ElseIf UpdateRequired Then
                        Me.m_CheckLicenseIsRequired = True
                    End If
                    If Not (Me.m_DemoLicenseVersionAllowed = License.LicenseStateEnum.lsBasic Or
                            Me.m_DemoLicenseVersionAllowed = License.LicenseStateEnum.lsProfessional Or
                            Me.m_DemoLicenseVersionAllowed = License.LicenseStateEnum.lsEnterprise) Then
                        Me.m_CheckDemoLicenseVersionAllowed = True
                    End If
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
                If PrideTor.App.InIDE Then MsgBox(Err.Description, MsgBoxStyle.Information)
            End Try
        End Sub
        Friend ReadOnly Property RequiredProductVersion As Integer
            Get
                Dim Feature As LicenseFeature
                Try
                    For I As Integer = Me.m_Features.Count To 1 Step -1
                        Feature = Me.m_Features(I)
                        If Feature.UpdateRequired Then
                            Return Feature.MajorVersion
                        End If
                    Next
                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                    Return -1
                End Try
            End Get
        End Property

        Friend ReadOnly Property AppPublished As Date
            Get
                Return Me.m_AppPublished
            End Get
        End Property

        Friend ReadOnly Property FeaturesCount As Integer
            Get
                Return Me.m_Features.Count
            End Get
        End Property
        Friend Default ReadOnly Property FeaturesItem(ByVal Index As Integer) As LicenseFeature
            Get
                If Me.m_Features.Count >= Index Then
                    Return Me.m_Features(Index)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Friend Default ReadOnly Property FeaturesItem(ByVal Key As String) As LicenseFeature
            Get
                If Me.m_Features.Contains(Key) Then
                    Return Me.m_Features(Key)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Friend ReadOnly Property FreeBasicForPrivateUsers As Boolean
            Get
                Return Me.m_FreeBasicForPrivateUsers
            End Get
        End Property

        Friend ReadOnly Property MaxDays As Integer
            Get
                Return Me.m_MaxDays
            End Get
        End Property

        Friend ReadOnly Property UpdadeDays As Integer
            Get
                Return Me.m_UpdadeDays
            End Get
        End Property

        Friend ReadOnly Property ReminderDays As Integer
            Get
                Return Me.m_ReminderDays
            End Get
        End Property

        Friend ReadOnly Property DefaultMajorVersion As Integer
            Get
                Return Me.m_DefaultMajorVersion
            End Get
        End Property


        Friend ReadOnly Property DemoAccessAllowed As Integer
            Get
                Return Me.m_DemoAccessAllowed
            End Get
        End Property

        Friend ReadOnly Property DemoLicenseVersionAllowed As License.LicenseStateEnum
            Get
                Return Me.m_DemoLicenseVersionAllowed
            End Get
        End Property

        Friend ReadOnly Property HiddenMsgSubject As String
            Get
                Return Me.m_HiddenMsgSubject
            End Get
        End Property

        Friend ReadOnly Property ProjectID As String
            Get
                Return Me.m_ProjectID
            End Get
        End Property
        Friend ReadOnly Property ProductID As String
            Get
                Return Me.m_ProductID
            End Get
        End Property

        Friend ReadOnly Property Mask As String
            Get
                Return Me.m_Mask
            End Get
        End Property
    End Class
#End Region

#Region "License (Class)"
    Friend Class License
        Private Const FILE_NAME_NEW As String = "license.txt"
        Private Shared m_UpdateTrialIsRunning As Boolean

        Enum LicenseStateEnum As Integer
            lsNone = 0
            lsLicenseFound = 1
            lsNormalDemo = 2
            lsUpdateDemo = 2 ^ 2
            lsDemoExpired = 2 ^ 3
            lsBasic = 2 ^ 6
            lsProfessional = 2 ^ 7
            lsEnterprise = 2 ^ 8
            lsLocked = 2 ^ 9
            lsFreeBasic = 2 ^ 10
        End Enum
        Private Shared _License As License = Nothing

        Private Shared RunTest As Boolean = False
        Private Shared m_File As String = ""
        Private Shared m_LicenseExt As LicenseExt = Nothing
        Private Shared m_AppRunning As LicenseItem = Nothing
        Private Shared m_AppFirstInstalled As LicenseItem = Nothing
        Private Shared m_AppLastLicensed As LicenseItem = Nothing
        Private Shared m_AppLastInstalled As LicenseItem = Nothing
        Private Shared m_LastCheckForTrial As Date? = Nothing

        Private Shared m_CheckedForVersion As Boolean = False
        Private Shared m_DaysRemaining As Integer = 0
        Private Shared m_LicenseState As LicenseStateEnum = LicenseStateEnum.lsDemoExpired
        Private Shared m_NewUpdateTrial As Boolean = False
        Private Shared m_Cal As Integer = 0
        Private Shared m_ProductName As String = ""
        Private Shared m_LicenseID As String = ""
        Private Shared m_LicenseVersionName As String = ""
        Private Shared m_Customer As String = ""
        Private Shared m_EMail As String = ""
        Private Shared m_LicenseDate As Date? = Nothing
        Private Shared m_LicensedMajorVersion As Integer = 0
        Private Shared m_NeverDue As Boolean = False
        Private Shared m_MailboxItemCreated As Boolean = False
        Private Shared m_FirstSetup As Boolean = False
        Private Shared m_DoNotLogDemoError As Boolean = False
        Private Shared m_Version As Integer = 0
        Private Shared m_LastReminderDate As Date? = Nothing
        Private Shared m_LastDemoDlgDate As Date? = Nothing

        Friend Shared Sub Verify(ByVal DisplayDemo As Boolean,
                                 ByVal DisplayReminder As Boolean,
                                 ByVal IgnoreError As Boolean)
            Dim VerNr As Integer = 0
            Dim WriteVerUpdate As Boolean = False
            Dim VerMsg As String
            Dim NewLicense As Boolean = False
            Dim CheckDemoPeriod As Boolean = False
            Dim SavedLicenseID As Boolean = False
            Dim IsDowngrade As Boolean = False
            Dim TrialPeriod As Integer = 0
            Dim RequiredHauptversion As Integer = 0
            Dim VerifyAllowed As Boolean = False
            Dim DisplayError As Boolean = False
            Dim RequiredUpdate As Boolean = False
            Dim ExpiryDate As Date
            Dim Mail As Redemption.RDOMail = Nothing
            Dim SavedLicenseState As License.LicenseStateEnum

            VerMsg = ""
            Try
                Dim ReadErrMsg As String
                VerMsg = LicenseID

                ResetLicenseState()
                ReadErrMsg = ""
                Try
                    ReadFile()
                Catch ex As LicenseReader.CannotAccessFileException
                Catch ex As LicenseReader.InvalidHashException
                    ReadErrMsg = Err.Description
                Catch ex As LicenseReader.InvalidLicenseException
                    ReadErrMsg = Err.Description
                Catch ex As LicenseReader.InvalidVersionException
                    ReadErrMsg = Err.Description
                Catch ex As Exception
                    Throw
                End Try
                If ReadErrMsg.Length > 0 Then
                    If Not (m_DoNotLogDemoError) Then PrideTor.Log.WriteMsg(ReadErrMsg)
                    If Not (IgnoreError) Then MsgBox(ReadErrMsg, MsgBoxStyle.Exclamation)
                End If

                'Prüfen, ob sich die LicenseID geändert hat
                SavedLicenseID = VerMsg.ToLower = LicenseID.ToLower

                'Attribute sichern
                SavedLicenseState = m_LicenseState

                'Prüfen, ob der Test heute schon gelaufen ist
                VerifyAllowed = AlreadyCheckedForExpiredTrial

                'Prüfen, ob die Versionsinformationen neu gelesen werden müssen
                If Not (SavedLicenseID) Then
                    NewLicense = True
                ElseIf Not (VerifyAllowed) AndAlso IsDemo Then
                    NewLicense = True
                ElseIf Not (VerifyAllowed) AndAlso (m_UpdateTrialIsRunning) Then
                    NewLicense = True
                ElseIf Not m_CheckedForVersion Then
                    NewLicense = True
                End If

                If NewLicense Then
                    If RunTest Then DebugControl("DoVersionCheck")
                    Mail = GetHiddenMessage()
                    If m_MailboxItemCreated Then WriteVerUpdate = True
                    ReadVersionInfo(Mail, WriteVerUpdate)
                    If Not IsStateSet(LicenseStateEnum.lsLicenseFound) AndAlso
                       Not (FirstSetup) AndAlso
                       AppLastLicensed.AppMajorVersion Then
                        If RunTest Then DebugControl("App war lizenziert. Lizenz nicht mehr vorhanden.")
                        AppLastLicensed.Clear()
                        WriteVerUpdate = True
                    End If

                    If FirstSetup Then
                        If RunTest Then DebugControl("FirstSetup")
                        AppFirstInstalled.CopyFrom(AppRunning)
                        AppLastInstalled.CopyFrom(AppRunning)
                        WriteVerUpdate = True
                        If IsStateSet(LicenseStateEnum.lsLicenseFound) Then
                            If RunTest Then DebugControl("Lizenz vorhanden")
                            If LicensedMajorVersion >= AppRunning.AppMajorVersion Then
                                If RunTest Then DebugControl("Lizenzversion größer oder gleich AppVersion")
                                AppLastLicensed.CopyFrom(AppRunning)
                            Else
                                If RunTest Then DebugControl("Lizenzversion kleiner als AppVersion")
                                AppLastLicensed.CopyFrom(AppRunning)
                                AppLastLicensed.AppVersion = LicensedMajorVersion & ".0.0"
                            End If
                        End If

                    Else
                        'Die Versionsabfrage dient auch dazu, festzustellen, wann die App zum ersten mal installiert wurde.
                        If AppRunning.IsEqual(AppLastInstalled) = LicenseItem.AppVersionCompare.VersionIsNewer Then
                            'AppRunning ist neuer als LastInstalled
                            If RunTest Then DebugControl("AppRunning ist neuer als LastInstalled")
                            If IsDemo AndAlso
                                AppLastInstalled.AppMajorVersion < AppRunning.AppMajorVersion Then
                                If RunTest Then DebugControl("Ist Demo. Neue Hauptversion")
                                AppFirstInstalled.CopyFrom(AppRunning)
                            End If
                            AppLastInstalled.CopyFrom(AppRunning)
                            WriteVerUpdate = True
                        End If
                    End If
                    m_CheckedForVersion = True
                End If

                If IsLicenseLocked Then
                    If RunTest Then DebugControl("Lizenz gesperrt")
                    Err.Raise(2000 + 125, , GetResource(2000 + 125))
                End If

                'Offene Tage bei Demo 
                If IsDemo Then
                    If RunTest Then DebugControl("Ist Demo")
                    TrialPeriod = LicenseExt.MaxDays
                End If

                If Not (IsDemo) Then
                    If RunTest Then DebugControl("Keine normale Demo")
                    If Not (NeverDue) Then
                        If RunTest Then DebugControl("NeverDue ist false")
                        ExpiryDate = LicenseDate.AddMonths(12)
                        RequiredUpdate = PrideTor.DateTime.GetDateDiff("d", ExpiryDate, CType(AppRunning.AppPublished, Date)) > 0
                    Else
                        If RunTest Then DebugControl("NeverDue ist true. Alle Updates sind immer erlaubt.")
                        RequiredUpdate = False
                    End If
                    'RequiredUpdate:
                    '  Die Update-Garantie ist abgelaufen. Eine neue Hauptversion erfordert ein Update der Lizenz.
                    Select Case RequiredUpdate
                        Case False
                            If AppRunning.IsEqual(AppLastLicensed) = LicenseItem.AppVersionCompare.VersionIsNewer Then
                                If RunTest Then DebugControl("Update installiert. Das Update ist durch die Garantie gedeckt.")
                                AppLastLicensed.CopyFrom(AppRunning)
                                WriteVerUpdate = True
                            End If
                        Case True
                            'Prüfen, ob Version grösser ist als die, welche gekauft wurde
                            If RunTest Then DebugControl("Die Update-Garantie ist abgelaufen.")
                            VerNr = AppLastLicensed.AppMajorVersion
                            If VerNr = 0 Then
                                VerNr = LicensedMajorVersion
                            End If
                            If AppRunning.AppMajorVersion > VerNr Then
                                If RunTest Then DebugControl("Neue Major-Version installiert. Garantie abgelaufen.")
                                SetStateUpdateDemo()
                                m_UpdateTrialIsRunning = True
                                TrialPeriod = LicenseExt.UpdadeDays
                                If AppRunning.AppMajorVersion > AppFirstInstalled.AppMajorVersion Then
                                    If RunTest Then DebugControl("Beginn einer neuen Update-Demo. AppMajor ist größer als FirstInstalledMajor.")
                                    AppFirstInstalled.CopyFrom(AppRunning)
                                    WriteVerUpdate = True
                                    m_NewUpdateTrial = True
                                ElseIf m_FirstSetup AndAlso m_MailboxItemCreated Then
                                    If RunTest Then DebugControl("Beginn einer neuen Update-Demo. Alte Lizenzinfo konnte nicht gelesen werden.")
                                    m_NewUpdateTrial = True
                                Else
                                    If RunTest Then DebugControl("Update Demo läuft bereits.")
                                    m_NewUpdateTrial = False
                                End If
                            Else
                                If AppRunning.IsEqual(AppLastLicensed) = LicenseItem.AppVersionCompare.VersionIsNewer Then
                                    If RunTest Then DebugControl("Update erlaubt. Es wurde eines mit gleicher Major-Version installiert.")
                                    'Ein Update mit der gleichen Versionsnummer wie die gekaufte Version wird installiert.
                                    AppLastLicensed.CopyFrom(AppRunning)
                                    WriteVerUpdate = True
                                End If
                            End If
                    End Select
                End If

                'Prüfen, ob die normale oder Updatedemo abgelaufen ist.
                'Test-Dialog anzeigen, wenn nötig
                If IsDemo Then
                    If RunTest Then DebugControl("Normale oder Update-Demo. Prüfung auf Ablauf der Demo.")
                    If Not (IsStateSet(LicenseStateEnum.lsLicenseFound)) Then
                        If LicenseExt.FreeBasicForPrivateUsers Then
                            DisplayDemo = False
                        End If
                    End If
                    RequiredHauptversion = LicenseExt.RequiredProductVersion
                    If RequiredHauptversion = -1 Then
                        IsDowngrade = True
                    Else
                        IsDowngrade = AppLastLicensed.AppMajorVersion < RequiredHauptversion
                    End If
                    If IsStateSet(LicenseStateEnum.lsUpdateDemo) AndAlso Not (IsDowngrade) Then
                        DisplayDemo = False
                    End If
                    DisplayError = DisplayDemo AndAlso Not (IgnoreError)
                    CheckTrialPeriod(TrialPeriod, DisplayDemo, DisplayReminder, DisplayError, IsDowngrade, SavedLicenseState)
                Else
                    If RunTest Then DebugControl("Keine Prüfung auf Ablauf der Demo.")
                End If
                If Not (IsStateSet(LicenseStateEnum.lsLicenseFound)) Then
                    CheckDemoPeriod = False
                    If CheckDemoPeriod <> IsDemoExpired Then
                        If CheckDemoPeriod = IsStateSet(LicenseStateEnum.lsNormalDemo) Then
                            '1. Demo normal aktiv 
                        ElseIf CheckDemoPeriod = LicenseExt.FreeBasicForPrivateUsers Then
                            '2. Kostenlose Private-Version aktiv
                        Else
                            If RunTest Then DebugControl("App läuft als kostenlose Privatversion weiter.")
                            SetStatePrivate()
                        End If
                    End If
                End If
            Catch ex As Exception
                If Not (m_DoNotLogDemoError) Then PrideTor.Log.WriteErr(Err)
                SetStateNormalDemo()
                StateAdd(License.LicenseStateEnum.lsDemoExpired)
                If Not (IgnoreError) Then MsgBox(Err.Description, MsgBoxStyle.Exclamation)
            Finally
                If WriteVerUpdate Then
                    WriteVersionInfo(Mail, False)
                End If
            End Try
        End Sub
        Private Shared Sub DebugControl(ByVal msg As String)
        End Sub

        Friend Shared Function FeatureStatus(ByVal Index As Integer, 
                                             Optional ByRef DataArray As Object = Nothing, 
                                             Optional ByVal DoVerify As Boolean = False) As Integer
            Dim Feature As LicenseFeature
            Dim FeatureName As String
            Dim MajorVersion As Integer
            Dim ProductVersion As LicenseStateEnum

            Try
                'Lizenzart Prüfen
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                If Not (m_CheckedForVersion) Then Err.Raise(5)

                'Datentypen prüfen
                If Not (IsNothing(DataArray)) Then If Not (IsArray(DataArray)) Then Err.Raise(5)

                'Kontrollieren, ob Feature verfügbar ist.
                FeatureName = m_LicenseExt.GetFeatureName(Index)
                Feature = m_LicenseExt.FeaturesItem(FeatureName)
                If Feature Is Nothing Then Err.Raise(5)

                'Versionsinformationen einholen
                MajorVersion = Feature.MajorVersion
                ProductVersion = Feature.ProductVersion

                'Verfügbarkeit bestimmen
                If AppLastLicensed.AppMajorVersion >= MajorVersion Then
                    'Feature verfügbar
                    FeatureStatus = 1
                ElseIf IsStateSet(LicenseStateEnum.lsFreeBasic) Then
                    'Hauptversion ist die kostenlose Basic-Version
                    FeatureStatus = 1
                ElseIf IsDemo AndAlso Not (IsDemoExpiredOrLocked) Then
                    'Test-Version ist aktiv
                    FeatureStatus = 0
                Else
                    'Feature momentan nicht verfügbar
                    FeatureStatus = -1
                End If

                If FeatureStatus = 1 Then
                    'Prüfen, ob auch die Produktversion stimmt.
                    Select Case ProductVersion
                        Case LicenseStateEnum.lsBasic
                            Select Case True
                                Case IsStateSet(LicenseStateEnum.lsBasic) : 'OK
                                Case IsStateSet(LicenseStateEnum.lsProfessional) : 'OK
                                Case IsStateSet(LicenseStateEnum.lsEnterprise) : 'OK
                                Case Else : FeatureStatus = -1
                            End Select
                        Case LicenseStateEnum.lsProfessional
                            Select Case True
                                Case IsStateSet(LicenseStateEnum.lsProfessional) : 'OK
                                Case IsStateSet(LicenseStateEnum.lsEnterprise) : 'OK
                                Case Else : FeatureStatus = -1
                            End Select
                        Case LicenseStateEnum.lsEnterprise
                            Select Case True
                                Case IsStateSet(LicenseStateEnum.lsEnterprise) : 'OK
                                Case Else : FeatureStatus = -1
                            End Select
                    End Select
                End If

            Catch ex As Exception
                FeatureStatus = -1
                Throw
            End Try
        End Function
        Friend Shared Sub Init()
            m_LicenseExt = New LicenseExt()

            m_AppRunning = New LicenseItem
            m_AppRunning.AppFirstRun = Now
            m_AppRunning.AppPublished = LicenseExt.AppPublished
            m_AppRunning.AppVersion = PrideTor.App.GetVersion(True, True)

            m_AppFirstInstalled = New LicenseItem
            m_AppLastLicensed = New LicenseItem
            m_AppLastInstalled = New LicenseItem
            m_Version = 4
            ResetLicenseState()
        End Sub

        Friend Shared ReadOnly Property TestIsRunning As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseExt As LicenseExt
            Get
                Return m_LicenseExt
            End Get
        End Property

        Friend Shared ReadOnly Property AppRunning() As LicenseItem
            Get
                Return m_AppRunning
            End Get
        End Property
        Friend Shared ReadOnly Property AppFirstInstalled() As LicenseItem
            Get
                Return m_AppFirstInstalled
            End Get
        End Property
        Friend Shared ReadOnly Property AppLastLicensed() As LicenseItem
            Get
                Return m_AppLastLicensed
            End Get
        End Property
        Friend Shared ReadOnly Property AppLastInstalled() As LicenseItem
            Get
                Return m_AppLastInstalled
            End Get
        End Property
        Friend Shared ReadOnly Property Cal As Integer
            Get
                Return m_Cal
            End Get
        End Property
        Friend Shared ReadOnly Property AccessAllowed As Integer
            Get
                Try
                    If IsStateSet(LicenseStateEnum.lsNormalDemo) Then
                        AccessAllowed = m_LicenseExt.DemoAccessAllowed
                    ElseIf IsStateSet(LicenseStateEnum.lsUpdateDemo) Then
                        Select Case Cal
                            Case -1, Is > m_LicenseExt.DemoAccessAllowed
                                AccessAllowed = Cal
                            Case Else
                                AccessAllowed = m_LicenseExt.DemoAccessAllowed
                        End Select
                    Else
                        AccessAllowed = Cal
                    End If
                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                    Return 0
                End Try
            End Get
        End Property

        Friend Shared ReadOnly Property DaysRemaining() As Integer
            Get
                Return m_DaysRemaining
            End Get
        End Property

        Friend Shared ReadOnly Property IsDemoStillExpiredOrLocked(Optional ByVal DisplayDemo As Boolean = True,
                                                                   Optional ByVal DisplayDemoOnceADay As Boolean = False,
                                                                   Optional ByVal DisplayVerifyError As Boolean = True) As Boolean
            Get
                Try
                    If IsDemo OrElse IsLicenseLocked Then
                        If DisplayDemo AndAlso DisplayDemoOnceADay AndAlso DemoDlgDisplayedToday() Then
                            DisplayDemo = False
                        End If
                        Verify(DisplayDemo, True, Not (DisplayVerifyError))
                    End If
                    Return IsDemoExpiredOrLocked
                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                    Return True
                End Try
            End Get
        End Property

        Friend Shared ReadOnly Property IsDemoExpiredOrLocked(Optional ByVal DoVerify As Boolean = False, Optional ByVal EnsureVerifyOnce As Boolean = False) As Boolean
            Get
                If Not (DoVerify) AndAlso EnsureVerifyOnce Then DoVerify = Not (AlreadyCheckedForExpiredTrial)

                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Select Case True
                    Case IsStateSet(LicenseStateEnum.lsDemoExpired) : Return True
                    Case IsStateSet(LicenseStateEnum.lsLocked) : Return True
                End Select
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property IsDemoExpired(Optional ByVal DoVerify As Boolean = False, Optional ByVal EnsureVerifyOnce As Boolean = False) As Boolean
            Get
                If Not (DoVerify) AndAlso EnsureVerifyOnce Then DoVerify = Not (AlreadyCheckedForExpiredTrial)

                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Return IsStateSet(LicenseStateEnum.lsDemoExpired)
            End Get
        End Property

        Friend Shared ReadOnly Property IsLicenseLocked(Optional ByVal DoVerify As Boolean = False) As Boolean
            Get
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Return IsStateSet(LicenseStateEnum.lsLocked)
            End Get
        End Property

        Friend Shared ReadOnly Property HasLimitedFeatures As Boolean
            Get
                Dim Feature As LicenseFeature, AppCurVer As Integer
                HasLimitedFeatures = False
                Try
                    If Not (IsDemo) Then
                        AppCurVer = AppRunsAsVersion
                        For I As Integer = m_LicenseExt.FeaturesCount To 1 Step -1
                            Feature = m_LicenseExt.FeaturesItem(I)
                            If Feature.ProductVersion <= AppCurVer Then
                                If FeatureStatus(Feature.Index) = -1 Then
                                    Return True
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                    Return True
                End Try
            End Get
        End Property

        Friend Shared ReadOnly Property IsDemo(Optional ByVal DoVerify As Boolean = False, Optional ByVal EnsureVerifyOnce As Boolean = False) As Boolean
            Get
                If Not (DoVerify) AndAlso EnsureVerifyOnce Then DoVerify = Not (AlreadyCheckedForExpiredTrial)

                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Select Case True
                    Case IsStateSet(LicenseStateEnum.lsNormalDemo) : Return True
                    Case IsStateSet(LicenseStateEnum.lsUpdateDemo) : Return True
                End Select
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property IsBasic(Optional ByVal DoVerify As Boolean = False) As Boolean
            Get
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Return IsStateSet(LicenseStateEnum.lsBasic)
            End Get
        End Property

        Friend Shared ReadOnly Property IsProfessional(Optional ByVal DoVerify As Boolean = False) As Boolean
            Get
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Return IsStateSet(LicenseStateEnum.lsProfessional)
            End Get
        End Property

        Friend Shared ReadOnly Property IsEnterprise(Optional ByVal DoVerify As Boolean = False) As Boolean
            Get
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                Return IsStateSet(LicenseStateEnum.lsEnterprise)
            End Get
        End Property

        Friend Shared ReadOnly Property AppRunsAsVersion(Optional ByVal DoVerify As Boolean = False) As Integer
            Get
                Dim ver As LicenseStateEnum
                If DoVerify Then
                    m_DoNotLogDemoError = True
                    Verify(False, False, True)
                    m_DoNotLogDemoError = False
                End If
                If Not (IsDemo) Then
                    If IsStateSet(LicenseStateEnum.lsBasic) Then
                        ver = LicenseStateEnum.lsBasic
                    ElseIf IsStateSet(LicenseStateEnum.lsProfessional) Then
                        ver = LicenseStateEnum.lsProfessional
                    ElseIf IsStateSet(LicenseStateEnum.lsEnterprise) Then
                        ver = LicenseStateEnum.lsEnterprise
                    End If
                Else
                    ver = LicenseExt.DemoLicenseVersionAllowed
                End If
                Return ver
            End Get
        End Property

        Friend Shared ReadOnly Property AppRunsAsVersionName() As String
            Get
                Select Case CType(AppRunsAsVersion, LicenseStateEnum)
                    Case LicenseStateEnum.lsBasic : Return "Basic"
                    Case LicenseStateEnum.lsProfessional : Return "Professional"
                    Case LicenseStateEnum.lsEnterprise : Return "Enterprise"
                    Case Else : Return ""
                End Select
            End Get
        End Property

        Friend Shared ReadOnly Property NeverDue() As Boolean
            Get
                Return m_NeverDue
            End Get
        End Property
        Private Shared ReadOnly Property LicenseState() As LicenseStateEnum
            Get
                Return m_LicenseState
            End Get
        End Property

        Friend Shared ReadOnly Property File() As String
            Get
                Return m_File
            End Get
        End Property


        Friend Shared ReadOnly Property LicenseFileName() As String
            Get
                Return FILE_NAME_NEW
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseDate() As Date
            Get
                Return CType(m_LicenseDate, Date)
            End Get
        End Property

        Friend Shared ReadOnly Property LicensedMajorVersion() As Integer
            Get
                Return m_LicensedMajorVersion
            End Get
        End Property
        Friend Shared ReadOnly Property LicenseID() As String
            Get
                Return m_LicenseID
            End Get
        End Property
        Friend Shared ReadOnly Property Customer() As String
            Get
                Return m_Customer
            End Get
        End Property
        Friend Shared ReadOnly Property EMail() As String
            Get
                Return m_EMail
            End Get
        End Property
        Friend Shared ReadOnly Property ProductName() As String
            Get
                Return m_ProductName
            End Get
        End Property

        Friend Shared ReadOnly Property AlreadyCheckedForExpiredTrial() As Boolean
            Get
                If m_LastCheckForTrial.HasValue Then
                    Return PrideTor.DateTime.GetDateDiff("d", CType(m_LastCheckForTrial, Date), Today) = 0
                Else
                    Return False
                End If
            End Get
        End Property

        Friend Shared ReadOnly Property FirstSetup() As Boolean
            Get
                Return m_FirstSetup
            End Get
        End Property

        Private Shared ReadOnly Property Copyright() As String
            Get
                Copyright = My.Application.Info.Copyright
            End Get
        End Property


        Friend Shared Function IsStateSet(ByVal Value As LicenseStateEnum,
                                          Optional ByVal DoVerify As Boolean = False) As Boolean
            If DoVerify Then
                m_DoNotLogDemoError = True
                Verify(False, False, True)
                m_DoNotLogDemoError = False
            End If
            Return LicenseState = (LicenseState Or Value)
        End Function
        Private Shared Sub StateAdd(ByVal Value As LicenseStateEnum)
            m_LicenseState = LicenseState Or Value
        End Sub
        Private Shared Sub StateRemove(ByVal Value As LicenseStateEnum)
            If (LicenseState Or Value) = LicenseState Then
                m_LicenseState = LicenseState Xor Value
            End If
        End Sub
        Private Shared Sub ResetLicenseState()
            StateRemove(LicenseStateEnum.lsLicenseFound)

            StateAdd(LicenseStateEnum.lsNormalDemo)
            StateRemove(LicenseStateEnum.lsUpdateDemo)
            StateRemove(LicenseStateEnum.lsDemoExpired)
            m_NewUpdateTrial = False
            m_Cal = 0

            StateRemove(LicenseStateEnum.lsBasic)
            StateRemove(LicenseStateEnum.lsProfessional)
            StateRemove(LicenseStateEnum.lsEnterprise)

            StateRemove(LicenseStateEnum.lsLocked)
            StateRemove(LicenseStateEnum.lsFreeBasic)

            m_LicenseVersionName = ""
            m_Customer = ""
            m_NeverDue = False
            m_LicensedMajorVersion = 0
        End Sub
        Private Shared Sub SetStatePrivate()
            StateRemove(LicenseStateEnum.lsNormalDemo)
            StateRemove(LicenseStateEnum.lsUpdateDemo)
            StateRemove(LicenseStateEnum.lsDemoExpired)
            m_NewUpdateTrial = False
            m_Cal = 1

            StateAdd(LicenseStateEnum.lsBasic)
            StateRemove(LicenseStateEnum.lsProfessional)
            StateRemove(LicenseStateEnum.lsEnterprise)

            StateAdd(LicenseStateEnum.lsFreeBasic)

        End Sub
        Private Shared Sub SetStateNormalDemo()
            StateAdd(LicenseStateEnum.lsNormalDemo)
            StateRemove(LicenseStateEnum.lsUpdateDemo)
            StateRemove(LicenseStateEnum.lsDemoExpired)
            m_NewUpdateTrial = False
            m_Cal = 0

            StateRemove(LicenseStateEnum.lsBasic)
            StateRemove(LicenseStateEnum.lsProfessional)
            StateRemove(LicenseStateEnum.lsEnterprise)
        End Sub
        Private Shared Sub SetStateUpdateDemo()
            StateRemove(LicenseStateEnum.lsNormalDemo)
            StateAdd(LicenseStateEnum.lsUpdateDemo)
            StateRemove(LicenseStateEnum.lsDemoExpired)
            m_NewUpdateTrial = False

            StateRemove(LicenseStateEnum.lsFreeBasic)
        End Sub
        Private Shared Sub SetStateLocked()
            SetStateNormalDemo()
            StateAdd(LicenseStateEnum.lsLocked)
        End Sub

        Private Shared Sub ReadFile()
            Dim LicenseData As String = "",
                Index As Integer,
                Data As String(),
                Mask As String = m_LicenseExt.Mask,
                LicenseString As String = ""

            m_File = PrideTor.Folder.GetFolderCommonAppData & FILE_NAME_NEW

            LicenseData = LicenseReader.Decrypt(m_File, Mask)
            StateAdd(LicenseStateEnum.lsLicenseFound)

            Try
                Data = LicenseData.Split({"|"c})
                Index = 0
                If Data.Length > Index Then
                    m_ProductName = Data(Index)
                End If
                Index = 2
                If Data.Length > Index Then
                    m_LicenseDate = Date.FromOADate(Data(Index))
                End If

                Index = 3
                If Data.Length > Index Then
                    m_LicenseID = Data(Index)
                End If
                StateRemove(LicenseStateEnum.lsNormalDemo)
                StateRemove(LicenseStateEnum.lsUpdateDemo)
                m_NewUpdateTrial = False
                Index = 4
                If Data.Length > Index Then
                    LicenseString = Data(Index).ToLower
                End If
                Select Case LicenseString
                    Case "basic", "standard"
                        StateAdd(LicenseStateEnum.lsBasic)
                    Case "professional"
                        StateAdd(LicenseStateEnum.lsProfessional)
                    Case "enterprise"
                        StateAdd(LicenseStateEnum.lsEnterprise)
                    Case Else
                        StateAdd(LicenseStateEnum.lsNormalDemo)
                End Select
                If Not (IsStateSet(LicenseStateEnum.lsNormalDemo)) Then
                    Index = 4
                    If Data.Length > Index Then
                        m_LicenseVersionName = Data(Index)
                    End If
                End If
                Index = 5
                If Data.Length > Index AndAlso IsNumeric(Data(Index)) Then
                    m_Cal = CType(Data(Index), Integer)
                End If
                Index = 6
                If Data.Length > Index Then
                    m_Customer = Data(Index)
                End If
                Index = 7
                If Data.Length > Index Then
                    m_EMail = Data(Index)
                End If
                Index = 9
                m_NeverDue = False
                If Data.Length > Index AndAlso IsNumeric(Data(Index)) Then
                    m_NeverDue = CType(Data(Index), Boolean)
                End If
                Index = 10
                If Data.Length > Index AndAlso IsNumeric(Data(Index)) Then
                    m_LicensedMajorVersion = CType(Data(Index), Integer)
                Else
                    m_LicensedMajorVersion = m_LicenseExt.DefaultMajorVersion
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try

            If m_LicenseID.Length <> 0 AndAlso Not (LicenseExt.IsValid(m_LicenseID)) Then
                SetStateLocked()
            End If

        End Sub


        Private Shared Sub CheckTrialPeriod(ByVal TrialPeriod As Integer,
                                             ByVal DisplayDemo As Boolean,
                                             ByVal DisplayReminder As Boolean,
                                             ByVal DisplayError As Boolean,
                                             ByVal NewLicenseIsRequired As Boolean,
                                             ByVal OriginalLicenseState As LicenseStateEnum)
            Dim Expired As Boolean = False,
                MinDays As Integer,
                OForm As PrideTorLicenseForm,
                FSMsg1 As PrideTor.Support.SupportMail,
                FSMsg2 As PrideTor.Support.SupportMail,
                FSMsg3 As PrideTor.Support.SupportMail,
                FSMsg4 As PrideTor.Support.SupportMail

            Try
                GetDaysRemaining(TrialPeriod, DisplayError)
                If m_DaysRemaining >= 0 Then
                    If RunTest Then DebugControl("Demo ist nicht abgelaufen")
                    Expired = False
                Else
                    If RunTest Then DebugControl("Demo ist abgelaufen")
                    Expired = True
                    m_NewUpdateTrial = False

                    If IsStateSet(LicenseStateEnum.lsUpdateDemo) AndAlso Not (NewLicenseIsRequired) Then
                        If RunTest Then DebugControl("App kann eingeschränkt weitergenutzt werden.")
                        m_LicenseState = OriginalLicenseState
                    Else
                        If RunTest Then DebugControl("App kann nicht mehr weitergenutzt werden.")
                        StateAdd(License.LicenseStateEnum.lsDemoExpired)
                    End If
                End If

                If Not (Expired) Then
                    If m_NewUpdateTrial Then
                        'Wenn eine neue Update-Demo läuft. Nicht gleich zwei Meldungen
                        If RunTest Then DebugControl("Hinweis auf Beginn einer neuen Update-Demo. Reminder wird unterdrückt.")
                        DisplayReminder = False
                        OForm = New PrideTorLicenseForm
                        FSMsg1 = OForm.DisplayUpdateTrial(TrialPeriod)
                        If FSMsg1 IsNot Nothing Then FSMsg1.Display()
                    End If
                    If DisplayReminder Then
                        MinDays = LicenseExt.ReminderDays
                        If MinDays < 0 OrElse MinDays < m_DaysRemaining Then
                            If RunTest Then DebugControl("Demo läuft noch lange. Reminder wird unterdrückt.")
                            DisplayReminder = False
                        End If
                    End If
                    If DisplayReminder AndAlso ReminderDisplayedToday() Then
                        'Fenster sollte nur 1x täglich erscheinen
                        If RunTest Then DebugControl("Reminder wurde heute schon angezeigt. Reminder wird unterdrückt.")
                        DisplayReminder = False
                    End If
                    If DisplayReminder Then
                        If RunTest Then DebugControl("Reminder wird angezeigt.")
                        OForm = New PrideTorLicenseForm
                        FSMsg2 = Nothing
                        If IsStateSet(LicenseStateEnum.lsUpdateDemo) Then
                            FSMsg2 = OForm.DisplayUpdateReminder(m_DaysRemaining)
                        Else
                            FSMsg2 = OForm.DisplayNormalReminder(m_DaysRemaining)
                        End If
                        If FSMsg2 IsNot Nothing Then FSMsg2.Display()
                        SetLastReminderDate()
                    End If
                Else
                    'Versuchsperiode ist abgelaufen
                    If DisplayDemo Then
                        OForm = New PrideTorLicenseForm
                        If IsStateSet(LicenseStateEnum.lsNormalDemo) Then
                            If RunTest Then DebugControl("Zeige Hinweis, dass Demo abgelaufen ist.")
                            FSMsg3 = OForm.DisplayNormalTrialExpired()
                            If FSMsg3 IsNot Nothing Then FSMsg3.Display()
                        ElseIf IsStateSet(LicenseStateEnum.lsUpdateDemo) Then
                            If RunTest Then DebugControl("Zeige Hinweis, dass ein Downgrade erforderlich ist.")
                            FSMsg4 = Nothing
                            If AppLastLicensed.AppMajorVersion Then
                                FSMsg4 = OForm.DisplayUpdateTrialExpired(CStr(AppLastLicensed.AppMajorVersion), NewLicenseIsRequired)
                            Else
                                FSMsg4 = OForm.DisplayUpdateTrialExpired(LicensedMajorVersion.ToString, NewLicenseIsRequired)
                            End If
                            If FSMsg4 IsNot Nothing Then FSMsg4.Display()
                        End If
                        SetLastDemoDlgDate()
                    End If
                End If
                m_LastCheckForTrial = Today
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
                m_LastCheckForTrial = Nothing
                If DisplayError Then
                    DisplayTrialError()
                End If
            End Try
        End Sub

        Private Shared Sub GetDaysRemaining(ByVal TrialPeriod As Integer, 
                                            ByVal DisplayError As Boolean)
            Dim FirstInstalled As Date?
            m_DaysRemaining = -1

            Try
                If Not (IsLicenseLocked) Then
                    FirstInstalled = AppFirstInstalled.AppFirstRun
                    DebugControl(String.Format("4 / first installed: {0}", FirstInstalled))
                    If FirstInstalled.HasValue Then
                        m_DaysRemaining = TrialPeriod -
                                          PrideTor.DateTime.GetDateDiff("d", CType(FirstInstalled, Date), Today)
                    End If
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
                If DisplayError Then
                    DisplayTrialError()
                End If
            End Try
        End Sub

        Private Shared Sub DisplayTrialError()
            Dim ErrMsg As String = GetResource(2000 + 123)
            MsgBox(ErrMsg, MsgBoxStyle.Information)
            ErrMsg = GetResource(2000 + 124)
            Dim OForm As New PrideTor.Support,
                SMessage As PrideTor.Support.SupportMail = Nothing
            SMessage = OForm.CreateSupportRequest(GetLicenseInfo, GetCustomerInfo, ErrMsg)
            If SMessage IsNot Nothing Then SMessage.Display()
        End Sub

        Friend Shared Function GetLicenseInfo() As String
            Dim x As String
            If IsDemo Then
                x = "d"
            ElseIf IsBasic Then
                x = "b"
            ElseIf IsProfessional Then
                x = "p"
            ElseIf IsEnterprise Then
                x = "e"
            Else
                x = "u"
            End If
            Return x & ";" & Cal
        End Function

        Friend Shared Function GetCustomerInfo() As String
            GetCustomerInfo = GetResource(2000 + 126) & Customer & ControlChars.NewLine &
                              GetResource(2000 + 127) & LicenseID
        End Function

        Private Shared Sub ReadVersionInfo(ByRef Mail As Redemption.RDOMail,
                                            ByRef MustSaveMail As Boolean)
            Dim Attachment As Redemption.RDOAttachment = Nothing,
                Data As String = "",
                Crypt As Object,
                ArrData As String
            Crypt = Nothing
            ArrData = ""
            Dim Parts As String()
            Dim I As Integer
            Dim VerNr As Integer

            Dim VersionInfoInMailFound As Boolean
            Dim VersionInfoInMailOK As Boolean
            Dim FirstInstalledInMail As LicenseItem
            Dim LastLicensedInMail As LicenseItem = Nothing
            Dim LastInstalledInMail As LicenseItem
            FirstInstalledInMail = Nothing
            LastInstalledInMail = Nothing

            Dim VerMailVersion As Integer
            Dim VersionInfoInRegFound As Boolean
            Dim VersionInfoInRegOK As Boolean
            Dim FirstInstalledInReg As LicenseItem
            Dim LastLicensedInReg As LicenseItem = Nothing
            Dim LastInstalledInReg As LicenseItem
            FirstInstalledInReg = Nothing
            LastInstalledInReg = Nothing
            Dim VerRegVersion As Integer


            'Text in MailItem auslesen
            If Not (m_MailboxItemCreated) AndAlso
               Not (Mail Is Nothing) AndAlso
               Not (Mail.Attachments.Count = 0) Then
                Attachment = Mail.Attachments.Item(1)
                If Not (Attachment.AsArray Is Nothing) Then
                    Crypt = Attachment.AsArray
                End If
            End If
            'Text aus Registry auslesen
            Data = GetRegistryData()
            If IsNothing(Crypt) Then
                MustSaveMail = True
            Else
                VersionInfoInMailFound = True
            End If
            If Data.Length = 0 Then
                MustSaveMail = True
            Else
                VersionInfoInRegFound = True
            End If
            If VersionInfoInMailFound Then
                If Attachment.FileName.StartsWith("pridetor", StringComparison.OrdinalIgnoreCase) Then
                    VerNr = Attachment.FileName.IndexOf(".", 8)
                    VerMailVersion = CType(Attachment.FileName.Substring(8, VerNr - 8), Integer)
                End If
                If VerMailVersion >= 4 Then
                    'Neuere Version (ab 4) verwendet AES-Verschlüsselung
                    For I = 0 To Crypt.Length - 1
                        ArrData &= Chr(Crypt(I))
                    Next
                    ArrData = PrideTor.Crypt.AES.Decrypt(ArrData, 
                                                         m_LicenseExt.ProductID)
                    Crypt = ArrData.Split({"/"c})
                    ArrData = ""
                    ReadVersionInfo_Ex(Crypt, 
                                       FirstInstalledInMail, 
                                       LastLicensedInMail, 
                                       LastInstalledInMail, 
                                       VersionInfoInMailOK)
                Else
                    VersionInfoInMailOK = False
                End If
            End If
            'Registry-Eintrag kontrollieren
            If VersionInfoInRegFound Then
                If Data.StartsWith("#pridetor", StringComparison.OrdinalIgnoreCase) Then
                    VerNr = Data.IndexOf("#", 9)
                    VerRegVersion = CType(Data.Substring(9, VerNr - 9), Integer)
                End If
                If VerRegVersion >= 4 Then
                    'Neuere Version (ab 4) verwendet AES-Verschlüsselung
                    Data = Data.Substring(VerNr + 1)
                    Parts = Data.Split({" "c})
                    For I = 0 To Parts.Length - 1
                        ArrData &= Chr(CType("&h" & Parts(I), Integer))
                    Next
                    ArrData = PrideTor.Crypt.AES.Decrypt(ArrData, 
                                                         m_LicenseExt.ProductID)
                    Parts = ArrData.Split({"/"c})
                    ReadVersionInfo_Ex(Parts, 
                                       FirstInstalledInReg, 
                                       LastLicensedInReg, 
                                       LastInstalledInReg, 
                                       VersionInfoInRegOK)
                Else
                    VersionInfoInRegOK = False
                End If
            End If
            'Entscheidung welche Version verwendet werden soll. 
            'Bei Fehlern wird die Info neu abgespeichert
            If Not (VersionInfoInMailOK) Then
                MustSaveMail = True
            End If
            If Not (VersionInfoInRegOK) Then
                MustSaveMail = True
            End If
            m_FirstSetup = False
            If Not (VersionInfoInMailFound) AndAlso
               Not (VersionInfoInRegFound) Then
                'Beide Infos fehlen. Erste Installation der App. 
                If RunTest Then DebugControl("Weder Mail-, noch Reginfos gefunden.")
                m_FirstSetup = True
            ElseIf Not (VersionInfoInMailOK) AndAlso
                   Not (VersionInfoInRegOK) Then
                'Beide Infos sind fehlerhaft.
                If RunTest Then DebugControl("Mail- und Reginfos gefunden, sind aber nicht ok.")
                m_FirstSetup = True
            ElseIf Not (VersionInfoInMailOK) Then
                If RunTest Then DebugControl("MailInfos sind nicht ok. Nutze RegInfos.")
                m_AppFirstInstalled = FirstInstalledInReg
                m_AppLastLicensed = LastLicensedInReg
                m_AppLastInstalled = LastInstalledInReg
            ElseIf Not (VersionInfoInRegOK) Then
                If RunTest Then DebugControl("RegInfos sind nicht ok. Nutze MailInfos.")
                m_AppFirstInstalled = FirstInstalledInMail
                m_AppLastLicensed = LastLicensedInMail
                m_AppLastInstalled = LastInstalledInMail
            Else
                'Beide Infos sind ok
                If RunTest Then DebugControl("RegInfos und MailInfos sind ok. Nutze RegInfos.")
                m_AppFirstInstalled = FirstInstalledInReg
                m_AppLastLicensed = LastLicensedInReg
                m_AppLastInstalled = LastInstalledInReg
            End If
        End Sub

        Private Shared Sub ReadVersionInfo_Ex(ByRef Data() As Object,
                                               ByRef FiIn As LicenseItem,
                                               ByRef LaLi As LicenseItem,
                                               ByRef LaIn As LicenseItem,
                                               ByRef IsOK As Boolean)
            Dim Infos As String,
                S As String(),
                I As Integer,
                Item As LicenseItem = Nothing
            Try
                FiIn = New LicenseItem()
                LaLi = New LicenseItem()
                LaIn = New LicenseItem()

                If Data.Length >= 3 Then
                    For K As Integer = 0 To 2
                        'Eigenschaften vorbereiten
                        Select Case K
                            Case 0 : Item = FiIn
                            Case 1 : Item = LaLi
                            Case 2 : Item = LaIn
                        End Select
                        Infos = CType(Data(K), String)
                        If Infos.Length Then
                            'Eigenschaften auslesen
                            S = Infos.Split({"?"c})
                            I = 0
                            If S.Length > I Then
                                If CType(S(I), Double) Then
                                    Item.AppFirstRun = Date.FromOADate(CType(S(I), Double))
                                Else
                                    Item.AppFirstRun = Nothing
                                End If
                            End If
                            I += 1
                            If S.Length > I Then Item.AppVersion = S(I)
                            I += 1
                            If S.Length > I Then
                                If CType(S(I), Double) Then
                                    Item.AppPublished = Date.FromOADate(CType(S(I), Double))
                                Else
                                    Item.AppPublished = Nothing
                                End If
                            End If
                        End If
                    Next
                    IsOK = True
                Else
                    IsOK = False
                End If
            Catch ex As Exception
                IsOK = False
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Shared Sub WriteVersionInfo(ByRef Mail As Redemption.RDOMail,
                                             ByVal RaiseError As Boolean)
            Dim Attachment As Redemption.RDOAttachment = Nothing,
                Data As String = "",
                Crypt As String = "",
                CryptHex As String = "",
                ArrData As Object(),
                CharCode As Integer,
                Item As LicenseItem = Nothing

            Try
                If Mail Is Nothing Then Mail = GetHiddenMessage()
                For K As Integer = 0 To 2
                    'Eigenschaften vorbereiten
                    Select Case K
                        Case 0 : Item = m_AppFirstInstalled
                        Case 1 : Item = m_AppLastLicensed : Crypt &= "/"
                        Case 2 : Item = m_AppLastInstalled : Crypt &= "/"
                    End Select
                    If Item.AppFirstRun.HasValue Then
                        Crypt &= CType(Item.AppFirstRun, Date).ToOADate
                    Else
                        Crypt &= "0"
                    End If
                    Crypt &= "?"
                    Crypt &= Item.AppVersion
                    Crypt &= "?"
                    If Item.AppPublished.HasValue Then
                        Crypt &= CType(Item.AppPublished, Date).ToOADate
                    Else
                        Crypt &= "0"
                    End If
                Next
                Crypt = PrideTor.Crypt.AES.Encrypt(Crypt, 
                                                   m_LicenseExt.ProductID)
                ReDim ArrData(Crypt.Length - 1)
                For I As Integer = 0 To Crypt.Length - 1
                    CharCode = Asc(Crypt.Substring(I, 1))
                    ArrData(I) = CharCode
                    CryptHex &= Hex(CharCode) & " "
                Next
                CryptHex = CryptHex.Substring(0, CryptHex.Length - 1)

                Data = "pridetor" & m_Version
                If Not (Mail Is Nothing) Then
                    If Mail.Attachments.Count Then
                        Attachment = Mail.Attachments(1)
                        Attachment.AsArray = ArrData
                    Else
                        Attachment = Mail.Attachments.Add(ArrData)
                    End If
                    Attachment.FileName = Data & ".txt"
                    Attachment.DisplayName = Attachment.FileName
                    Mail.Save()
                    m_MailboxItemCreated = False
                End If
                Data = "#" & Data & "#" & CryptHex
                SetRegistryData(Data)
            Catch ex As Exception
                If RaiseError Then Throw
                If Not (m_DoNotLogDemoError) Then PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Shared Function GetHiddenMessage() As Redemption.RDOMail
            Dim Mail As Redemption.RDOMail

            Dim HiddenItems As Redemption.RDOItems,
                InboxFolder As Redemption.RDOFolder2

            InboxFolder = PrideTor.Dimdo.Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderInbox)
            HiddenItems = InboxFolder.HiddenItems
            Mail = HiddenItems.Item(LicenseExt.HiddenMsgSubject)
            If Mail Is Nothing Then
                Mail = HiddenItems.Add()
                Mail.Subject = LicenseExt.HiddenMsgSubject
                m_MailboxItemCreated = True
            Else
                m_MailboxItemCreated = False
            End If
            Try
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
            Return Mail
        End Function

        Private Shared Function GetRegistryData() As String
            Dim Key As String
            Key = "VersionInfo"
            Return PrideTor.Registry.CurrentUser.AppSettings.GetValueString(Key)
        End Function

        Private Shared Sub SetRegistryData(ByRef Data As String)
            Dim Key As String
            Key = "VersionInfo"
            Try
                PrideTor.Registry.CurrentUser.AppSettings.SetValue(Key, Data)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Shared Function ReminderDisplayedToday() As Boolean
            Dim LastDate As Date?
            Try
                If m_LastReminderDate.HasValue Then
                    LastDate = m_LastReminderDate
                    If PrideTor.DateTime.GetDateDiff("d", CType(LastDate, Date), Today) = 0 Then
                        Return True
                    Else
                        LastDate = Nothing
                    End If
                End If
                If Not (LastDate.HasValue) Then
                    LastDate = GetLastReminderDate()
                    If LastDate.HasValue Then
                        m_LastReminderDate = LastDate
                        If PrideTor.DateTime.GetDateDiff("d", CType(LastDate, Date), Today) = 0 Then
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                ReminderDisplayedToday = True
                PrideTor.Log.WriteErr(Err)
            End Try
            Return False
        End Function

        Private Shared Function GetLastReminderDate() As Date?
            Dim Key As String, DateString As String
            Key = "LastReminder"
            Try
                DateString = CType(PrideTor.Registry.CurrentUser.AppSettings.GetValue(Key), String)
                If IsNumeric(DateString) Then
                    Return Date.FromOADate(CType(DateString, Double))
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
            Return Nothing
        End Function

        Private Shared Sub SetLastReminderDate()
            Dim Key As String, DateString As String
            Key = "LastReminder"
            Try
                DateString = CType(Now.ToOADate, String)
                PrideTor.Registry.CurrentUser.AppSettings.SetValue(Key, DateString)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Friend Shared Function DemoDlgDisplayedToday() As Boolean
            Dim LastDate As Date?
            DemoDlgDisplayedToday = False
            Try
                If m_LastDemoDlgDate.HasValue Then
                    LastDate = m_LastDemoDlgDate
                    If PrideTor.DateTime.GetDateDiff("d", CType(LastDate, Date), Today) = 0 Then
                        DemoDlgDisplayedToday = True
                    Else
                        LastDate = Nothing
                    End If
                End If
                If Not (LastDate.HasValue) Then
                    LastDate = GetLastDemoDlgDate()
                    If LastDate.HasValue Then
                        m_LastDemoDlgDate = LastDate
                        If PrideTor.DateTime.GetDateDiff("d", CType(LastDate, Date), Today) = 0 Then
                            DemoDlgDisplayedToday = True
                        End If
                    End If
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
                DemoDlgDisplayedToday = True
            End Try
        End Function

        Private Shared Function GetLastDemoDlgDate() As Date?
            Dim Key As String, DateString As String
            Key = "LastDemoDlg"
            Try
                DateString = CType(PrideTor.Registry.CurrentUser.AppSettings.GetValue(Key), String)
                If IsNumeric(DateString) Then Return Date.FromOADate(CType(DateString, Double))
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
            Return Nothing
        End Function

        Private Shared Sub SetLastDemoDlgDate()
            Dim Key As String, DateString As String
            Try
                Key = "LastDemoDlg"
                DateString = CType(Now.ToOADate, String)
                PrideTor.Registry.CurrentUser.AppSettings.SetValue(Key, DateString)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try

        End Sub

        Private Shared Function GetResource(ByVal Tag As Integer) As String
            Dim IdLoc As Integer = 0,
                ResStr As String = ""
            If Tag Then
                IdLoc = Tag + PrideTor.Language.Offset
                Select Case IdLoc
                    Case 2000 + 1
                        ResStr = ControlChars.NewLine
                        ResStr &= ""
                    Case 2000 + 122
                        ResStr = "Beim Einrichten der Demo-Version trat ein Fehler auf."
                    Case 2000 + 123
                        ResStr = "Beim Einrichten der Demo-Version trat ein Fehler auf." & ControlChars.NewLine
                        ResStr &= "Es wird jetzt eine Email mit Supportinformationen erstellt." & ControlChars.NewLine
                        ResStr &= "Bitte senden Sie die Email an den PrideTor-Support, indem Sie auf 'Senden' klicken."
                    Case 2000 + 124
                        ResStr = "Fehler beim Einrichten der Demo-Version."
                    Case 2000 + 125
                        ResStr = "Die Lizenzdatei ist ungültig." & ControlChars.NewLine
                        ResStr &= "Bitte informieren Sie Ihren Administrator."
                    Case 2000 + 126
                        ResStr = "Lizenziert für: "
                    Case 2000 + 127
                        ResStr = "LizenzID: "
                    Case 2000 + 10000 + 1
                        ResStr = ControlChars.NewLine
                        ResStr &= ""
                    Case 2000 + 10000 + 122
                        ResStr = "An error occured during the setup of the trial version."
                    Case 2000 + 10000 + 123
                        ResStr = "An error occured during the setup of the trial version." & ControlChars.NewLine
                        ResStr &= "The Addin now creates an email with debug informations." & ControlChars.NewLine
                        ResStr &= "Please submit the email to the PrideTor support by clicking the Send button."
                    Case 2000 + 10000 + 124
                        ResStr = "Error during the setup of the trial version."
                    Case 2000 + 10000 + 125
                        ResStr = "The license file is invalid." & ControlChars.NewLine
                        ResStr &= "Please inform your administrator."
                    Case 2000 + 10000 + 126
                        ResStr = "Licensed to: "
                    Case 2000 + 10000 + 127
                        ResStr = "License ID: "
                End Select
            End If
            Return ResStr
        End Function

    End Class
#End Region

#Region "LicenseItem (Class)"
    Friend Class LicenseItem
        Enum AppVersionCompare As Integer
            VersionIsNewer = -1
            VersionEquals = 0
            VersionIsOlder = 1
        End Enum

        Private m_AppVersion As String = "0.0.0"
        Public AppPublished As Date?
        Public AppFirstRun As Date?

        Friend Sub Clear()

            Me.AppVersion = "0.0.0"
            Me.AppPublished = Nothing
            Me.AppFirstRun = Nothing

        End Sub

        Friend Property AppVersion() As String
            Get
                Return m_AppVersion
            End Get
            Set(ByVal Version As String)
                If Version.Length Then
                    m_AppVersion = Version
                Else
                    m_AppVersion = "0.0.0"
                End If
            End Set
        End Property

        Friend ReadOnly Property AppMajorMinorVersion As String
            Get
                If Me.AppVersion.Length Then
                    Dim tmp As String() = Me.AppVersion.Split({"."c})
                    If tmp.Length >= 1 Then
                        Return String.Format("{0}.{1}", tmp(0), tmp(1))
                    End If
                End If
                Return String.Format("{0}.{1}", 0, 0)
            End Get
        End Property

        Friend ReadOnly Property AppMajorVersion As Integer
            Get
                If Me.AppVersion.Length Then
                    Dim tmp As String() = Me.AppVersion.Split({"."c})
                    If tmp.Length >= 0 Then
                        Return CType(tmp(0), Integer)
                    End If
                End If
                Return 0
            End Get
        End Property

        Friend ReadOnly Property AppMinorVersion As Integer
            Get
                If Me.AppVersion.Length Then
                    Dim tmp As String() = Me.AppVersion.Split({"."c})
                    If tmp.Length >= 1 Then
                        Return CType(tmp(1), Integer)
                    End If
                End If
                Return 0
            End Get
        End Property

        Friend ReadOnly Property AppRevision As Integer
            Get
                If Me.AppVersion.Length Then
                    Dim tmp As String() = Me.AppVersion.Split({"."c})
                    If tmp.Length >= 2 Then
                        Return CType(tmp(2), Integer)
                    End If
                End If
                Return 0
            End Get
        End Property

        Friend Sub CopyFrom(ByRef Item As LicenseItem)
            Me.AppFirstRun = Item.AppFirstRun
            Me.AppPublished = Item.AppPublished
            Me.AppVersion = Item.AppVersion
        End Sub

        Friend Function IsEqual(ByRef Item As LicenseItem) As AppVersionCompare
            Dim tmpMy As String() = Me.AppVersion.Split({"."c}),
                tmpOther As String() = Item.AppVersion.Split({"."c})

            Dim VC As AppVersionCompare = AppVersionCompare.VersionEquals
            Select Case CType(tmpOther(0), Integer) - CType(tmpMy(0), Integer)
                Case Is > 0 : VC = AppVersionCompare.VersionIsOlder
                Case Is < 0 : VC = AppVersionCompare.VersionIsNewer
                Case Else
                    Select Case CType(tmpOther(1), Integer) - CType(tmpMy(1), Integer)
                        Case Is > 0 : VC = AppVersionCompare.VersionIsOlder
                        Case Is < 0 : VC = AppVersionCompare.VersionIsNewer
                        Case Else
                            Select Case CType(tmpOther(2), Integer) - CType(tmpMy(2), Integer)
                                Case Is > 0 : VC = AppVersionCompare.VersionIsOlder
                                Case Is < 0 : VC = AppVersionCompare.VersionIsNewer
                                Case 0 : VC = AppVersionCompare.VersionEquals
                            End Select
                    End Select
            End Select
            Return VC
        End Function
    End Class
#End Region

#Region "LicenseFeature (Class)"
    Friend Class LicenseFeature
        Private m_Name As String
        Private m_Index As LicenseExt.FeaturesEnum
        Private m_MajorVersion As Integer
        Private m_UpdateRequired As Boolean
        Private m_ProductVersion As License.LicenseStateEnum

        Friend Sub New(ByRef Name As String,
                        ByVal Index As LicenseExt.FeaturesEnum,
                        ByVal MajorVersion As Integer,
                        ByVal UpdateRequired As Boolean,
                        ByVal ProductVersion As License.LicenseStateEnum)
            Me.m_Name = Name
            Me.m_Index = Index
            Me.m_MajorVersion = MajorVersion
            Me.m_UpdateRequired = UpdateRequired
            Select Case ProductVersion
                Case License.LicenseStateEnum.lsBasic,
                     License.LicenseStateEnum.lsProfessional,
                     License.LicenseStateEnum.lsEnterprise
                    Me.m_ProductVersion = ProductVersion
                Case Else : Err.Raise(5)
            End Select
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return Me.m_Name
            End Get
        End Property
        Friend ReadOnly Property Index() As LicenseExt.FeaturesEnum
            Get
                Return Me.m_Index
            End Get
        End Property
        Friend ReadOnly Property MajorVersion As Integer
            Get
                Return Me.m_MajorVersion
            End Get
        End Property
        Friend ReadOnly Property UpdateRequired As Boolean
            Get
                Return Me.m_UpdateRequired
            End Get
        End Property
        Friend ReadOnly Property ProductVersion() As License.LicenseStateEnum
            Get
                Return Me.m_ProductVersion
            End Get
        End Property
    End Class
#End Region

#Region "LicenseReader (Class)"
    Friend Class LicenseReader
        Private Interface ICryptReader
            Function Decrypt(ByVal Data As String, ByVal Key As String) As String
        End Interface
        Friend Class InvalidHashException
            Inherits ApplicationException

            Friend Sub New(inner As Exception)
                MyBase.New(GetMsg(), inner)
            End Sub
            Private Shared Function GetMsg() As String
                Dim msg As String = ""
                Select Case PrideTor.Language.LangId
                    Case 1031
                        msg = "Die Lizenzdatei kann leider nicht gelesen werden." &
                        ControlChars.NewLine &
                        "Bitte kontaktieren Sie das Support-Team unter {0}."
                    Case Else
                        msg = "Unfortunately the license file cannot be read." &
                        ControlChars.NewLine &
                        "Please contact the support team at {0}."
                End Select
                Return String.Format(msg,
                                     ThisApp.SupportAddress)
            End Function
        End Class
        Friend Class InvalidVersionException
            Inherits ApplicationException

            Friend Sub New(inner As Exception)
                MyBase.New(GetMsg(), inner)
            End Sub
            Private Shared Function GetMsg() As String
                Dim msg As String = ""
                Select Case PrideTor.Language.LangId
                    Case 1031
                        msg = "Die Lizenzdatei kann leider nicht gelesen werden." &
                        ControlChars.NewLine &
                        "Bitte kontaktieren Sie das Support-Team unter {0}."
                    Case Else
                        msg = "Unfortunately the license file cannot be read." &
                        ControlChars.NewLine &
                        "Please contact the support team at {0}."
                End Select
                Return String.Format(msg,
                                     ThisApp.SupportAddress)
            End Function
        End Class
        Friend Class InvalidLicenseException
            Inherits ApplicationException

            Friend Sub New(inner As Exception)
                MyBase.New(GetMsg(), inner)
            End Sub
            Private Shared Function GetMsg() As String
                Dim msg As String = ""
                Select Case PrideTor.Language.LangId
                    Case 1031
                        msg = "Die Lizenzdatei kann leider nicht gelesen werden." &
                        ControlChars.NewLine &
                        "Bitte kontaktieren Sie das Support-Team unter {0}."
                    Case Else
                        msg = "Unfortunately the license file cannot be read." &
                        ControlChars.NewLine &
                        "Please contact the support team at {0}."
                End Select
                Return String.Format(msg,
                                     ThisApp.SupportAddress)
            End Function
        End Class

        Friend Class CannotAccessFileException
            Inherits ApplicationException

            Friend Sub New(inner As Exception)
                MyBase.New(GetMsg(), inner)

            End Sub
            Private Shared Function GetMsg() As String
                Select Case PrideTor.Language.LangId
                    Case 1031
                        Return "Es wurde keine gültige Lizenzdatei gefunden."
                    Case Else
                        Return "No valid license file found."
                End Select
            End Function
        End Class

        Friend Shared Function Decrypt(ByVal file As String,
                                       ByVal pwd As String) As String
            Decrypt = ""
            Dim fi As PrideTor.File
            Try
                fi = New PrideTor.File(file)
                If Not (fi.Exists) Then
                    Throw New CannotAccessFileException(Nothing)
                End If
                Decrypt = fi.Read()
            Catch ex As Exception
                Throw New CannotAccessFileException(ex.InnerException)
            End Try
            If Decrypt.Length = 0 Then
                Throw New InvalidLicenseException(Nothing)
            End If
            'Jedem Line Feed ein Carriage Return voranstellen
            Do While (ReplaceLF(Decrypt))

            Loop
            Dim Msg As String = "v: ",
                    Index As Integer,
                    ERIndex As Integer,
                    RVersion As String = "",
                    iVersion As Integer

            Index = Decrypt.IndexOf(Msg, 0, StringComparison.OrdinalIgnoreCase)
            If Index > -1 Then
                ERIndex = Decrypt.IndexOf(",", Index + 1)
                Index = Index + Msg.Length
                RVersion = Decrypt.Substring(Index, ERIndex - Index).Trim
                If IsNumeric(RVersion) Then
                    iVersion = CType(RVersion, Integer)
                End If
            End If
            Dim rd As ICryptReader = Nothing
            Select Case iVersion
                Case 5
                    rd = New LicenseReader5()
            End Select
            If rd IsNot Nothing Then
                Decrypt = rd.Decrypt(Decrypt, pwd)
            Else
                Throw New InvalidVersionException(Nothing)
            End If
        End Function
        Private Shared Function ReplaceLF(ByRef Data As String) As Boolean
            If Data.Length = 0 Then Return False
            If Data.StartsWith(Convert.ToString(ControlChars.Lf)) Then
                Data = Convert.ToString(ControlChars.Cr) & Data
            End If
            For I As Integer = 1 To Data.Length - 1
                If Data.Substring(I, 1) = Convert.ToString(ControlChars.Lf) Then
                    If Data.Substring(I - 1, 1) <> Convert.ToString(ControlChars.Cr) Then
                        Data = Data.Substring(0, I) & Convert.ToString(ControlChars.Cr) & Data.Substring(I)
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        Private Class LicenseReader5
            Implements ICryptReader

            Friend Function Decrypt(Data As String, Key As String) As String Implements ICryptReader.Decrypt
                Const t As String = "id: "
                Dim Chr() As String = {},
                    KeyLoc As String = "",
                    Crptext As String = "",
                    IdStr As String = ""

                KeyLoc = ""
                ReDim Chr(11)
                Dim p As Integer, cp As Integer, cl As Integer

                KeyLoc = Key
                p = 1
                Do Until p > 11
                    Chr(p) = KeyLoc.Substring(p, 1)
                    p = p + 2
                Loop
                p = 0
                Do Until p > 10
                    Chr(p) = KeyLoc.Substring(62 - p, 1)
                    p = p + 2
                Loop
                Key = String.Join("", Chr)

                cp = Data.IndexOf(t)
                If cp > -1 Then
                    cl = Data.IndexOf(ControlChars.NewLine, cp) - cp + 4
                    IdStr = Data.Substring(cp, cl)
                    Data = Data.Substring(cp + cl)

                    Data = PrideTor.Crypt.AES.Decrypt(Data, Key)
                    Crptext = Data.Substring(0, 32)
                    Data = Data.Substring(32)

                    If Data.Length = 0 Then
                        Throw New InvalidLicenseException(Nothing)
                    Else
                        If Not (PrideTor.Crypt.MD5Hash.Verify(IdStr & Data, Crptext)) Then
                            Throw New InvalidHashException(Nothing)
                        Else
                            Return Data
                        End If
                    End If
                Else
                    Throw New InvalidLicenseException(Nothing)
                End If
            End Function

            Friend ReadOnly Property Version() As Integer
                Get
                    Return 5
                End Get
            End Property

        End Class

    End Class
#End Region

End Class
