Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Partial Class PrideTor

#Region " Dialogs "

  Friend Class FileDialog

    ' Path kann gefilter werden, damit immer das korrekte Verzeichnis besucht wird
    Friend Shared Function OpenFile(ByVal Fd As OpenFileDialog, Optional ByVal InitFullName As String = "", Optional ByVal ReturnUncPath As Boolean = True) As PrideTor.File
      ' Preselects the folder and name of InitFullName. With ReturnUncPath, a mapped drive path
      ' becomes its UNC form. Returns Nothing when the dialog is cancelled.
      Dim sFullName As String = ""
      Dim oFile As PrideTor.File = Nothing

      If InitFullName.Length > 0 Then
        oFile = New PrideTor.File(InitFullName)
        Fd.InitialDirectory = oFile.Directory.FullName
        Fd.FileName = oFile.Name
        oFile = Nothing
      End If

      If Fd.ShowDialog = DialogResult.OK Then
        sFullName = Fd.FileName
        If ReturnUncPath Then
          oFile = New PrideTor.File(sFullName)
          sFullName = PrideTor.UNCPath.GetUncPath(oFile.Directory.FullName)
          sFullName &= oFile.Name
        End If
        oFile = New PrideTor.File(sFullName)
      End If

      Return oFile

    End Function

  End Class

  ''' <summary>
  ''' Saves and restores a form's window state and bounds in the per-user AppSettings key, under the
  ''' form's Name.
  ''' </summary>
  Friend Class FormSize

    ''' <summary>
    ''' When nothing is stored yet, ResizeEnd runs once after loading to capture the current bounds.
    ''' </summary>
    Public Sub New(ByVal Fm As Form)
      _Form = Fm
      _CalledByNew = True
      LoadFormular()
      _CalledByNew = False
      If _DoCallResizeEnd Then
        _DoCallResizeEnd = False
        ResizeEnd(Nothing, EventArgs.Empty)
      End If
    End Sub

    ' Public Functions
    Public Sub SaveFormular()
      ' Stored as "state,left,top,width,height", e.g. "0,100,50,800,600".
      Dim sLoc As String = "{0},{1},{2},{3},{4}"
      Try
        sLoc = String.Format(sLoc, _WinState, _LastLeft, _LastTop, _LastWidth, _LastHeight)
        PrideTor.Registry.CurrentUser.AppSettings.SetValue(_Form.Name, sLoc)
      Catch ex As Exception
        Log.WriteErr(Err)
      End Try
    End Sub

    Public Sub LoadFormular()
      Dim sLoc() As String
      Dim nLeft As Integer
      Dim nTop As Integer
      Dim nWidth As Integer
      Dim nHeight As Integer
      Dim sData As String
      Dim Bounds As Rectangle
      Dim HWScreen As Screen

      Try
        _IgnoreEvent = True
        sData = PrideTor.Registry.CurrentUser.AppSettings.GetValueString(_Form.Name)
        If sData.Length Then
          sLoc = sData.Split(CChar(","))
          ' Any other field count is ignored, and the form keeps its designer position.
          If sLoc.Length = 5 Then
            ' FormKopf wird auf Bildschirm ausserhalb zurückgestellt
            nLeft = CInt(sLoc(1))
            nTop = CInt(sLoc(2))
            nWidth = CInt(sLoc(3))
            nHeight = CInt(sLoc(4))
            ' Get the Screen of the saved bounds
            HWScreen = Screen.FromRectangle(New Rectangle(nLeft, nTop, nWidth, nHeight))
            Bounds = HWScreen.WorkingArea
            ' Clamped to that screen's working area. For example, left 1500 with width 600 on an
            ' area from 0 to 1920 becomes 1320.
            If nLeft < Bounds.Left Then nLeft = Bounds.Left
            If (nLeft + nWidth) > Bounds.Right Then
              nLeft = Bounds.Right - nWidth
            End If
            If nTop < Bounds.Top Then nTop = Bounds.Top
            If (nTop + nHeight) > Bounds.Bottom Then
              nTop = Bounds.Bottom - nHeight
            End If
            _LastLeft = nLeft
            _LastTop = nTop
            _LastWidth = nWidth
            _LastHeight = nHeight
            _WinState = CInt(sLoc(0))
            _Form.Width = _LastWidth
            _Form.Height = _LastHeight
            _Form.Left = _LastLeft
            _Form.Top = _LastTop
            ' Keeps ResizeEnd from recording the bounds caused by this WindowState change. The
            ' next SizeChanged clears it, so it is set only when the state changes.
            _IgnoreState = _Form.WindowState <> CType(_WinState, FormWindowState)
            _Form.WindowState = CType(_WinState, FormWindowState)
          End If
        Else
          ' Startup-Position defaults from frm dimensions speichern
          If Not _CalledByNew Then
            _LastLeft = _Form.Left
            _LastTop = _Form.Top
            _LastWidth = _Form.Width
            _LastHeight = _Form.Height
            _WinState = CInt(_Form.WindowState)
          Else
            _DoCallResizeEnd = True
          End If
        End If
      Catch ex As Exception
        Log.WriteErr(Err)
      Finally
        _IgnoreEvent = False
      End Try
    End Sub

    ' Form Events
    Private Sub ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Form.ClientSizeChanged
      If _IgnoreEvent = False Then
        _WinState = CInt(_Form.WindowState)
      End If
    End Sub

    Private Sub _Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles _Form.FormClosed
      ' SaveFormular has already run in FormClosing when this clears the reference.
      _Form = Nothing
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles _Form.FormClosing
      Try
        SaveFormular()
      Catch ex As Exception
      End Try
    End Sub

    Private Sub ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Form.ResizeEnd
      If _IgnoreEvent = False AndAlso _IgnoreState = False Then
        Try
          _WinState = CInt(_Form.WindowState)
          _LastWidth = _Form.Width
          _LastHeight = _Form.Height
          ' The position is kept only in the Normal state, so a maximised or minimised form does
          ' not overwrite the restore position.
          If _WinState = FormWindowState.Normal Then
            _LastLeft = _Form.Left
            _LastTop = _Form.Top
          End If
        Catch ex As Exception
        End Try
      End If
    End Sub

    Private Sub SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Form.SizeChanged
      _IgnoreState = False
      If _IgnoreEvent = False Then
        _WinState = CInt(_Form.WindowState)
      End If
    End Sub

    ' States, Storages
    Private _LastLeft As Integer
    Private _LastTop As Integer
    Private _LastWidth As Integer
    Private _LastHeight As Integer
    Private _WinState As Integer
    Private _IgnoreEvent As Boolean = False
    Private _IgnoreState As Boolean = False
    Private _CalledByNew As Boolean = False
    Private _DoCallResizeEnd As Boolean = False

    ' Referenzen auf Fenster
    Private WithEvents _Form As System.Windows.Forms.Form = Nothing
  End Class

#End Region

End Class
