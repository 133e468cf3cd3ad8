''' <summary>
''' Each test starts and ends on a machine without OLKeeper's settings, licence and registry values.
''' </summary>
Public MustInherit Class FreshMachine
  Implements IDisposable

  Protected Sub New()
    OutlookSession.ClearMachine()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    OutlookSession.ClearMachine()
  End Sub

  ''' <summary>Writes settings.ini; "|" stands for a line break.</summary>
  Protected Shared Sub WriteSettings(ByVal Ini As String)
    IO.Directory.CreateDirectory(OutlookSession.CommonFolder)
    IO.File.WriteAllText(OutlookSession.SettingsFile, Ini.Replace("|", vbLf))
  End Sub
End Class
