Option Explicit On

Imports Office = Microsoft.Office.Core
Imports OlInterop = Microsoft.Office.Interop.Outlook

Partial Class PrideTor
  ''' <summary>
  ''' Builds support and update-quote e-mails addressed to ThisApp.SupportAddress, using Outlook,
  ''' Redemption and Windows details.
  ''' </summary>
  Friend Class Support

    Private Structure EXCH_VER
      Dim Revision As Short
      Dim Build As Short
      Dim Minor As Short
      Dim Major As Short
    End Structure

    Private Const ERROR_SUCCESS As Integer = 0
    Private Const BINDF_GETNEWESTVERSION As Integer = &H10
    Private Const INTERNET_FLAG_RELOAD As Integer = &H80000000
    Private Const PR_REPLICA_VERSION As Integer = &H664A0014    '1716191252
    Private Const PR_STORE_OFFLINE As Integer = &H664A000B    '1714552843

    Private _ExchangePresent As Boolean
    ''' <summary>
    ''' Set as a side effect of UserOnline and read by OutlookModeAsString.
    ''' </summary>
    Private _olConnectMode As OL2003ConnectionMode
    Private _rdSession As Redemption.RDOSession = Nothing

    Private _MsOutlookApp As OlInterop.Application = Nothing
    Private _MsOutlookNs As OlInterop.NameSpace = Nothing

    Private Enum OL2003ConnectionMode
      Offline = 0
      Online = 1
      CachedMode = 2
      IllegalMode = 3
    End Enum

#Region " SupportMail "

    ''' <summary>
    ''' Holds the created mail and its body text until Display is called.
    ''' </summary>
    Friend Class SupportMail
      Private _Mail As OlInterop.MailItem
      Private _Body As String

      Friend Sub New(ByVal Mail As OlInterop.MailItem, ByVal Body As String)
        _Mail = Mail
        _Body = Body
      End Sub

      ''' <summary>
      ''' The body is assigned last, after the mail is shown and switched to plain text, so the
      ''' final text is exactly _Body.
      ''' </summary>
      Friend Sub Display()
        _Mail.Display()
        _Mail.BodyFormat = OlInterop.OlBodyFormat.olFormatPlain
        _Mail.Body = _Body
      End Sub
    End Class

