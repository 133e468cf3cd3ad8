' Registers a close handler with a shared OlkEvents.Application and decides the result whenever a
' close is requested. CloseEvent builds that shared object on first construction, adds a
' CloseEventHandler callback keyed by the display name, and removes it on Dispose.
' CloseEventHandler.BeforeClose picks the result from the licence state, which button asked to
' close and the user's settings, and falls back to a dialog.
Imports OLKeeper4.PrideTor.Log

Class CloseEvent
    Implements IDisposable

    ''' <summary>
    ''' Shared by every CloseEvent, so it is built only once, and a Dispose on any instance clears
    ''' it for all of them.
    ''' </summary>
    Private Shared m_Keeper As OlkEvents.Application

    Protected disposed As Boolean = False

    Friend Sub CloseButtonClicked(ByRef Result As OlkEvents.Application.CloseResult)
        ' Does nothing once Dispose has cleared the shared object.
        If m_Keeper IsNot Nothing Then m_Keeper.CloseButtonClicked(Result)
    End Sub

    Friend Sub New()
        If m_Keeper Is Nothing Then
            m_Keeper = New OlkEvents.Application(PrideTor.Outlook.MsOutlook, Nothing, PrideTor.Language.LangId)
        End If

        ' Name, handler, licence version name, password and debug mode, in the order OlkEvents
        ' reads them.
        m_Keeper.AddPrideTorCallback(New Object() {ThisApp.DisplayName, New CloseEventHandler(),
            PrideTorLicense.License.AppRunsAsVersionName, modPwd.GetP, ThisApp.Settings.DebugMode})
    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not disposed Then
            If disposing Then
                Try
                    If m_Keeper IsNot Nothing Then
                        m_Keeper.RemoveCallback(ThisApp.DisplayName)
                    End If
                Catch ex As Exception
                    WriteErr(Err)
                Finally
                    ' Runs even when RemoveCallback throws, so the shared object is always dropped
                    ' and later CloseButtonClicked calls do nothing.
                    m_Keeper = Nothing
                End Try
            End If
        End If
        disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

Public Class CloseEventHandler
    Implements OlkEvents.IOutlookClose

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub BeforeClose(CloseRequestedBy As OlkEvents.Application.CloseRequest, ByRef Action As OlkEvents.Application.CloseResult) Implements OlkEvents.IOutlookClose.BeforeClose

        Try
            Action = OlkEvents.Application.CloseResult.contCANCEL

            Dim IsDemoExpired As Boolean = PrideTorLicense.License.IsDemoStillExpiredOrLocked(True, False, False)
            If IsDemoExpired Then
                Action = OlkEvents.Application.CloseResult.adStop
                Exit Sub
            End If

            Dim res As ThisApp.Settings.ClickResult
            ' Maps the requester to a setting: adClose reads CloseButton, adStop reads
            ' CrossButton, and any other request falls back to Prompt.
            Select Case CloseRequestedBy
                Case OlkEvents.Application.CloseRequest.adClose
                    res = ThisApp.Settings.CloseButton
                Case OlkEvents.Application.CloseRequest.adStop
                    res = ThisApp.Settings.CrossButton
                Case Else
                    res = ThisApp.Settings.ClickResult.Prompt
            End Select

            Select Case res
                Case ThisApp.Settings.ClickResult.Close
                    Action = OlkEvents.Application.CloseResult.adSave
                Case ThisApp.Settings.ClickResult.Minimize
                    Action = OlkEvents.Application.CloseResult.adMinimize
                ' Prompt and any other setting show frmClose and take whatever result the user
                ' clicked.
                Case Else
                    Dim frmC As New frmClose
                    frmC.Display()
                    Action = frmC.ActionClicked
            End Select

        Catch ex As Exception
            ' Any failure, including one inside the dialog, ends with adStop and is logged.
            Action = OlkEvents.Application.CloseResult.adStop
            WriteErr(Err)
        End Try
    End Sub

    Public Sub Quit() Implements OlkEvents.IOutlookClose.Quit

    End Sub
End Class
