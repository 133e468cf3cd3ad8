' Holds the add-in's fixed configuration and its glue into the host mail client's UI: names, the
' startup delay, log file settings, the legacy toolbar buttons and the Ribbon XML, and the
' handlers that Ribbon callbacks are routed to. Button ids are shared: the ids written into the
' Ribbon XML are the same strings that ButtonClick, GetEnabled and GetVisible switch on. Settings
' are loaded from an INI file into shared fields, and RibbonXml reads NoCommandbar, so Read has to
' run before the Ribbon is requested for the saved value to take effect. Explorer, Inspector and
' MailItem wrap host windows and items and find their outer wrappers again by key.
Option Explicit On

Imports OLKeeper4.PrideTorMenu

Class ThisApp

#Region " Global Variables "

  'do NOT change any values here

  'constants
  Friend Shared ReadOnly DisplayName As String = "OLKeeper"
  Friend Shared ReadOnly DisplayNamePrideTor As String = "PrideTor OLKeeper"
  Friend Shared ReadOnly ProjectId As String = "2005041"
  Friend Shared ReadOnly Homepage As String = "http://www.product-site.example/"
  Friend Shared ReadOnly WebShop As String = "http://www.product-site.example/products/olkeeper"
  Friend Shared ReadOnly SupportAddress As String = "support@product-site.example"
  Friend Shared ReadOnly IsRedemptionStandAlone As Boolean = False
  Friend Shared ReadOnly UseInspector As Boolean = False
  'use this to adjust the time that the Startup should be completed
  'Outlook's startup is very tricky:
  'Do NOT call Outlook commands or reference during the StartupComplete event. 
  'Otherwise the entire Outlook handling may become unstable and the .NET error that occurs can NOT be captured.
  'Therefore the delay time may not be too short. Which value is proper, can only be found with testing.
  'Use the ThisApp.AsyncStartupDelay to shorten this delay without loosing the try/catch abilities by using the background.
  Friend Shared ReadOnly AsyncStartupDelay As Integer = 1000


  'ThisApp specific global objects
  Friend Class StartupHandler

    Friend Event CompleteStartup()

    ''' <summary>
    ''' The timer runs for AsyncStartupDelay milliseconds (1000 here) after construction. This
    ''' pushes the real startup work out of the host's own startup event.
    ''' </summary>
    Dim WithEvents _Timer As New PrideTorTimer

    ''' <summary>
    ''' The timer starts in the constructor. A handler therefore has to be attached to
    ''' CompleteStartup before the delay runs out, or the event fires with no listener.
    ''' </summary>
    Friend Sub New()
      MyBase.New()
      _Timer.Start(AsyncStartupDelay, False, False)
    End Sub

    ''' <summary>
    ''' Any exception thrown by a CompleteStartup handler is caught and logged here, so it does not
    ''' escape the timer callback.
    ''' </summary>
    Private Sub _Timer_Elapsed() Handles _Timer.Elapsed
      Try
        RaiseEvent CompleteStartup()
      Catch Exc As Exception
        PrideTor.Log.WriteErr(Err)
      End Try
    End Sub

  End Class


#End Region

#Region " Log "

  Friend Class Log
    ''' <summary>
    ''' 100 * 1024 gives a limit of 102400 bytes.
    ''' </summary>
    Friend Shared ReadOnly MaxFileSize As Integer = 100 * 1024 '100 KB
    Friend Shared ReadOnly FileName As String = "error.txt"
    ''' <summary>
    ''' The log path is resolved once, when the class is first used, and is not looked up again.
    ''' </summary>
    Friend Shared ReadOnly FilePath As String = PrideTor.Folder.GetFolderUserAppData()
  End Class

#End Region