#End Region

    ''' <summary>
    ''' Rethrows any failure. The session fields are only valid during this call and are cleared in
    ''' Finally.
    ''' </summary>
    Friend Function CreateSupportRequest(Optional ByVal LicenseInfo As String = "", Optional ByVal CustomerInfo As String = "", Optional ByVal ErrorDescription As String = "") As SupportMail
      Dim sSupport As String = ""

      Try
        _MsOutlookApp = Outlook.MsOutlook
        _MsOutlookNs = Outlook.MsSession
        ' Dimdo.Session logs on if needed.
        _rdSession = Dimdo.Session

        sSupport = "-----------------------------" & GetResource(1) & "-----------------------------"
        sSupport &= vbNewLine & vbNewLine & vbNewLine
        sSupport &= ErrorDescription
        sSupport &= vbNewLine & vbNewLine & vbNewLine
        sSupport &= "------------------------------------------------------------------------------" & vbNewLine

        sSupport &= "System Info:" & vbNewLine
        sSupport &= "Windows User Name: " & App.GetUserName & vbNewLine
        sSupport &= "Outlook User Name: " & _rdSession.CurrentUser.Name & vbNewLine
        sSupport &= CustomerInfo & vbNewLine
        sSupport &= ThisApp.DisplayName & " Version: " & PrideTor.App.GetVersion & " (" & LicenseInfo & ")" & vbNewLine

        sSupport &= "Outlook Version: " & OutlookVersion() & vbNewLine
        sSupport &= "STSMAPI Version: " & _rdSession.Version & vbNewLine
        sSupport &= "Windows Version: " & WindowsVersion() & vbNewLine & vbNewLine
        sSupport &= "Loaded stores: " & vbNewLine & LoadedStores() & vbNewLine

        sSupport &= "Outlook Profile: " & _rdSession.ProfileName & vbNewLine
        sSupport &= "Outlook Mode: " & OutlookModeAsString() & vbNewLine
        sSupport &= "Exchange Version: " & GetExchangeVersion() & vbNewLine
        sSupport &= "UI Language ID: " & UILangID() & vbNewLine & vbNewLine
        sSupport &= "Addin Installation Folder: " & My.Application.Info.DirectoryPath & vbNewLine & vbNewLine
        sSupport &= "Outlook Installation Folder: " & GetOutlookInstallationFolder() & vbNewLine & vbNewLine

        sSupport &= "Error Log File Location: " & Log.Fullname & vbNewLine & vbNewLine
        sSupport &= "Connected COM Addins: " & ConnectedAddins() & vbNewLine & vbNewLine

        ' NUL characters from any collected value are removed before the text goes into the mail
        ' body.
        sSupport = Replace(sSupport, ChrW(0), "")
        ' The log file is attached when it exists.
        Return CreateEmail(GetResource(2), sSupport, True)

      Catch ex As Exception
        Throw

      Finally
        _rdSession = Nothing
        _MsOutlookApp = Nothing
        _MsOutlookNs = Nothing
      End Try

    End Function

    ''' <summary>
    ''' Resource 7 holds the {0} and {1} placeholders for LastLicensedVersion and RunningVersion.
    ''' </summary>
    Friend Function CreateQuoteRequest(ByVal LicenseInfo As String, _
      ByVal CustomerInfo As String, _
      ByVal LastLicensedVersion As String, _
      ByVal RunningVersion As String, _
      ByVal LicenseId As String, _
      ByVal LicenseDate As Date?) As SupportMail
      Dim sBody As String = ""

      Try
        _MsOutlookApp = Outlook.MsOutlook

        sBody = vbNewLine & vbNewLine
        sBody &= GetResource(7)
        sBody &= vbNewLine & vbNewLine
        ' Format runs before the license and version lines are added, so braces in those values
        ' are never interpreted.
        sBody = String.Format(sBody, LastLicensedVersion, RunningVersion)
        sBody &= GetResource(4) & LicenseId
        sBody &= vbNewLine
        sBody &= GetResource(8) & PrideTor.Convert.DateTimeToString(If(LicenseDate.HasValue, CStr(LicenseDate.Value), ""))
        sBody &= vbNewLine

        ' The version here omits its last part.
        sBody &= ThisApp.DisplayName & " Version: " & App.GetVersion(, False) & " (" & LicenseInfo & ")" & vbNewLine
        sBody &= "Outlook Version: " & CStr(PrideTor.Outlook.Version) & vbNewLine

        sBody = sBody.Replace(ChrW(0), "")
        Return CreateEmail(GetResource(6), sBody, False)

      Catch ex As Exception
        Throw

      Finally
        _MsOutlookApp = Nothing
      End Try

    End Function

    ''' <summary>
    ''' Recipients are added through the Redemption safe wrapper of the mail, while the subject is
    ''' set on the Outlook item itself.
    ''' </summary>
    Private Function CreateEmail(ByVal Subject As String, ByVal Body As String, ByVal AttachLogFile As Boolean) As SupportMail
      Dim olMailItem As OlInterop.MailItem = Nothing
      Dim oItem As Object = Nothing
      Dim oRecips As Object = Nothing
      Dim oRecip As Object = Nothing

      olMailItem = CType(_MsOutlookApp.CreateItem(OlInterop.OlItemType.olMailItem), OlInterop.MailItem)

      If AttachLogFile AndAlso Log.FileExists Then
        olMailItem.Attachments.Add(Log.Fullname)
      End If
      oItem = Dimdo.CreateSafeObject(olMailItem)
      oRecips = oItem.Recipients

      oRecip = oRecips.Add(ThisApp.SupportAddress)
      oRecip.Resolve

      olMailItem.Subject = Subject
      Return New SupportMail(olMailItem, Body)

    End Function

    ''' <summary>
    ''' Maps a text id to German (1 to 8) or English (10001 to 10008) depending on Language.Offset.
    ''' Unknown ids and 0 give "".
    ''' </summary>
    Private Function GetResource(ByVal Tag As Integer) As String
      Dim I As Integer = 0
      Dim Value As String = ""

      If Tag Then
        I = Tag + Language.Offset
        Select Case I
          Case 1
            Value = "Problembeschreibung:"
          Case 2
            Value = ThisApp.DisplayName & " Support Anfrage"
          Case 4
            Value = "LizenzID: "
          Case 6
            Value = ThisApp.DisplayName & " Update Preisanfrage"
          Case 7
            Value = "Preisanfrage für: " & vbNewLine & "Update von Version {0} auf Version {1}"
          Case 8
            Value = "Ausgestellt am: "

          Case 10001
            Value = "Description to reproduce the problem:"
          Case 10002
            Value = ThisApp.DisplayName & " Support Request"
          Case 10004
            Value = "License ID: "
          Case 10006
            Value = ThisApp.DisplayName & " Update Quote Request"
          Case 10007
            Value = "Quote request for: " & vbNewLine & "Update from version {0} to version {1}"
          Case 10008
            Value = "Issued on: "
        End Select
      End If

      Return Value

    End Function

    ''' <summary>
    ''' Lists the default store first, then every other loaded store. PST files attached to HTTP,
    ''' IMAP or LDAP accounts are left out on Outlook above version 9. An error on one folder skips
    ''' only that store.
    ''' </summary>
    Private Function LoadedStores() As String
      Dim bSupported As Boolean
      Dim oFolders As OlInterop.Folders
      Dim oFolder As OlInterop.MAPIFolder
      Dim oAcc As Redemption.RDOAccount
      Dim oDefault As Redemption.RDOStore
      Dim oStores As Redemption.RDOStores
      Dim ID As String
      Dim sStores As String = ""

      Try
        oStores = _rdSession.Stores
        oDefault = oStores.DefaultStore
        ID = oDefault.EntryID
        sStores = "Default store: " & oDefault.Name & " (" & GetStoreKindDescription(oDefault.StoreKind) & ")"
        oDefault = Nothing
        sStores &= vbNewLine

        If Outlook.MsSession Is Nothing = False Then

          oFolders = Outlook.MsSession.Folders

          For Each oFolder In oFolders
            With oFolder
              Try
                ' Entry IDs are compared through MAPI, because two different byte forms can name
                ' the same store.
                If _rdSession.CompareEntryIDs(oFolder.StoreID, ID) = False Then
                  If IsStoreLoaded(oFolder.StoreID) Then

                    oDefault = _rdSession.GetStoreFromID(oFolder.StoreID)

                    With oDefault
                      If ((.StoreKind = Redemption.TxStoreKind.skPstAnsi) OrElse _
                       (.StoreKind = Redemption.TxStoreKind.skPstUnicode)) AndAlso (Outlook.Version > 9) Then
                        oAcc = .StoreAccount
                        If oAcc IsNot Nothing Then
                          If (oAcc.AccountType = Redemption.rdoAccountType.atHTTP) OrElse _
                          (oAcc.AccountType = Redemption.rdoAccountType.atIMAP) OrElse _
                          (oAcc.AccountType = Redemption.rdoAccountType.atLDAP) Then
                            bSupported = True
                          Else
                            bSupported = False
                          End If
                        Else
                          bSupported = False
                        End If
                      Else
                        bSupported = False
                      End If

                      If Not bSupported Then
                        sStores &= .Name & " (" & GetStoreKindDescription(.StoreKind) & ")" & vbNewLine
                      End If

                    End With

                  End If
                End If
              Catch ex As Exception
              End Try
            End With
          Next
        End If

      Catch
      End Try
      Return sStores
    End Function

    ''' <summary>
    ''' Text for the support mail. Kinds not listed fall back to "unknown store type".
    ''' </summary>
    Private Function GetStoreKindDescription(ByVal StoreKind As Redemption.TxStoreKind) As String
      Dim desc As String

      Select Case StoreKind
        Case Redemption.TxStoreKind.skDelegateExchangeMailbox
          desc = "delegate Exchange mailbox"
        Case Redemption.TxStoreKind.skPrimaryExchangeMailbox
          desc = "primary Exchange mailbox"
        Case Redemption.TxStoreKind.skPstAnsi
          desc = "ANSI PST file"
        Case Redemption.TxStoreKind.skPstUnicode
          desc = "Unicode PST file"
        Case Redemption.TxStoreKind.skPublicFolders
          desc = "Exchange Public Folders store"
        Case Redemption.TxStoreKind.skUnknown
          desc = "unknown store type"
        Case Redemption.TxStoreKind.skBCM
          desc = "BCM"
        Case Redemption.TxStoreKind.skEAS
          desc = "EAS"
        Case Redemption.TxStoreKind.skHotmail
          desc = "Hotmail"
        Case Redemption.TxStoreKind.skIMAP4
          desc = "IMAP"
        Case Else
          desc = "unknown store type"

      End Select

      GetStoreKindDescription = desc

    End Function

    ''' <summary>
    ''' RDO Stores indexes start at 1. Any error gives False.
    ''' </summary>
    Private Function IsStoreLoaded(ByVal strStoreID As Object) As Boolean
      Dim oStores As Redemption.RDOStores
      Dim oStore As Redemption.RDOStore
      Dim nCount As Integer
      Dim i As Integer
      Dim sStoreId As String = ""

      Try
        oStores = _rdSession.Stores
        nCount = oStores.Count

        For i = 1 To nCount
          With oStores
            oStore = .Item(i)
            sStoreId = oStore.EntryID
            If _rdSession.CompareEntryIDs(sStoreId, CStr(strStoreID)) Then
              Return True
            End If
          End With
        Next

      Catch
      End Try

      Return False

    End Function

    ''' <summary>
    ''' Outlook's folder from its App Paths registry entry. Returns "" if the entry is missing.
    ''' </summary>
    Private Function GetOutlookInstallationFolder() As String
      Try
        Return CStr(PrideTor.Registry.GetValueString(PrideTor.Registry.LocaleMachine.Key, "Software\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE", "Path"))
      Catch
        Return ""
      End Try
    End Function

    ''' <summary>
    ''' Outlook UI language id, e.g. 1033. Returns "" on failure.
    ''' </summary>
    Private Function UILangID() As String
      Try
        Return _MsOutlookApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI).ToString
      Catch
        Return ""
      End Try
    End Function

    Private Function OutlookVersion() As String
      Try
        Return _MsOutlookApp.Version
      Catch
        Return ""
      End Try
    End Function

    Private Function WindowsVersion() As String
      Try
        Dim osInfo As OperatingSystem = Environment.OSVersion
        Return osInfo.VersionString
      Catch
        Return ""
      End Try
    End Function

    ''' <summary>
    ''' Descriptions of the connected COM add-ins, one per line. Returns "" on error.
    ''' </summary>
    Private Function ConnectedAddins() As String
      Dim sAddins As String = ""

      Try
        For Each addin As Office.COMAddIn In _MsOutlookApp.COMAddIns
          If addin.Connect Then
            sAddins &= vbNewLine & addin.Description
          End If
        Next
        sAddins &= vbNewLine
        Return sAddins
      Catch
        Return ""
      End Try
    End Function

    ''' <summary>
    ''' UserOnline runs before _olConnectMode is read, so the mode reflects this call. CStr gives
    ''' the numeric enum value, e.g. "User Online = True - _olConnectMode = 1".
    ''' </summary>
    Private Function OutlookModeAsString() As String
      Return "User Online = " & CStr(UserOnline()) & " - _olConnectMode = " & CStr(_olConnectMode)
    End Function

    ''' <summary>
    ''' Decides the online state per Outlook version and sets _olConnectMode. Version 9 reads
    ''' PR_STORE_OFFLINE of a primary Exchange default store. Version 10 uses Namespace.Offline.
    ''' Above 10, the mode depends on whether Exchange is present and on the server version. Other
    ''' versions count as offline with IllegalMode. Errors give False.
    ''' </summary>
    Private Function UserOnline() As Boolean
      Dim oStores As Redemption.RDOStores
      Dim oStore As Redemption.RDOStore
      Dim i As Integer
      Dim nCount As Integer
      Dim bIsOffline As Boolean = False
      Dim sExchangeVersion As String = ""

      Try

        ' Settings fuer Mischmodus so beizeiten vorsehen
        _olConnectMode = OL2003ConnectionMode.Online
        bIsOffline = False

        ' anpassung an mischmodus
        _ExchangePresent = False
        oStores = _rdSession.Stores
        nCount = oStores.Count

        For i = 1 To nCount
          Try
            oStore = CType(oStores.Item(i), Redemption.RDOStore)
            If oStore.StoreKind = Redemption.TxStoreKind.skDelegateExchangeMailbox _
            OrElse oStore.StoreKind = Redemption.TxStoreKind.skPrimaryExchangeMailbox _
            OrElse oStore.StoreKind = Redemption.TxStoreKind.skPublicFolders Then
              _ExchangePresent = True
              ' One Exchange store is enough to mark Exchange as present.
              Exit For
            End If
          Catch
          End Try
        Next

        If _ExchangePresent Then
          sExchangeVersion = GetExchangeVersion()
        End If

        With _rdSession.Stores.DefaultStore
          Select Case Outlook.Version
            Case 9
              ' Prüfung ob Offline
              ' Bei andere Stores, dann immer Online
              If .StoreKind = Redemption.TxStoreKind.skPrimaryExchangeMailbox Then
                bIsOffline = CBool(.Fields(PR_STORE_OFFLINE))
              ElseIf .StoreKind = Redemption.TxStoreKind.skPstAnsi _
              OrElse .StoreKind = Redemption.TxStoreKind.skPstUnicode Then
                bIsOffline = False
              End If

              ' Settings fuer Mischmodus so beizeiten vorsehen
              If bIsOffline Then _olConnectMode = OL2003ConnectionMode.Offline

            Case 10
              ' Exchange oder POP3
              ' 10.03.2010
              bIsOffline = _MsOutlookNs.Offline
              If bIsOffline AndAlso _ExchangePresent Then _olConnectMode = OL2003ConnectionMode.Offline

            Case Is > 10
              'Outlook 2007 Add-In must be used on Outlook 2007 (12.*).
              ' Exchange oder POP3
              bIsOffline = _MsOutlookNs.Offline
              If Not _ExchangePresent Then
                _olConnectMode = OL2003ConnectionMode.Online
              ElseIf _ExchangePresent AndAlso sExchangeVersion = "0.0.0.0" Then
                'Non-Exchange Profile
                If bIsOffline Then
                  _olConnectMode = OL2003ConnectionMode.Offline
                Else
                  _olConnectMode = OL2003ConnectionMode.CachedMode
                End If
              ElseIf bIsOffline Then
                _olConnectMode = OL2003ConnectionMode.IllegalMode
              End If

            Case Else
              _olConnectMode = OL2003ConnectionMode.IllegalMode
              bIsOffline = True

          End Select

        End With

        Return Not bIsOffline

      Catch
      End Try

    End Function


#Region " Exchange Version "

    Private Function GetExchangeVersion() As String
      Dim strText As String = ""
      Try
        strText = _rdSession.ExchangeMailboxServerVersion
      Catch
      End Try
      If strText Is Nothing _
      OrElse strText.Length = 0 Then
        Return "0.0.0.0"
      Else
        Return strText
      End If
    End Function

#End Region

  End Class
End Class
