Option Explicit On


Partial Class PrideTor
  ''' <summary>
  ''' Win32 window helpers that take Integer handles and use ANSI API declarations.
  ''' </summary>
  Friend Class Window

#Region " Enums, Structures "

    Friend Structure POINTAPI
      Friend x As Integer
      Friend y As Integer
    End Structure

    Friend Structure RECT
      Friend Left As Integer
      Friend Top As Integer
      Friend Right As Integer
      Friend Bottom As Integer
    End Structure

    ''' <summary>
    ''' Flags for mouse_event. They can be combined with Or.
    ''' </summary>
    Friend Const MOUSEEVENTF_LEFTDOWN As Integer = &H2
    Friend Const MOUSEEVENTF_LEFTUP As Integer = &H4
    Friend Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20
    Friend Const MOUSEEVENTF_MIDDLEUP As Integer = &H40
    Friend Const MOUSEEVENTF_MOVE As Integer = &H1
    Friend Const MOUSEEVENTF_ABSOLUTE As Integer = &H8000
    Friend Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8
    Friend Const MOUSEEVENTF_RIGHTUP As Integer = &H10

    Private Const VK_RETURN As Integer = &HD
    Private Const VK_SHIFT As Integer = &H10
    Private Const VK_CONTROL As Integer = &H11

    ''' <summary>
    ''' BM_CLICK makes a button behave as if it were clicked.
    ''' </summary>
    Private Const BM_CLICK As Integer = &HF5
    Private Const GW_HWNDFIRST As Short = 0
    Private Const GW_HWNDLAST As Short = 1
    Private Const GW_HWNDNEXT As Short = 2
    Private Const GW_HWNDPREV As Short = 3
    Private Const GW_OWNER As Short = 4
    Private Const GW_CHILD As Short = 5
    Private Const GW_MAX As Short = 5
    Private Const GWL_HWNDPARENT As Short = (-8)
    Private Const EM_GETSEL As Integer = &HB0
    Private Const EM_REPLACESEL As Integer = &HC2
    Private Const EM_SETSEL As Integer = &HB1
    Private Const EM_GETMODIFY As Integer = &HB8
    Private Const EM_SETMODIFY As Integer = &HB9
    Private Const WM_GETTEXTLENGTH As Integer = &HE
    Private Const WM_GETTEXT As Integer = &HD
    Private Const WM_SETTEXT As Integer = &HC
    Private Const WM_WININICHANGE As Integer = &H1A
    ''' <summary>
    ''' Same value as WM_WININICHANGE, because Windows uses one message id for both.
    ''' </summary>
    Private Const WM_SETTINGCHANGE As Integer = &H1A
    Private Const WM_SETREDRAW As Integer = &HB
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Friend Const HWND_TOP As Short = 0
    Friend Const HWND_TOPMOST As Integer = (-1)
    Friend Const HWND_NOTOPMOST As Integer = (-2)
    ''' <summary>
    ''' Target that sends a message to all top-level windows.
    ''' </summary>
    Friend Const HWND_BROADCAST As Integer = &HFFFF&
    Friend Const SWP_NOACTIVATE As Integer = &H10
    Friend Const SWP_SHOWWINDOW As Integer = &H40
    Friend Const SWP_HIDEWINDOW As Integer = &H80
    Friend Const SWP_NOMOVE As Integer = &H2
    Friend Const SWP_NOSIZE As Integer = &H1

    Private Const LB_GETCARETINDEX As Integer = &H19F
    Private Const LB_GETITEMRECT As Integer = &H198
    Private Const LB_GETCOUNT As Integer = &H18B

#End Region

#Region " API Calls, Declares "

    ''' <summary>
    ''' Handles and lengths are 32-bit Integers. Strings are passed as ANSI text.
    ''' </summary>
    Private Declare Function _FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function GetClassNameA Lib "user32" Alias "GetClassNameA" (ByVal hWnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function GetCursorPosA Lib "user32" Alias "GetCursorPos" (ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function GetDesktopWindowA Lib "user32" Alias "GetDesktopWindow" () As Integer
    Private Declare Function GetFocusA Lib "user32" Alias "GetFocus" () As Integer
    Private Declare Function GetForegroundWindowA Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function GetParentA Lib "user32" Alias "GetParent" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetWindowRectA Lib "user32" Alias "GetWindowRect" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Function GetWindowTextA Lib "user32" Alias "GetWindowTextA" (ByVal hWnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function IsWindowA Lib "user32" Alias "IsWindow" (ByVal hWnd As Integer) As Integer
    Private Declare Function IsWindowVisibleA Lib "user32" Alias "IsWindowVisible" (ByVal hWnd As Integer) As Integer
    Private Declare Function LockWindowUpdateA Lib "user32" Alias "LockWindowUpdate" (ByVal hwndLock As Integer) As Integer
    Private Declare Sub MouseEvent Lib "user32" Alias "mouse_event" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)
    Private Declare Sub KeyboardEvent Lib "user32" Alias "keybd_event" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    Private Declare Function PostMessageByLong Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function SetFocusA Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function SetForegroundWindowA Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As Integer) As Integer
    Private Declare Function SendMessageByLongA Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function SendMessageByStringA Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Private Declare Function SendMessageByRefStringA Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As String) As Integer
    Private Declare Function SetParentA Lib "user32" Alias "SetParent" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Private Declare Function SetWindowLongEx Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function SetWindowPosA Lib "user32" Alias "SetWindowPos" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Sub SleepA Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    Private Declare Function FlashWindowA Lib "user32" Alias "FlashWindow" (ByVal hWnd As Integer, ByVal bInvert As Integer) As Integer

