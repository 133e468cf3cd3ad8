Imports System.Reflection
Imports Ol = Microsoft.Office.Interop.Outlook

''' <summary>
''' Starts the stand-in Outlook with OLKeeper in this process, as Outlook.exe does, after clearing
''' what a new process would not have: the shared state of the add-in and of OlkEvents.
''' </summary>
Friend Class OutlookSession
  Implements IDisposable

  Friend Shared ReadOnly CommonFolder As String = "/usr/share/PrideTor/OLKeeper/"
  Friend Shared ReadOnly SettingsFile As String = CommonFolder & "settings.ini"

  Friend ReadOnly Host As OutlookStandIn.Host

  ''' <summary>The mail that the stand-in Outlook shows last, or Nothing.</summary>
  Friend Shared Function ShownMail() As Ol.MailItem
    Return Application.OpenForms.Cast(Of Form).Select(Function(f) f.Tag).OfType(Of Ol.MailItem).LastOrDefault()
  End Function

  ''' <summary>A fresh machine: no settings, licence or registry values.</summary>
  Friend Shared Sub ClearMachine()
    If IO.Directory.Exists(CommonFolder) Then IO.Directory.Delete(CommonFolder, True)
    Using Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\PrideTor\OLKeeper\Settings\")
      For Each Name As String In Key.GetValueNames()
        Key.DeleteValue(Name)
      Next
    End Using
  End Sub

  Friend Sub New(Optional ByVal Version As String = "16.0", Optional ByVal Language As Integer = 1031)
    Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_VERSION", Version)
    Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_LANGUAGE", CStr(Language))
    ResetSharedState(GetType(OLKeeper4.Connect).Assembly)
    ResetSharedState(GetType(OlkEvents.Application).Assembly)
    Host = New OutlookStandIn.Host(GetType(OLKeeper4.Connect).Assembly)
    PumpUntil(Function() OLKeeper4.ThisApp.Application.CloseEvent IsNot Nothing)
  End Sub

  Friend ReadOnly Property Explorer As Ol.Explorer
    Get
      Return Host.Application.ActiveExplorer()
    End Get
  End Property

  ''' <summary>The button of the ribbon or the toolbar with that text, as the user sees it.</summary>
  Friend Function RibbonButton(ByVal Id As String) As Button
    Return Explorer.Window.Ribbon.Controls.OfType(Of Button).First(Function(b) b.Name = Id)
  End Function

  ''' <summary>
  ''' Runs Action on the first shown form of type T, from the message loop that shows it, until the
  ''' returned timer is disposed.
  ''' </summary>
  Friend Shared Function WhenShown(Of T As Form)(ByVal Action As Action(Of T), Optional ByVal TypeName As String = Nothing) As IDisposable
    Dim Timer As New Timer With {.Interval = 50}
    AddHandler Timer.Tick, Sub()
                             Dim Shown As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso (TypeName Is Nothing OrElse f.GetType().Name = TypeName))
                             If Shown Is Nothing Then Exit Sub
                             Timer.Stop()
                             Action(Shown)
                           End Sub
    Timer.Start()
    Return Timer
  End Function

  ''' <summary>
  ''' Moves the trial's first run back by Days, through the licence code's own version-info storage,
  ''' which the next start reads.
  ''' </summary>
  Friend Shared Sub MoveTrialStartBack(ByVal Days As Integer)
    OLKeeper4.PrideTorLicense.License.AppFirstInstalled.AppFirstRun = Today.AddDays(-Days)
    GetType(OLKeeper4.PrideTorLicense.License).GetMethod("WriteVersionInfo", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {Nothing, True})
  End Sub

  Friend Shared Sub PumpUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 20)
    Dim Until As Date = Now.AddSeconds(Seconds)
    Do Until Condition()
      If Now > Until Then Throw New TimeoutException()
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    Loop
  End Sub

  ''' <summary>Sets every shared field to its default, then runs the type initializers again.</summary>
  Friend Shared Sub ResetSharedState(ByVal Asm As Assembly)
    Dim Types As Type() = Asm.GetTypes().Where(Function(t) Not t.IsGenericTypeDefinition).ToArray()
    For Each T As Type In Types
      For Each F As FieldInfo In T.GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
        If Not F.IsLiteral Then F.SetValue(Nothing, If(F.FieldType.IsValueType, Activator.CreateInstance(F.FieldType), Nothing))
      Next
    Next
    ' Twice, so that an initializer that reads another type's shared value sees it set.
    For Pass As Integer = 1 To 2
      For Each T As Type In Types
        If T.TypeInitializer IsNot Nothing Then T.TypeInitializer.Invoke(Nothing, Nothing)
      Next
    Next
  End Sub

  ''' <summary>Ends Outlook without asking the add-in: the windows go, as when the process ends.</summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
      Open.Dispose()
    Next
    Application.DoEvents()
  End Sub

End Class
