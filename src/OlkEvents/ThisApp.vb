Option Explicit On

Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' OlkEvents' own part of the PrideTor pattern: the values the linked PrideTor classes read, the
''' keeper's registered callbacks and the handling of each wrapped explorer.
''' </summary>
Class ThisApp

  Friend Shared ReadOnly DisplayName As String = "OlkEvents"

#Region " Log "

  Friend Class Log
    Friend Shared ReadOnly MaxFileSize As Integer = 100 * 1024 '100 KB
    Friend Shared ReadOnly FileName As String = "error.txt"
    Friend Shared ReadOnly FilePath As String = PrideTor.Folder.GetFolderUserAppData()
  End Class

#End Region

#Region " Application "

  Friend Class Application

    ''' <summary>
    ''' The keeper whose callbacks are asked. Set by OlkEvents.Application before the explorers are
    ''' wrapped.
    ''' </summary>
    Friend Shared Keeper As OlkEvents.Application

    ''' <summary>
    ''' Set when the Close command lets Outlook close, so the explorers that close because of it
    ''' are not asked about again.
    ''' </summary>
    Friend Shared Closing As Boolean

    Friend Shared Sub Release()
      If Keeper IsNot Nothing Then
        Keeper.Quit()
        Keeper = Nothing
      End If
    End Sub

  End Class

#End Region

#Region " Explorer "

  Friend Class Explorer

    Private _MsExplorer As Outlook.Explorer

    Friend Sub New(ByVal VBExplorer As PrideTorOutlook.Explorer)
      _MsExplorer = VBExplorer.MsExplorer
    End Sub

    Friend Sub Activate(ByVal FirstActivation As Boolean)
    End Sub

    Friend Sub Deactivate()
    End Sub

    ''' <summary>
    ''' The window's cross: only the last explorer asks, as it is still counted while its Close
    ''' event runs. Minimize and Cancel open a new explorer on the same folder, so Outlook runs on.
    ''' </summary>
    Friend Sub Close()
      Try
        If Application.Keeper IsNot Nothing AndAlso Not Application.Closing AndAlso PrideTor.Outlook.GetExplorersCount() = 1 Then
          Dim Action As OlkEvents.Application.CloseResult = Application.Keeper.Ask(OlkEvents.Application.CloseRequest.adStop)
          If Action = OlkEvents.Application.CloseResult.Minimize OrElse Action = OlkEvents.Application.CloseResult.Cancel Then
            Dim NewExplorer As Outlook.Explorer = PrideTor.Outlook.MsOutlook.Explorers.Add(_MsExplorer.CurrentFolder)
            NewExplorer.Display()
            If Action = OlkEvents.Application.CloseResult.Minimize Then
              NewExplorer.WindowState = Outlook.OlWindowState.olMinimized
            End If
          End If
        End If
      Catch Exc As System.Exception
        PrideTor.Log.WriteErr(Err)
      Finally
        _MsExplorer = Nothing
      End Try
    End Sub

  End Class

#End Region

End Class