#End Region

#Region " Window/Dialog related "

    ''' <summary>
    ''' SendMessage waits until the button has processed the click, including any dialog the click
    ''' opens.
    ''' </summary>
    Friend Shared Function ButtonClick(ByVal lHwnd As Integer) As Integer
      If IsWindowA(lHwnd) Then
        Return SendMessageByLongA(lHwnd, BM_CLICK, 0, 0)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' PostMessage queues the click and returns at once. Its return value only says whether the
    ''' message was queued.
    ''' </summary>
    Friend Shared Function ButtonClickAsyn(ByVal lHwnd As Integer) As Integer
      If IsWindowA(lHwnd) Then
        Return PostMessageByLong(lHwnd, BM_CLICK, 0, 0)
      End If
      Return 0
    End Function

    'Suchen nach dem Klassennamen, der gleich sFind ist
    Friend Shared Function FindChildClassName(ByVal lHwnd As Integer, ByVal sFind As String) As Integer
      ' Only direct children are scanned, not deeper levels. Class names compare without regard to
      ' case. Returns 0 when none matches.
      Dim lFind As Integer = GetWindow(lHwnd, GW_CHILD)

      If lFind Then
        sFind = sFind.ToLower
        Do
          If GetClassName(lFind).ToLower = sFind Then Exit Do
          lFind = GetWindow(lFind, GW_HWNDNEXT)
        Loop Until lFind = 0
      End If

      Return lFind

    End Function

    'Suchen nach dem Fenster-Text, der gleich oder ähnlich sFind ist
    Friend Shared Function FindChildWindowText(ByVal lHwnd As Integer, ByVal sFind As String) As Integer
      ' A "*" in sFind switches to VB Like matching, where ?, # and [ ] are also wildcards; for
      ' example, "save*" matches "Save As". Otherwise the text must match exactly, ignoring case.
      ' Returns 0 when none matches.
      Dim lFind As Integer = GetWindow(lHwnd, GW_CHILD)

      If lFind Then
        sFind = sFind.ToLower
        If sFind.IndexOf("*") > -1 Then
          Do
            If GetWindowText(lFind).ToLower() Like sFind Then Exit Do
            lFind = GetWindow(lFind, GW_HWNDNEXT)
          Loop Until lFind = 0
        Else
          Do
            If GetWindowText(lFind).ToLower() = sFind Then Exit Do
            lFind = GetWindow(lFind, GW_HWNDNEXT)
          Loop Until lFind = 0
        End If
      End If
      Return lFind
    End Function

    ''' <summary>
    ''' Either argument may be Nothing to match any class or any caption. Returns 0 if no window is
    ''' found.
    ''' </summary>
    Friend Shared Function FindWindow(ByVal sClassName As String, ByVal sCaption As String) As Integer
      Return _FindWindow(sClassName, sCaption)
    End Function

    ''' <summary>
    ''' CInt(True) is -1, which the API treats as nonzero. Invalid handles are ignored.
    ''' </summary>
    Friend Shared Sub FlashWindow(ByVal hWnd As Integer, ByVal Invert As Boolean)
      If IsWindow(hWnd) Then
        FlashWindowA(hWnd, CInt(Invert))
      End If
    End Sub

    Friend Shared Function GetChildWindow(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_CHILD)
    End Function

    Friend Shared Function GetClassName(ByVal lHwnd As Integer) As String
      Dim lRet As Integer
      Dim sClsName As String

      ' The buffer length reuses WM_KEYDOWN, which is 256 characters, so longer names are cut to
      ' 255.
      sClsName = New String(Chr(0), WM_KEYDOWN)

      lRet = GetClassNameA(lHwnd, sClsName, WM_KEYDOWN)

      If lRet > 0 Then
        Return sClsName.Substring(0, lRet)
      End If

      Return ""
    End Function

    ''' <summary>
    ''' Coordinates are screen pixels. On failure both are -1.
    ''' </summary>
    Friend Shared Function GetCursorPos(ByRef x As Integer, ByRef y As Integer) As Boolean
      Dim p As POINTAPI
      If GetCursorPosA(p) Then
        x = p.x
        y = p.y
        Return True
      Else
        x = -1
        y = -1
        Return False
      End If
    End Function

    ''' <summary>
    ''' Handle of the desktop window, the parent of all top-level windows.
    ''' </summary>
    Friend Shared Function GetDesktopWindow() As Integer
      GetDesktopWindow = GetDesktopWindowA()
    End Function

    ''' <summary>
    ''' Returns the topmost window on the same Z-order level as lHwnd.
    ''' </summary>
    Friend Shared Function GetFirstSibling(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_HWNDFIRST)
    End Function

    Friend Shared Function GetFocus() As Integer
      Return GetFocusA()
    End Function

    Friend Shared Function GetForegroundWindow() As Integer
      Return GetForegroundWindowA()
    End Function

    Friend Shared Function GetLastSibling(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_HWNDLAST)
    End Function

    Friend Shared Function GetNextSibling(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_HWNDNEXT)
    End Function

    ''' <summary>
    ''' The owner, which is not the same as the parent. Returns 0 for a window without an owner.
    ''' </summary>
    Friend Shared Function GetOwnerWindow(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_OWNER)
    End Function

    Friend Shared Function GetParent(ByVal lHwnd As Integer) As Integer
      Return GetParentA(lHwnd)
    End Function

    Friend Shared Function GetPreviousSibling(ByVal lHwnd As Integer) As Integer
      Return GetWindow(lHwnd, GW_HWNDPREV)
    End Function

    Friend Shared Sub GetSelectedPosition(ByVal lHwnd As Integer, ByRef lStartPos As Integer, ByRef lEndPos As Integer)
      If IsWindow(lHwnd) Then
        Dim lSel As Integer = SendMessageByLongA(lHwnd, EM_GETSEL, 0, 0)
      End If
    End Sub

    ''' <summary>
    ''' Asks for the length first and adds one for the terminator. Returns "" for invalid handles or
    ''' empty text.
    ''' </summary>
    Friend Shared Function GetText(ByVal hWnd As Integer) As String
      Dim sText As String = ""
      'Fenstertext übers Senden der WM_GETTEXTLENGTH-Nachricht erfragen und dann
      'an SendMessage weitergeben.
      If IsWindow(hWnd) Then
        Dim lLen As Integer = GetTextLength(hWnd)
        If lLen > 0 Then
          lLen = lLen + 1
          sText = New String(Chr(0), lLen)
          lLen = SendMessageByStringA(hWnd, WM_GETTEXT, lLen, sText)
          If lLen > 0 Then
            sText = sText.Substring(0, lLen)
          End If
        End If
      End If
      Return sText
    End Function

    Friend Shared Function GetTextLength(ByVal hWnd As Integer) As Integer
      Return SendMessageByLongA(hWnd, WM_GETTEXTLENGTH, 0, 0)
    End Function

    ''' <summary>
    ''' Returns the thread id and writes the process id into ProcId.
    ''' </summary>
    Friend Shared Function GetThreadProcessId(ByVal hWnd As Integer, ByRef ProcId As Integer) As Integer
      Return GetWindowThreadProcessId(hWnd, ProcId)
    End Function

    Friend Function GetWindowRect(ByVal lHwnd As Integer, ByRef lpRect As RECT) As Integer
      Return GetWindowRectA(lHwnd, lpRect)
    End Function

    ''' <summary>
    ''' Uses the same 256-character buffer as GetClassName. For controls in other processes the API
    ''' returns no text.
    ''' </summary>
    Friend Shared Function GetWindowText(ByVal lHwnd As Integer) As String
      Dim lRet As Integer
      Dim sTitle As String
      sTitle = New String(Chr(0), WM_KEYDOWN)
      lRet = GetWindowTextA(lHwnd, sTitle, WM_KEYDOWN)
      If lRet > 0 Then
        Return sTitle.Substring(0, lRet)
      End If
      Return ""
    End Function

    ''' <summary>
    ''' Nonzero for a valid handle.
    ''' </summary>
    Friend Shared Function IsWindow(ByVal lHwnd As Integer) As Integer
      IsWindow = IsWindowA(lHwnd)
    End Function

    Friend Shared Function IsWindowVisible(ByVal lHwnd As Integer) As Integer
      IsWindowVisible = IsWindowVisibleA(lHwnd)
    End Function

    ''' <summary>
    ''' Index of the list box item that has the focus. An invalid handle also gives 0.
    ''' </summary>
    Friend Shared Function ListBoxGetCaretIndex(ByVal lHwnd As Integer) As Integer
      If IsWindow(lHwnd) Then
        Return SendMessageByLongA(lHwnd, LB_GETCARETINDEX, 0, 0)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Stops drawing of the window until it is unlocked. Only one window can be locked at a time.
    ''' </summary>
    Friend Shared Function LockWindowUpdate(ByVal lHwnd As Integer) As Integer
      If IsWindow(lHwnd) Then
        Return LockWindowUpdateA(lHwnd)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Returns 0 without posting when the handle is invalid.
    ''' </summary>
    Friend Shared Function PostMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
      If IsWindowA(hWnd) Then
        Return PostMessageByLong(hWnd, wMsg, wParam, lParam)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Replaces the current edit selection, or inserts at the caret when nothing is selected.
    ''' </summary>
    Friend Shared Function ReplaceSelection(ByVal hWnd As Integer, ByVal sText As String) As Integer
      If IsWindowA(hWnd) Then
        Return SendMessageByStringA(hWnd, EM_REPLACESEL, 0, sText)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Returns 0 without sending when the handle is invalid.
    ''' </summary>
    Friend Shared Function SendMessageLong(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
      If IsWindow(hWnd) Then
        Return SendMessageByLongA(hWnd, wMsg, wParam, lParam)
      End If
      Return 0
    End Function

    Friend Shared Function SetFocus(ByVal lHwnd As Integer) As Integer
      If IsWindowA(lHwnd) Then
        Return SetFocusA(lHwnd)
      End If
      Return 0
    End Function

    Friend Shared Function SetForegroundWindow(ByVal lHwnd As Integer) As Integer
      If IsWindowA(lHwnd) Then
        Return SetForegroundWindowA(lHwnd)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Sends WM_KEYDOWN straight to the window, bypassing the input queue, so the keyboard state,
    ''' such as Shift, is not changed.
    ''' </summary>
    Friend Shared Sub SendKeyDown(ByVal hWnd As Integer, ByVal VirtualKey As Integer)
      If IsWindow(hWnd) Then
        SendMessageByLongA(hWnd, WM_KEYDOWN, VirtualKey, 0)
      End If
    End Sub

    Friend Shared Sub SendKeyUp(ByVal hWnd As Integer, ByVal VirtualKey As Integer)
      If IsWindow(hWnd) Then
        SendMessageByLongA(hWnd, WM_KEYUP, VirtualKey, 0)
      End If
    End Sub

    Friend Shared Sub SendMouseClick(ByVal hWnd As Integer, ByRef eButton As Integer)
    End Sub

    Friend Shared Sub SendMouseClickToCoordinate(ByVal x As Single, ByVal y As Single, ByRef eButton As Integer)
    End Sub

    ''' <summary>
    ''' Start 0 and end -1 select the whole text.
    ''' </summary>
    Friend Shared Function SetSelection(ByVal hWnd As Integer) As Integer
      If IsWindow(hWnd) Then
        Return SendMessageByLongA(hWnd, EM_SETSEL, 0, -1)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Returns the previous parent handle, or 0 on failure.
    ''' </summary>
    Friend Shared Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
      Return SetParentA(hWndChild, hWndNewParent)
    End Function

    ''' <summary>
    ''' False suspends redrawing and True resumes it.
    ''' </summary>
    Friend Shared Function SetRedraw(ByVal lHwnd As Integer, ByVal bUnlock As Boolean) As Integer
      If IsWindow(lHwnd) Then
        If bUnlock = False Then
          Return SendMessageByLongA(lHwnd, WM_SETREDRAW, 0, 0)
        Else
          Return SendMessageByLongA(lHwnd, WM_SETREDRAW, 1, 0)
        End If
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Sets the window text and waits until the window has processed it.
    ''' </summary>
    Friend Shared Function SetText(ByVal hWnd As Integer, ByVal sText As String) As Integer
      If IsWindowA(hWnd) Then
        Return SendMessageByStringA(hWnd, WM_SETTEXT, 0, sText)
      End If
      Return 0
    End Function

    ''' <summary>
    ''' The flags keep position, size and activation unchanged, so only the topmost state is
    ''' removed.
    ''' </summary>
    Friend Shared Function SetWindowNoTopMost(ByVal hWnd As Integer) As Integer
      Return SetWindowPosA(hWnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOACTIVATE Or SWP_NOMOVE Or SWP_NOSIZE)
    End Function

    ''' <summary>
    ''' Hides the window without moving, resizing or activating it.
    ''' </summary>
    Friend Shared Function SetWindowHide(ByVal hWnd As Integer) As Integer
      Return SetWindowPosA(hWnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_HIDEWINDOW Or SWP_NOACTIVATE Or SWP_NOMOVE Or SWP_NOSIZE)
    End Function

    ''' <summary>
    ''' GWL_HWNDPARENT through SetWindowLong sets the owner, not the parent.
    ''' </summary>
    Friend Shared Function SetWindowOwner(ByVal hWnd As Integer, ByVal hwndOwner As Integer) As Integer
      Return SetWindowLongEx(hWnd, GWL_HWNDPARENT, hwndOwner)
    End Function

    Friend Shared Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
      Return SetWindowPosA(hWnd, hWndInsertAfter, x, y, cx, cy, wFlags)
    End Function

    ''' <summary>
    ''' Brings the window to the top of the Z-order and shows it without activating it.
    ''' </summary>
    Friend Shared Sub SetWindowTop(ByVal hWnd As Integer)
      SetWindowPosA(hWnd, HWND_TOP, 0, 0, 0, 0, SWP_SHOWWINDOW Or SWP_NOACTIVATE Or SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    ''' <summary>
    ''' Makes the window topmost and activates it.
    ''' </summary>
    Friend Shared Function SetWindowTopMostActivate(ByVal hWnd As Integer) As Integer
      Return SetWindowPosA(hWnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_SHOWWINDOW Or SWP_NOMOVE Or SWP_NOSIZE)
    End Function

    ''' <summary>
    ''' Makes the window topmost without activating it.
    ''' </summary>
    Friend Shared Function SetWindowTopMostNoActivate(ByVal hWnd As Integer) As Integer
      Return SetWindowPosA(hWnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_SHOWWINDOW Or SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOACTIVATE)
    End Function

    ''' <summary>
    ''' Blocks the calling thread. On the UI thread, windows do not repaint during the wait.
    ''' </summary>
    Friend Shared Sub Sleep(ByVal dwMilliseconds As Integer)
      SleepA(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' Sends WM_SETTINGCHANGE with the section name "AddSigToReplyNote". Handle 0 broadcasts to all
    ''' top-level windows, and SendMessage waits for each of them.
    ''' </summary>
    Friend Shared Function WinIniChange(ByVal hWnd As Integer) As Integer
      Dim sText As String

      If (hWnd = 0) Then
        hWnd = HWND_BROADCAST
      End If
      sText = "AddSigToReplyNote" & Chr(0)
      Return SendMessageByStringA(hWnd, WM_SETTINGCHANGE, 0, sText)
    End Function

#End Region

  End Class
End Class
