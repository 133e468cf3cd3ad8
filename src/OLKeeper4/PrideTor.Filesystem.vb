Option Explicit On

Imports System.IO

Partial Class PrideTor
''' <summary>
''' File wrapper with an optional timeout, in milliseconds, for opening a file that another process
''' holds.
''' </summary>
Friend Class File

    Private _Info As FileInfo = Nothing
    Private _Directory As PrideTor.Directory = Nothing
    Private _Timeout As Integer = 0

    Friend Sub New(ByVal FullName As String)
      NewEx(New FileInfo(FullName))
    End Sub

    Friend Sub New(ByVal FullName As String, ByVal iTimeout As Integer)
      NewEx(New FileInfo(FullName))
      Timeout = iTimeout
    End Sub

    Friend Sub New(ByVal Info As FileInfo)
      NewEx(Info)
    End Sub

    Friend Sub New(ByVal Info As FileInfo, ByVal iTimeout As Integer)
      NewEx(Info)
      Timeout = iTimeout
    End Sub

    ''' <summary>
    ''' The Directory wrapper is created once here. Nothing throws ArgumentNullException.
    ''' </summary>
    Private Sub NewEx(ByVal Info As FileInfo)
      If Info Is Nothing Then Throw New ArgumentNullException
      _Info = Info
      _Directory = New PrideTor.Directory(_Info.Directory)
    End Sub

    ''' <summary>
    ''' Creates the destination folder first. Without overwrite, an existing target throws
    ''' IOException.
    ''' </summary>
    Friend Function CopyTo(ByVal destFileName As String, ByVal overwrite As Boolean) As File
      Dim nf As New File(destFileName)
      nf.Directory.Create()
      Dim fi As FileInfo = Nothing
      If overwrite Then
        fi = _Info.CopyTo(destFileName, True)
      Else
        fi = _Info.CopyTo(destFileName)
      End If
      Return New File(fi)
    End Function

    ''' <summary>
    ''' Does nothing when the file is absent.
    ''' </summary>
    Friend Sub Delete()
      If Exists Then
        _Info.Delete()
      End If
    End Sub

    Friend ReadOnly Property Exists() As Boolean
      Get
        Return _Info.Exists
      End Get
    End Property

    Friend ReadOnly Property IsReadOnly() As Boolean
      Get
        Return _Info.IsReadOnly
      End Get
    End Property

    Friend ReadOnly Property Directory() As PrideTor.Directory
      Get
        Return _Directory
      End Get
    End Property

    Friend ReadOnly Property Name() As String
      Get
        Return _Info.Name()
      End Get
    End Property

    Friend ReadOnly Property Extension() As String
      Get
        Return _Info.Extension
      End Get
    End Property

    ''' <summary>
    ''' Negative values are ignored. 0 disables retrying.
    ''' </summary>
    Friend Property Timeout() As Integer
      Set(ByVal Value As Integer)
        If Value < 0 Then Exit Property
        _Timeout = Value
      End Set
      Get
        Return _Timeout
      End Get
    End Property

    ''' <summary>
    ''' Returns "" for a missing or empty file. The encoding is detected from a byte order mark,
    ''' otherwise UTF-8 is assumed.
    ''' </summary>
    Friend Function Read() As String
      Dim fs As FileStream = Nothing
      Dim sr As StreamReader = Nothing
      Dim Msg As String

      If Exists Then
        Try
          If (Timeout > 0) Then
            Dim Retry As Boolean = True
            Dim start As System.DateTime = Now
            Dim elapsed As TimeSpan = Nothing
            ' Only IOException is retried, for example a sharing violation, until Timeout ms have
            ' passed. Other exceptions are rethrown at once. The loop ends once the open worked.
            Do
              Try
                fs = _Info.OpenRead
                Retry = False
              Catch ex As Exception
                elapsed = Now - start
                If elapsed.TotalMilliseconds >= Timeout _
                 OrElse Not TypeOf (ex) Is System.IO.IOException Then
                  Throw ex
                End If
              End Try
            Loop Until Retry = False
          Else
            fs = _Info.OpenRead
          End If
          If fs.Length > 0 Then
            sr = New StreamReader(fs)
            Msg = sr.ReadToEnd
            Return Msg
          Else
            Msg = ""
          End If
        Finally
          If Not sr Is Nothing Then
            sr.Close()
          End If
          If Not fs Is Nothing Then
            fs.Close()
          End If
        End Try
        Return Msg
      Else
        Return ""
      End If
    End Function

    ''' <summary>
    ''' Writes UTF-16 text and creates the folder if it is missing. Append adds at the end;
    ''' otherwise the file is cut to 0 bytes first.
    ''' </summary>
    Friend Sub Write(ByVal Msg As String, ByVal Append As Boolean)
      Dim fs As FileStream = Nothing
      Dim sw As StreamWriter = Nothing
      Try
        _Directory.Create()
        If (Timeout > 0) Then
          Dim Retry As Boolean = True
          Dim start As System.DateTime = Now
          Dim elapsed As TimeSpan = Nothing
          ' Same retry rule as in Read.
          Do
            Try
              If Append Then
                fs = New FileStream(_Info.FullName, FileMode.Append, FileAccess.Write)
              Else
                fs = New FileStream(_Info.FullName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                fs.SetLength(0)
              End If
              Retry = False
            Catch ex As Exception
              elapsed = Now - start
              If elapsed.TotalMilliseconds >= Timeout _
               OrElse Not TypeOf (ex) Is System.IO.IOException Then
                Throw ex
              End If
            End Try
          Loop Until Retry = False
        Else
          If Append Then
            fs = New FileStream(_Info.FullName, FileMode.Append, FileAccess.Write)
          Else
            fs = New FileStream(_Info.FullName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            fs.SetLength(0)
          End If
        End If
        sw = New StreamWriter(fs, System.Text.Encoding.Unicode)
        sw.Write(Msg)
      Finally
        If Not sw Is Nothing Then
          sw.Close()
        End If
        If Not fs Is Nothing Then
          fs.Close()
        End If
      End Try
    End Sub

  End Class

  ''' <summary>
  ''' Per-user and all-users folders of the form &lt;AppData&gt;\PrideTor\&lt;DisplayName&gt;\,
  ''' always with a trailing backslash. These functions do not create the folders.
  ''' </summary>
  Friend Class Folder

    ' Application-spezifische Folder für den aktuell angemeldeten Windows-User

    Shared Function GetFolderUserAppData() As String
      Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
      PrideTor.Directory.QualifyPath(s)
      Return s & "PrideTor\" & ThisApp.DisplayName & "\"
    End Function

    ''' <summary>
    ''' The "temp\" subfolder of the per-user folder.
    ''' </summary>
    Shared Function GetFolderUserAppDataTemp() As String
      Dim s As String = GetFolderUserAppData()
      Return s & "temp\"
    End Function

    ' Application-spezifische Folder für alle angemeldeten Windows-User

    Shared Function GetFolderCommonAppData() As String
      Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
      PrideTor.Directory.QualifyPath(s)
      Return s & "PrideTor\" & ThisApp.DisplayName & "\"
    End Function

    Shared Function GetFolderCommonAppDataTemp() As String
      Dim s As String = GetFolderCommonAppData()
      Return s & "temp\"
    End Function

    ' Applikatorische Helferfunktionen für Rechteverwaltung

    Shared Function UserCanCreateOrEditFile(ByVal Path As String, ByVal File As String) As Boolean
      ' Decided from the ACL. An existing file must not be read-only and needs AppendData. A
      ' missing file needs CreateFiles on its folder. A missing folder needs CreateDirectories on
      ' the nearest existing ancestor. Errors are logged and give False.
      Try
        If Path.EndsWith("\") = False Then
          Path &= "\"
        End If
        Dim fi As New PrideTor.File(Path & File)
        If fi.Exists() Then
          If fi.IsReadOnly Then
            Return False
          Else
            Return New PrideTor.UserAccessRights(Path & File).CanAppendData()
          End If
        Else
          If fi.Directory.Exists Then
            Return New PrideTor.UserAccessRights(Path).CanCreateFiles()
          Else
            Dim di As PrideTor.Directory = fi.Directory.Parent
            ' If no ancestor exists, the loop ends and the function returns False.
            While di Is Nothing = False
              If di.Exists Then
                Return New PrideTor.UserAccessRights(di.FullName()).CanCreateDirectories()
              Else
                di = di.Parent
              End If
            End While
          End If
        End If
      Catch ex As Exception
        Log.WriteErr(Err)
        Return False
      End Try
    End Function

  End Class

  ''' <summary>
  ''' Uses the ANSI profile API. A file name without a path is looked up in the Windows directory by
  ''' that API.
  ''' </summary>
  Friend Class IniFile
#Region " API calls "

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Friend Shared Function Exists(ByVal FileName As String) As Boolean
      Dim f As New PrideTor.File(FileName)
      Return f.Exists
    End Function

    ''' <summary>
    ''' Values longer than 1023 characters are cut, because the 1024-character buffer includes the
    ''' terminator. A missing section or key gives "".
    ''' </summary>
    Friend Shared Function ReadSetting(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String) As String
      Dim lRet As Integer = 1024
      ReadSetting = New String(Chr(0), lRet)
      lRet = GetPrivateProfileString(sSection, sKey, "", ReadSetting, lRet, sFile)
      If lRet > 0 Then
        ReadSetting = ReadSetting.Substring(0, lRet)
      Else
        ReadSetting = ""
      End If
    End Function

    ''' <summary>
    ''' The API does not create folders, so the parent folder is created first unless CreateDir is
    ''' False. Returns nonzero on success.
    ''' </summary>
    Friend Shared Function WriteSetting(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, Optional ByVal CreateDir As Boolean = True) As Integer
      If CreateDir Then
        Dim f As New PrideTor.File(sFile)
        If f.Directory.Exists = False Then
          f.Directory.Create()
        End If
      End If
      Return WritePrivateProfileString(sSection, sKey, sValue, sFile)
    End Function

#End Region

  End Class
End Class
