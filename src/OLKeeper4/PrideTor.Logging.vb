Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Reflection

Partial Class PrideTor
  ''' <summary>
  ''' Plain-text error log written in UTF-16. Path, file name and size limit are copied from
  ''' ThisApp.Log when the class is first used.
  ''' </summary>
  Friend Class Log

    Private Shared _MaxFileSize As Integer = ThisApp.Log.MaxFileSize
    Private Shared _FileName As String = ThisApp.Log.FileName
    ''' <summary>
    ''' Must end with a backslash, because the file name is appended directly.
    ''' </summary>
    Private Shared _Path As String = ThisApp.Log.FilePath

#Region " Öffentliche Klassen-Eigenschaften /-Methoden"

    Friend Shared Sub Show()
      Try
        If FileExists Then
          System.Diagnostics.Process.Start(Fullname)
        End If
      Catch ex As Exception
      End Try
    End Sub

    Friend Shared Sub Delete()
      Try
        Dim f As New PrideTor.File(Fullname())
        f.Delete()
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Trace and WriteErr build their own time prefix, so they pass AddTime as False.
    ''' </summary>
    Friend Shared Sub Trace(ByVal sf As StackFrame, Optional ByVal value As String = "")
      Dim LogMsg As String
      LogMsg = GetFrameMessage(sf, value) & vbNewLine
      WriteFile(LogMsg, _Path, _FileName, True, False)
    End Sub

    Friend Shared Sub WriteErr(ByVal ErrObj As ErrObject)
      Dim LogMsg As String
      LogMsg = GetErrorStackMessage(ErrObj)
      WriteFile(LogMsg, _Path, _FileName, True, False)
    End Sub


    ''' <summary>
    ''' The WriteMsg overloads append a time-stamped line to the default log.
    ''' </summary>
    Friend Shared Sub WriteMsg(ByVal Msg As String)
      WriteFile(Msg & vbNewLine, _Path, _FileName, True, True)
    End Sub

    Friend Shared Sub WriteMsg(ByVal Msg As String, ByVal Append As Boolean, Optional ByVal Path As String = "", Optional ByVal File As String = "")
      If Path.Length = 0 Then Path = _Path
      If File.Length = 0 Then File = _FileName
      WriteFile(Msg & vbNewLine, Path, File, Append, True)
    End Sub

    Friend Shared Sub WriteMsg(ByVal Name As String, ByVal Value As String)
      WriteFile(String.Format("{0}: {1}", Name, Value) & vbNewLine, _Path, _FileName, True, True)
    End Sub

    ''' <summary>
    ''' Msg is a format string. A stray brace makes String.Format throw in the caller, before
    ''' WriteFile can swallow anything.
    ''' </summary>
    Friend Shared Sub WriteMsg(ByVal Msg As String, ByVal ParamArray Args() As String)
      WriteFile(String.Format(Msg, Args) & vbNewLine, _Path, _FileName, True, True)
    End Sub

    ''' <summary>
    ''' Every error is swallowed, so writing to the log never throws to the caller.
    ''' </summary>
    Private Shared Sub WriteFile(ByVal Msg As String, ByVal Path As String, ByVal File As String, ByVal Append As Boolean, ByVal AddTime As Boolean)
      Dim fs As FileStream = Nothing
      Dim sw As StreamWriter = Nothing
      Try
        If System.IO.Directory.Exists(Path) = False Then
          System.IO.Directory.CreateDirectory(Path)
        End If
        File = Path & File
        If AddTime Then
          [DateTime].AddTimeStamp(Msg)
        End If
        ' May turn the append into a full rewrite once the size limit is reached.
        If Append Then LimitFileSize(Msg, File, Append)
        If Append Then
          fs = New FileStream(File, FileMode.Append, FileAccess.Write)
        Else
          fs = New FileStream(File, FileMode.OpenOrCreate, FileAccess.ReadWrite)
          fs.SetLength(0)
        End If
        sw = New StreamWriter(fs, System.Text.Encoding.Unicode)
        sw.Write(Msg)
      Catch

      Finally
        If sw Is Nothing = False Then
          sw.Close()
        End If
        If fs Is Nothing = False Then
          fs.Close()
        End If
      End Try
    End Sub

    Friend Shared Property MaxFileSize() As Integer
      Get
        Return _MaxFileSize
      End Get
      Set(ByVal Value As Integer)
        _MaxFileSize = Value
      End Set
    End Property

    Friend Shared ReadOnly Property FileName() As String
      Get
        Return _FileName
      End Get
    End Property

    Friend Shared ReadOnly Property Path() As String
      Get
        Return _Path
      End Get
    End Property

    Friend Shared ReadOnly Property Fullname() As String
      Get
        Return _Path & _FileName
      End Get
    End Property

    ''' <summary>
    ''' Returns -1 when the file does not exist.
    ''' </summary>
    Friend Shared ReadOnly Property FileSize() As Integer
      Get
        If System.IO.File.Exists(Fullname) Then
          Dim f As New FileInfo(Fullname)
          Return CInt(f.Length)
        Else
          Return -1
        End If
      End Get
    End Property

    Friend Shared ReadOnly Property FileExists() As Boolean
      Get
        Return System.IO.File.Exists(Fullname)
      End Get
    End Property

#End Region

#Region " Log-Nachrichten-Aufbereitung "

    Private Shared Function GetFrameMessage(ByVal sf As StackFrame, ByVal value As String) As String
      Dim mt As System.Reflection.MethodBase = sf.GetMethod
      Dim ty As Type = mt.ReflectedType
      Dim sFormat As String = "[{0}] {1} {2} {3}, line: {4}, msg: {5}"
      Return String.Format( _
              sFormat, _
              Now.ToString, _
              ty.Namespace, _
              ty.Name, _
              mt.Name, _
              sf.GetFileLineNumber, _
              value _
              )
    End Function

    ''' <summary>
    ''' The inner-exception chain is pushed onto a stack, so enumeration starts at the innermost
    ''' exception. Its app, message and error number head the entry, followed by every stack trace
    ''' from innermost to outermost.
    ''' </summary>
    Private Shared Function GetErrorStackMessage(ByVal ErrObj As ErrObject) As String
      Dim Ex As System.Exception
      Ex = ErrObj.GetException
      Dim AppInfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
      Dim LogMsg As String
      Dim InInit As Boolean
      Dim Indent As Byte
      Dim ExStack As String
      LogMsg = "[" & Now.ToString & "]" & vbNewLine
      Dim oStack As New Stack
      '
      InInit = True
      Indent = 0
      ExStack = ""
      Do Until Ex Is Nothing
        oStack.Push(Ex)
        Ex = Ex.InnerException
      Loop

      Indent = Indent + 1
      For Each Ex In oStack
        If InInit = True Then
          AppInfo = New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Ex.TargetSite.Module.Assembly)
          ExStack &= StrDup(Indent, " ") & "app: " & AppInfo.AssemblyName & " (" & AppInfo.Version.ToString & ")" & vbNewLine
          ExStack &= StrDup(Indent, " ") & "msg: " & Ex.Message & vbNewLine
          ExStack &= StrDup(Indent, " ") & "err: " & ErrObj.Number & " (&h" & Hex(ErrObj.Number) & ")" & vbNewLine
          InInit = False
        End If
        ExStack &= Ex.StackTrace & vbNewLine
      Next
      '
      LogMsg &= ExStack & vbNewLine
      Return LogMsg
    End Function

    ''' <summary>
    ''' Keeps the log under MaxFileSize. A message at least as long as the limit replaces the whole
    ''' file. Otherwise, when the old text plus the message exceeds the limit, only the last
    ''' MaxFileSize characters are kept; for example, 1100 characters with a limit of 1000 drop the
    ''' first 100.
    ''' </summary>
    Private Shared Sub LimitFileSize(ByRef Msg As String, ByRef File As String, ByRef Append As Boolean)
      Dim MsgLen As Integer = Msg.Length
      Dim FileLen As Integer = If(System.IO.File.Exists(File), CInt(New FileInfo(File).Length), -1)
      Dim OldLog As String = ""

      If FileLen > 0 Then
        If MsgLen >= _MaxFileSize Then
          Append = False
          Exit Sub
        End If
        If FileLen + MsgLen > _MaxFileSize Then
          Dim fs As FileStream = Nothing
          Dim sr As StreamReader = Nothing
          Try
            fs = New FileStream(File, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs, System.Text.Encoding.Unicode)
            OldLog = sr.ReadToEnd & Msg
            OldLog = OldLog.Substring(OldLog.Length - _MaxFileSize)
            Msg = OldLog
            Append = False
          Finally
            If Not sr Is Nothing Then
              sr.Close()
            End If
            If Not fs Is Nothing Then
              fs.Close()
            End If
          End Try
        End If
      End If
    End Sub

#End Region

  End Class
End Class