#Region " Menu "

  Friend Class Menu

    Friend Shared ReadOnly CommandbarName As String = ThisApp.DisplayName

    ''' <summary>
    ''' Returns the legacy toolbar buttons for a parent bar. An inspector bar gets an empty
    ''' collection. An explorer bar gets four caption-only buttons, whose numbers are resource tags
    ''' for GetResource (caption tag, then tooltip tag). About has no tooltip tag.
    ''' </summary>
    Friend Shared Function GetControls(ByVal Parent As PrideTorMenu.Commandbar) As Collection
      Dim Col As New Collection
      If Parent.IsInspector Then
      Else
        Col.Add(New PrideTorMenu.Button(Parent, "Settings", False, 2002, 2003, Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption))
        Col.Add(New PrideTorMenu.Button(Parent, "About", True, 2013, , Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption))
        Col.Add(New PrideTorMenu.Button(Parent, "License", False, 2017, 2018, Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption))
        Col.Add(New PrideTorMenu.Button(Parent, "Support", False, 2015, 2016, Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption))
      End If
      Return Col
    End Function

#Region " Ribbon UI "

    ''' <summary>
    ''' Builds the Ribbon XML only for the explorer Ribbon id, compared case-insensitively. Every
    ''' other id gets an empty string. Version 14 and later get the 2009 namespace and older
    ''' versions the 2006 one. The built-in close-and-log-off command is always routed to
    ''' MsoButtonClick, even when the tab is left out.
    ''' </summary>
    Friend Shared Function RibbonXml(ByVal RibbonID As String) As String
      Dim XmlString As String = ""
      Select Case RibbonID.ToLower()
        Case "microsoft.outlook.explorer"
        Case Else
          Return String.Empty
      End Select

      If PrideTor.Outlook.Version >= 14 Then
        XmlString = "<customUI xmlns='http://schemas.microsoft.com/office/2009/07/customui' onLoad='OnLoad'>"
      Else
        XmlString = "<customUI xmlns='http://schemas.microsoft.com/office/2006/01/customui' onLoad='OnLoad'>"
      End If
      XmlString &= "<commands>"
      XmlString &= "<command idMso='FileCloseAndLogOff' onAction='MsoButtonClick' />"
      XmlString &= "</commands>"
      ' The custom tab and its two groups are emitted only when NoCommandbar is False. With
      ' NoCommandbar True, the XML holds only the command override.
      If Not ThisApp.Settings.NoCommandbar Then 'Not Commandbar not needed.
        XmlString &= "<ribbon startFromScratch='false'>"
        XmlString &= "<tabs>"
        ' Resource text is placed inside single-quoted attributes without escaping, so a resource
        ' string must not contain an apostrophe or an angle bracket.
        XmlString &= "<tab id='PrideTor_2005041' label='" & GetResource(2000) & "'>"
        XmlString &= "<group id='OLKeeper' label='" & GetResource(2001) & "'>"

        ' These button ids ("Settings", "About", "License", "Support") must match the Case labels
        ' in ButtonClick, or a click does nothing.
        XmlString &= "<button id='Settings'"
        XmlString &= " label='" & GetResource(2002) & "'"
        XmlString &= " size='large'"
        XmlString &= " visible='true'"
        XmlString &= " enabled='true'"
        XmlString &= " onAction='MyButtonClick'"
        XmlString &= " imageMso='ControlsGallery'"
        XmlString &= " screentip='" & GetResource(2003) & "'"
        XmlString &= "/>"

        XmlString &= "</group>"

        XmlString &= "<group id='Tools' label='" & GetResource(2012) & "'>"

        XmlString &= "<button id='About'"
        XmlString &= " label='" & GetResource(2013) & "'"
        XmlString &= " size='normal'"
        XmlString &= " visible='true'"
        XmlString &= " onAction='MyButtonClick'"
        XmlString &= " imageMso='BrowseSelector'"
        XmlString &= "/>"

        XmlString &= "<button id='License'"
        XmlString &= " label='" & GetResource(2017) & "'"
        XmlString &= " size='normal'"
        XmlString &= " visible='true'"
        XmlString &= " onAction='MyButtonClick'"
        XmlString &= " imageMso='BrowseSelector'"
        XmlString &= " screentip='" & GetResource(2018) & "'"
        XmlString &= "/>"

        XmlString &= "<button id='Support'"
        XmlString &= " label='" & GetResource(2015) & "'"
        XmlString &= " size='normal'"
        XmlString &= " visible='true'"
        XmlString &= " onAction='MyButtonClick'"
        XmlString &= " imageMso='BrowseSelector'"
        XmlString &= " screentip='" & GetResource(2016) & "'"
        XmlString &= "/>"

        XmlString &= "</group>"
        XmlString &= "</tab></tabs>"
        XmlString &= "</ribbon>"
      End If
      XmlString &= "</customUI>"
      Return XmlString
    End Function

    ''' <summary>
    ''' Adds the language offset to the tag and looks up the sum. German texts sit at 2000-2019 and
    ''' English texts at 12000-12019. For example, tag 2002 with an offset of 0 gives
    ''' "Einstellungen", and with an offset of 10000 gives 12002, "Settings". A tag of 0 or an
    ''' unknown sum returns an empty string.
    ''' </summary>
    Friend Shared Function GetResource(ByVal Tag As Integer) As String
      Dim BaseId As Integer = 0
      Dim Ret As String = ""
      If Tag <> 0 Then
        BaseId = Tag + PrideTor.Language.Offset
        Select Case BaseId
          Case 2000
            Ret = "OLKeeper"
          Case 2001
            Ret = "OLKeeper"
          Case 2002
            Ret = "Einstellungen"
          Case 2003
            Ret = "OLKeeper verwalten"
          Case 2012
            Ret = "Extras"
          Case 2013
            Ret = "Info"
          Case 2014
            Ret = "Hilfe"
          Case 2015
            Ret = "Support"
          Case 2016
            Ret = "Eine E-Mail an den Produktsupport senden."
          Case 2017
            Ret = "Lizenzverwaltung"
          Case 2018
            Ret = "Eine Produktlizenz einfach installieren oder bestellen."
          Case 2019
            Ret = "Hier werden die Programmfunktionen erklärt."


          Case 12000
            Ret = "OLKeeper"
          Case 12001
            Ret = "OLKeeper"
          Case 12002
            Ret = "Settings"
          Case 12003
            Ret = "Manage OLKeeper"
          Case 12012
            Ret = "Tools"
          Case 12013
            Ret = "About"
          Case 12014
            Ret = "Help"
          Case 12015
            Ret = "Support"
          Case 12016
            Ret = "Contact the product support by e-mail."
          Case 12017
            Ret = "License Management"
          Case 12018
            Ret = "Easily install or order a product license."
          Case 12019
            Ret = "The program features are explained here."


          Case Else

        End Select
      End If
      Return Ret
    End Function


    ''' <summary>
    ''' Runs the action for the clicked control id. Unknown ids are ignored. Cancel is set only for
    ''' the close-and-log-off command; for all other ids it stays as the caller passed it.
    ''' </summary>
    Friend Shared Sub ButtonClick(ByVal Control As Microsoft.Office.Core.IRibbonControl, Optional ByRef Cancel As Boolean = False)
      Select Case Control.Id
        Case "About"
          Dim Form As New PrideTorAboutForm
          Form.Display()
        Case "License"
          Dim LicenseForm As New PrideTorLicenseForm
          ' The license manager may return a mail to show. Nothing means there is nothing more to
          ' do.
          Dim SupportMail As PrideTor.Support.SupportMail = LicenseForm.DisplayLicenseManager()
          If SupportMail IsNot Nothing Then
            SupportMail.Display()
          End If
        Case "Support"
          Dim SupportRequest = New PrideTor.Support()
          ' Builds a support request from the license and customer info with an empty third
          ' argument. It is shown only when a mail object comes back.
          Dim SupportMail As PrideTor.Support.SupportMail = SupportRequest.CreateSupportRequest(PrideTorLicense.License.GetLicenseInfo(), PrideTorLicense.License.GetCustomerInfo(), "")
          If SupportMail IsNot Nothing Then
            SupportMail.Display()
          End If
        Case "Settings"
          Dim Form As New frmOption
          Form.Display()
        Case "FileCloseAndLogOff"
          ' CR starts as Close and is handed to the close handler, which may change it.
          ' ThisApp.Application.Init must have run first, or CloseEvent is Nothing.
          Dim CR As ThisApp.Settings.ClickResult = ThisApp.Settings.ClickResult.Close
          Try
            ThisApp.Application.CloseEvent.CloseButtonClicked(CR)
          Catch Exc As Exception
            Throw Exc
          Finally
            ' This is in Finally, so Cancel is set even when the handler throws. Any result other
            ' than Close (Minimize or Prompt) cancels the built-in command.
            If CR <> ThisApp.Settings.ClickResult.Close Then
              Cancel = True
            Else
              Cancel = False
            End If
          End Try
      End Select
    End Sub

    ''' <summary>
    ''' Only the "Settings" control reports enabled. Every other id, including About, License and
    ''' Support, reports False to any Ribbon getEnabled callback routed here.
    ''' </summary>
    Friend Shared Function GetEnabled(ByVal Control As Microsoft.Office.Core.IRibbonControl) As Boolean
      Select Case Control.Id
        Case "Settings"
          Return True
        Case Else
          Return False
      End Select
    End Function

    Friend Shared Function GetLabel(ByVal Control As Microsoft.Office.Core.IRibbonControl) As String
      Select Case Control.Id
        Case ""
          Return ""
      End Select
      Return String.Empty
    End Function

    Friend Shared Function GetTogglePressed(ByVal Control As Microsoft.Office.Core.IRibbonControl) As Boolean
      Select Case Control.Id
        Case ""
          Return True
        Case Else
          Return False
      End Select
    End Function

    ''' <summary>
    ''' Visibility follows the same rule as GetEnabled: only "Settings" returns True.
    ''' </summary>
    Friend Shared Function GetVisible(ByVal Control As Microsoft.Office.Core.IRibbonControl) As Boolean
      Select Case Control.Id
        Case "Settings"
          Return True
        Case Else
          Return False
      End Select
    End Function

    Friend Shared Sub TextboxChange(ByVal Control As Microsoft.Office.Core.IRibbonControl, ByVal Text As String)
      Select Case Control.Id
        Case ""
      End Select
    End Sub

    ''' <summary>
    ''' Only a control with an empty id ends up pressed. Every other toggle is forced to unpressed,
    ''' whatever state it had before.
    ''' </summary>
    Friend Shared Sub ToggleButtonClick(ByVal Control As Microsoft.Office.Core.IRibbonControl, ByRef pressed As Boolean)
      Select Case Control.Id
        Case ""
          pressed = True
        Case Else
          pressed = False
      End Select
    End Sub

