Option Explicit On

''' <summary>
''' Raises Elapsed Interval milliseconds after Start: once, or every Interval with AutoReset. It is
''' raised on the thread that called Start, through that thread's message loop, so a handler may
''' show dialogs; with Background it is raised on a thread of the pool instead.
''' </summary>
Friend Class PrideTorTimer

  Friend Event Elapsed()

  Private WithEvents _Timer As New System.Windows.Forms.Timer
  Private _BackgroundTimer As System.Threading.Timer
  Private _AutoReset As Boolean

  Friend Sub Start(ByVal Interval As Integer, ByVal AutoReset As Boolean, ByVal Background As Boolean)
    _AutoReset = AutoReset
    If Background Then
      _BackgroundTimer = New System.Threading.Timer(Sub(State) RaiseEvent Elapsed(), Nothing, Interval, If(AutoReset, Interval, System.Threading.Timeout.Infinite))
    Else
      _Timer.Interval = Interval
      _Timer.Start()
    End If
  End Sub

  Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer.Tick
    If Not _AutoReset Then _Timer.Stop()
    RaiseEvent Elapsed()
  End Sub

End Class