#End Region

  End Class

#End Region

#Region " Application "

  Friend Class Application
    ''' <summary>
    ''' This is Nothing until Init runs and again after Release. Callers of CloseEvent must allow
    ''' for that.
    ''' </summary>
    Private Shared _CloseEvent As CloseEvent
    Friend Shared ReadOnly Property CloseEvent() As CloseEvent
      Get
        Return _CloseEvent
      End Get
    End Property

    Friend Shared Sub Init()
      _CloseEvent = New CloseEvent
    End Sub

    ''' <summary>
    ''' Safe to call more than once. Once the field is cleared, later calls skip the Dispose.
    ''' </summary>
    Friend Shared Sub Release()
      If _CloseEvent IsNot Nothing Then
        _CloseEvent.Dispose()
        _CloseEvent = Nothing
      End If
    End Sub

  End Class

#End Region

#Region " Settings "

  Friend Class Settings
    Private Const INI_NAME As String = "settings.ini"

    ''' <summary>
    ''' The folder is joined directly to INI_NAME with no separator, so this path must already end
    ''' in one.
    ''' </summary>
    Private Shared _Path As String = PrideTor.Folder.GetFolderCommonAppData()

    ''' <summary>
    ''' Both buttons default to Prompt. They keep that value when the INI file or the key is
    ''' missing.
    ''' </summary>
    Friend Shared CloseButton As ClickResult = ClickResult.Prompt
    Friend Shared CrossButton As ClickResult = ClickResult.Prompt

    Friend Shared ShowExplorerCommandbar As Boolean = True
    Friend Shared NoCommandbar As Boolean = False

    Private Shared _DebugMode As Boolean = False

    Friend Enum ClickResult
      Close
      Minimize
      Prompt
    End Enum

    ''' <summary>
    ''' Reads the "default" section (the two button results) and the "common" section (the flags)
    ''' when the file exists. An empty value leaves the current field unchanged. Any exception is
    ''' logged and the fields keep whatever values were already set.
    ''' </summary>
    Friend Shared Sub Read()
      Try
        Dim INI_Folder As String = _Path
        Dim INI_Pfad As String = INI_Folder & INI_NAME

        Dim Datei As New PrideTor.File(INI_Pfad)

        If Datei.Exists Then
          Dim Section As String = "default"
          Dim Value As String = ""

          Value = PrideTor.IniFile.ReadSetting(INI_Pfad, Section, "CloseButton")
          If Value.Length <> 0 Then
            Select Case Value
              ' The stored numbers 0, 1 and 2 map to Close, Minimize and Prompt. Any other number,
              ' such as 5, falls back to Prompt.
              Case ClickResult.Close, ClickResult.Minimize, ClickResult.Prompt
                CloseButton = CType(CInt(Value), ClickResult)
              Case Else
                CloseButton = ClickResult.Prompt
            End Select
          End If

          Value = PrideTor.IniFile.ReadSetting(INI_Pfad, Section, "CrossButton")
          If Value.Length <> 0 Then
            Select Case Value
              Case ClickResult.Close, ClickResult.Minimize, ClickResult.Prompt
                CrossButton = CType(CInt(Value), ClickResult)
              Case Else
                CrossButton = ClickResult.Prompt
            End Select
          End If


          Section = "common"

          Value = PrideTor.IniFile.ReadSetting(INI_Pfad, Section, "DebugMode")
          If Value.Length <> 0 Then
            _DebugMode = PrideTor.Convert.StringToBool(Value)
          End If

          Value = PrideTor.IniFile.ReadSetting(INI_Pfad, Section, "ShowExplorerCommandbar")
          If Value.Length <> 0 Then
            ShowExplorerCommandbar = PrideTor.Convert.StringToBool(Value)
          End If

          Value = PrideTor.IniFile.ReadSetting(INI_Pfad, Section, "NoCommandbar")
          If Value.Length <> 0 Then
            NoCommandbar = PrideTor.Convert.StringToBool(Value)
          End If

        End If
      Catch Exc As Exception
        PrideTor.Log.WriteErr(Err)
      End Try

    End Sub

    ''' <summary>
    ''' Creates the folder, then writes every setting. Enums are written as their numbers (Prompt
    ''' becomes "2"), which Read turns back with CInt. Unlike Read, this has no Try, so a failure
    ''' reaches the caller.
    ''' </summary>
    Friend Shared Sub Write()
      Dim INI_Folder As String = _Path
      Dim INI_Pfad As String = INI_Folder & INI_NAME
      Dim OrdnerOrginalDaten As New PrideTor.Directory(INI_Folder)
      OrdnerOrginalDaten.Create()

      Dim Section As String = "default"
      PrideTor.IniFile.WriteSetting(INI_Pfad, Section, "CloseButton", CStr(CloseButton), True)
      PrideTor.IniFile.WriteSetting(INI_Pfad, Section, "CrossButton", CStr(CrossButton), True)

      Section = "common"
      ' Booleans go through Misc.Abs before CStr, because CStr(True) on its own yields "True"
      ' rather than a number.
      PrideTor.IniFile.WriteSetting(INI_Pfad, Section, "DebugMode", CStr(PrideTor.Misc.Abs(DebugMode)), True)
      PrideTor.IniFile.WriteSetting(INI_Pfad, Section, "ShowExplorerCommandbar", CStr(PrideTor.Misc.Abs(ShowExplorerCommandbar)), True)
      PrideTor.IniFile.WriteSetting(INI_Pfad, Section, "NoCommandbar", CStr(PrideTor.Misc.Abs(NoCommandbar)), True)
    End Sub

    ''' <summary>
    ''' True when the current user cannot create or edit settings.ini in the common folder. Callers
    ''' can check this before calling Write.
    ''' </summary>
    Friend Shared Function IsReadOnly() As Boolean
      Return Not PrideTor.Folder.UserCanCreateOrEditFile(_Path, INI_NAME)
    End Function

    Friend Shared ReadOnly Property DebugMode() As Boolean
      Get
        Return _DebugMode
      End Get
    End Property

  End Class

#End Region

#Region " Explorer "

  Friend Class Explorer

    ''' <summary>
    ''' Holds the host explorer so its events can be handled. Close clears it, and no reference
    ''' survives into a later Activate.
    ''' </summary>
    Private WithEvents _MsExplorer As Microsoft.Office.Interop.Outlook.Explorer
    Private _Key As String = ""

    Friend Sub New(ByVal VBExplorer As PrideTorOutlook.Explorer)
      _MsExplorer = VBExplorer.MsExplorer
      _Key = VBExplorer.Key
      InvalidateControls()
    End Sub

    ''' <summary>
    ''' Each activation refreshes the controls, whether or not it is the first. FirstActivation is
    ''' not used.
    ''' </summary>
    Friend Sub Activate(ByVal FirstActivation As Boolean)
      InvalidateControls()
    End Sub

    Friend Sub Deactivate()
      Try
      Catch Exc As System.Exception
      End Try
    End Sub

    Friend Sub Close()
      Try
        _MsExplorer = Nothing
      Catch Exc As System.Exception
      End Try
    End Sub

    Private Sub InvalidateControls()
      Try
        ' Parent can return Nothing when the key is no longer registered. The method then exits
        ' quietly.
        Dim VbExplorer As PrideTorOutlook.Explorer = Parent()
        If VbExplorer Is Nothing Then Exit Sub
        If PrideTor.Outlook.Version >= 14 Then 'Outlook 14 and higher: Use Ribbon-UI
        Else
          If VbExplorer.CommandbarCreated Then
          End If
        End If
      Catch Exc As System.Exception
        PrideTor.Log.WriteErr(Err)
      End Try
    End Sub

    ''' <summary>
    ''' Looks up the outer wrapper by the key copied in the constructor, instead of keeping a direct
    ''' reference to it.
    ''' </summary>
    Friend Function Parent() As PrideTorOutlook.Explorer
      Return PrideTorOutlook.Explorers.Item(_Key)
    End Function

  End Class

#End Region

#Region " Inspector "

  Friend Class Inspector

    Private WithEvents _MsInspector As Microsoft.Office.Interop.Outlook.Inspector
    Private _Item As PrideTor.IOutlookItem
    Private _Key As String = ""

    ''' <summary>
    ''' Wraps only mail items, passing on the key. Nothing in, or any other item type, returns
    ''' Nothing.
    ''' </summary>
    Friend Shared Function CreateChild(ByVal obj As Object, ByVal key As String) As PrideTor.IOutlookItem
      If obj Is Nothing Then
        Return Nothing
      End If
      Dim olkObj As PrideTor.IOutlookItem = Nothing
      If TypeOf obj Is Microsoft.Office.Interop.Outlook.MailItem Then
        olkObj = New ThisApp.MailItem(CType(obj, Microsoft.Office.Interop.Outlook.MailItem), key)
      Else
      End If
      Return olkObj
    End Function

    ''' <summary>
    ''' Keeps the host inspector, the wrapped item and the key. Close clears the inspector and the
    ''' item.
    ''' </summary>
    Friend Sub New(ByVal VBInspector As PrideTorOutlook.Inspector, ByVal CurrItem As PrideTor.IOutlookItem)
      _MsInspector = VBInspector.MsInspector
      _Item = CurrItem
      _Key = VBInspector.Key
      InvalidateControls()
    End Sub

    Friend Sub Activate(ByVal FirstActivation As Boolean)
      InvalidateControls()
    End Sub

    Friend Sub Deactivate()
      Try
      Catch Exc As System.Exception
      End Try
    End Sub

    Friend Sub Close()
      Try
        _Item = Nothing
        _MsInspector = Nothing
      Catch Exc As System.Exception
      End Try
    End Sub

    Private Sub InvalidateControls()
      Try
      Catch Exc As System.Exception
        PrideTor.Log.WriteErr(Err)
      End Try
    End Sub

    ''' <summary>
    ''' Resolves the outer inspector wrapper by key, the same way Explorer.Parent does.
    ''' </summary>
    Friend Function Parent() As PrideTorOutlook.Inspector
      Return PrideTorOutlook.Inspectors.Item(_Key)
    End Function

  End Class

#End Region

#Region " MailItem "

  ''' <summary>
  ''' Pairs a host mail item with its inspector key and exposes it through the shared item
  ''' interface.
  ''' </summary>
  Friend Class MailItem
    Implements PrideTor.IOutlookItem

    Private WithEvents _MsItem As Microsoft.Office.Interop.Outlook.MailItem
    Private _Key As String = ""

    Friend Sub New(ByVal obj As Microsoft.Office.Interop.Outlook.MailItem, ByVal key As String)
      _MsItem = obj
      _Key = key
    End Sub

    ''' <summary>
    ''' Returns the underlying interop mail item as Object. Callers must cast it back before using
    ''' mail members.
    ''' </summary>
    Public ReadOnly Property MsItem As Object Implements PrideTor.IOutlookItem.MsItem
      Get
        Return Me._MsItem
      End Get
    End Property
  End Class

#End Region

End Class
