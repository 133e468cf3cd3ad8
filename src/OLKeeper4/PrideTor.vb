Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Security.AccessControl
Imports System.Security.Principal

Partial Friend Class PrideTor

  Friend Const Comma As String = ","
  Friend Const Semi As String = ";"

#Region "App helper stuff ----------------------------------------------------"

  Friend Class App

    ''' <summary>
    ''' Builds a dotted version string from the assembly version. IncludeRevision False gives only
    ''' Major.Minor, and IncludeBuild False gives Major.Minor.Build. The full form puts the revision
    ''' before the build, as the licence's stored versions have it. Returns "" if the version cannot
    ''' be read.
    ''' </summary>
    Friend Shared Function GetVersion(Optional ByVal IncludeRevision As Boolean = True, Optional ByVal IncludeBuild As Boolean = True) As String
      Dim V As Version
      Dim sRes As String
      Try
        V = My.Application.Info.Version
        If IncludeRevision Then
          If IncludeBuild Then
            sRes = String.Format("{0}.{1}.{2}.{3}", V.Major, V.Minor, V.Revision, V.Build)
          Else
            sRes = String.Format("{0}.{1}.{2}", V.Major, V.Minor, V.Build)
          End If
        Else
          sRes = String.Format("{0}.{1}", V.Major, V.Minor)
        End If
      Catch
        sRes = ""
      End Try
      Return sRes
    End Function

    ''' <summary>
    ''' Pointer size tells whether the current process runs 32-bit or 64-bit. Any other size gives
    ''' "".
    ''' </summary>
    Friend Shared Function GetBitness() As String
      Select Case IntPtr.Size
        Case 4
          Return "32-bit"
        Case 8
          Return "64-bit"
        Case Else
          Return ""
      End Select
    End Function

    Friend Shared Function GetUserName() As String
      Dim myUser As New Microsoft.VisualBasic.ApplicationServices.User
      Return myUser.Name()
    End Function

    ''' <summary>
    ''' True only while a debugger is attached. Any failure counts as not attached.
    ''' </summary>
    Friend Shared Function InIDE() As Boolean
      Dim b As Boolean
      Try
        b = System.Diagnostics.Debugger.IsAttached()
      Catch ex As Exception
        b = False
      End Try
      Return b
    End Function

  End Class

#End Region

#Region "Convert helper stuff -----------------------------------------------"

  Friend Class Convert

    ''' <summary>
    ''' Maps True to 1 and False to 0, unlike CInt(True), which gives -1.
    ''' </summary>
    Friend Shared Function Abs(ByVal value As Boolean) As Integer
      If value Then
        Return 1
      Else
        Return 0
      End If
    End Function

    ''' <summary>
    ''' One two-digit uppercase hex string per byte, e.g. {10, 255} gives {"0A", "FF"}. Nothing
    ''' gives an empty array. HexToByte reverses it.
    ''' </summary>
    Friend Shared Function ByteToHex(ByVal b As Byte()) As String()
      If b Is Nothing = False Then
        Dim ar(b.Length - 1) As String
        For i As Integer = 0 To b.Length - 1
          ar(i) = Hex(b(i))
          ' Hex() drops the leading zero, so single digits are padded to keep every element two
          ' characters wide.
          If ar(i).Length = 1 Then
            ar(i) = "0" & ar(i)
          End If
        Next
        Return ar
      End If
      Return New String() {}
    End Function

    ''' <summary>
    ''' Decodes UTF-16 little-endian, the same encoding StringToByte produces. Nothing gives "".
    ''' </summary>
    Friend Shared Function ByteToString(ByVal b As Byte()) As String
      If b Is Nothing = False Then
        Return Encoding.Unicode.GetString(b)
      Else
        Return ""
      End If
    End Function

    ''' <summary>
    ''' Parses a date text and reformats it with format, which defaults to day.month.year. The
    ''' current culture is tried first, then en-US, then de-DE. If none of them parses, the input
    ''' comes back unchanged. Example: on a German system "03/15/2020 14:30" parses only as en-US
    ''' and returns "15.03.2020 14:30".
    ''' </summary>
    Friend Shared Function DateTimeToString(ByVal dt As String, Optional ByVal format As String = "dd.MM.yyyy HH:mm") As String
      Dim dp As Globalization.CultureInfo
      Dim dtr As System.DateTime
      Dim lcid As Integer
      Dim style As Globalization.DateTimeStyles

      DateTimeToString = ""

      ' Zuerst nach aktueller Windows Kultur gehen
      lcid = Globalization.CultureInfo.CurrentCulture.LCID
      style = Globalization.DateTimeStyles.None
      If System.DateTime.TryParse(dt, Globalization.CultureInfo.CurrentCulture.DateTimeFormat, style, dtr) Then
        Return dtr.ToString(format)
      ElseIf lcid <> 1033 Then
        ' Dann auf en-US versuchen
        dp = New Globalization.CultureInfo(1033)
        ' Reached only when the current culture is not en-US. On an en-US system whose first parse
        ' failed, the next attempt is de-DE.
        If System.DateTime.TryParse(dt, dp.DateTimeFormat, style, dtr) Then
          Return dtr.ToString(format)
        End If
      End If

      ' Skipped when the current culture is de-DE, because that culture was already tried first.
      If lcid <> 1031 Then
        ' Dann auf de-DE versuchen
        dp = New Globalization.CultureInfo(1031)
        If System.DateTime.TryParse(dt, dp.DateTimeFormat, style, dtr) Then
          Return dtr.ToString(format)
        Else
          Return dt
        End If
      Else
        Return dt
      End If
    End Function

    ''' <summary>
    ''' A "0x" prefix in any case turns the rest into an Integer, e.g. "0x1F" gives 31. Every other
    ''' text is returned as a String, and Nothing or "" gives String.Empty. Invalid hex digits after
    ''' the prefix throw.
    ''' </summary>
    Friend Shared Function GetIntOrString(ByVal b As String) As Object
      If b Is Nothing OrElse String.IsNullOrEmpty(b) Then
        Return String.Empty
      End If
      If b.Length > 1 AndAlso b.Substring(0, 2).ToLower() = "0x" Then
        Return CInt("&h" & b.Substring(2))
      Else
        Return b
      End If
    End Function

    ''' <summary>
    ''' Nothing and "" both give String.Empty. Other values go through ToString.
    ''' </summary>
    Friend Shared Function GetStringValue(ByVal str As Object) As String
      If str Is Nothing OrElse String.IsNullOrEmpty(str.ToString()) Then
        Return String.Empty
      End If
      If TypeOf (str) Is String Then
        Return CStr(str)
      Else
        Return str.ToString()
      End If
    End Function

    ''' <summary>
    ''' Each element must be hex text that fits in a byte, such as "0A" or "ff". Values above FF or
    ''' non-hex text throw. An empty array gives an empty array.
    ''' </summary>
    Friend Shared Function HexToByte(ByVal v As String()) As Byte()
      If v.Length > 0 Then
        Dim ar(v.Length - 1) As Byte
        For i As Integer = 0 To v.Length - 1
          ar(i) = CByte("&h" & v(i))
        Next
        Return ar
      End If
      Return New Byte() {}
    End Function

    ''' <summary>
    ''' Accepts "0x"-prefixed hex or plain decimal text, e.g. "0x10" gives 16 and "42" gives 42.
    ''' Nothing, "" and non-numeric text give 0.
    ''' </summary>
    Friend Shared Function HexToInteger(ByVal b As String) As Integer
      If b Is Nothing OrElse b.Length = 0 Then Return 0
      If b.Length > 1 AndAlso b.Substring(0, 2).ToLower = "0x" Then
        Return CInt("&h" & b.Substring(2))
      ElseIf IsNumeric(b) = True Then
        Return CInt(b)
      Else
        Return 0
      End If
    End Function

    ''' <summary>
    ''' Each element must convert to a value from 0 to 255, otherwise CByte throws. Nothing gives an
    ''' empty array.
    ''' </summary>
    Friend Shared Function ObjToByte(ar() As Object) As Byte()
      If ar Is Nothing = False Then
        Dim bar(ar.Length - 1) As Byte
        For i = 0 To ar.Length - 1
          bar(i) = CByte(ar(i))
        Next
        Return bar
      End If
      Return New Byte() {}
    End Function

    ''' <summary>
    ''' Only Nothing, "" and "0" are False. Any other text is True, including "false".
    ''' </summary>
    Friend Shared Function StringToBool(ByVal value As String) As Boolean
      If value Is Nothing OrElse value.Length = 0 OrElse value = "0" Then
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' UTF-16 little-endian bytes, two per character. Nothing gives an empty array.
    ''' </summary>
    Friend Shared Function StringToByte(ByVal s As String) As Byte()
      If s Is Nothing = False Then
        Return Encoding.Unicode.GetBytes(s)
      Else
        Return Encoding.Unicode.GetBytes("")
      End If
    End Function

    ''' <summary>
    ''' Any conversion failure gives 0, including overflow and non-numeric text. Nothing also
    ''' converts to 0.
    ''' </summary>
    Friend Shared Function StringToInteger(ByVal s As String) As Integer
      Try
        Return System.Convert.ToInt32(s)
      Catch ex As Exception
        Return 0
      End Try
    End Function

  End Class

#End Region

#Region "Misc helper stuff --------------------------------------------------"

  ''' <summary>
  ''' Case-insensitive name counter. Each distinct name is stored once, with the spelling it was
  ''' first added with, plus how often it was added.
  ''' </summary>
  Friend Class CountedList

    Friend Class ListItem
      Friend ReadOnly Name As String
      Friend ReadOnly LowerName As String
      Friend Property Count As Integer
      Friend Sub New(ByVal OriginalName As String, ByVal LowName As String)
        Me.Name = OriginalName
        Me.LowerName = LowName
        Me.Count = 1
      End Sub
    End Class

    Private _List As List(Of CountedList.ListItem)

    Friend Function Add(ByVal Name As String) As Integer
      Dim bData As Boolean = False
      ' Name must not be Nothing. Matching uses the lowercase form, so "Inbox" and "INBOX" count
      ' as one entry.
      Dim LowName As String = Name.ToLower()
      Dim li As CountedList.ListItem = Nothing
      For Each li In _List
        If li.LowerName = LowName Then
          bData = True
          Exit For
        End If
      Next
      If bData = False Then
        ' A full list grows by half its count, e.g. from 20 to 30. A list built with capacity 0
        ' skips this and grows by List's own rule.
        If _List.Capacity > 0 Then
          Dim i As Integer = _List.Count
          If i = _List.Capacity Then
            i = CInt(i / 2)
            _List.Capacity += i
          End If
        End If
        _List.Add(New CountedList.ListItem(Name, LowName))
        ' Returns the count after adding: 1 for a new name, otherwise the incremented count of the
        ' existing entry.
        Return 1
      End If
      li.Count += 1
      Return li.Count
    End Function

    Friend Sub Clear()
      _List.Clear()
    End Sub

    Friend ReadOnly Property Count() As Integer
      Get
        Return _List.Count
      End Get
    End Property

    ''' <summary>
    ''' Returns 0 for a name that was never added. Matching is case-insensitive, as in Add.
    ''' </summary>
    Friend Function CountOf(ByVal Name As String) As Integer
      If _List.Count > 0 Then
        Dim LowName As String = Name.ToLower()
        For Each li As CountedList.ListItem In _List
          If li.LowerName = LowName Then
            Return li.Count
          End If
        Next
      End If
      Return 0
    End Function

    ''' <summary>
    ''' An index past the end gives Nothing. A negative index throws.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal index As Integer) As CountedList.ListItem
      Get
        Return If(_List.Count > index, _List(index), Nothing)
      End Get
    End Property

    ''' <summary>
    ''' A negative capacity falls back to 20.
    ''' </summary>
    Friend Sub New(Optional ByVal Capacity As Integer = 20)
      If Capacity < 0 Then Capacity = 20
      _List = New List(Of CountedList.ListItem)(Capacity)
    End Sub

  End Class

#End Region

#Region "Date helper stuff --------------------------------------------------"

  ''' <summary>
  ''' This class is named DateTime, so System.DateTime must be written out in full inside this file.
  ''' </summary>
  Friend Class [DateTime]

    ''' <summary>
    ''' Prefixes the message with the local time in the current culture's format and appends a line
    ''' break.
    ''' </summary>
    Friend Shared Sub AddTimeStamp(ByRef Msg As String)
      Msg = "[" & Now.ToString() & "] " & Msg & vbNewLine
    End Sub

    ''' <summary>
    ''' Only interval "d" is handled; any other interval returns 0. Both dates are cut to midnight
    ''' first, so 23:59 and 00:01 of the next day are 1 day apart. The result is negative when d2 is
    ''' before d1.
    ''' </summary>
    Friend Shared Function GetDateDiff(ByVal interval As String, ByVal d1 As System.DateTime, ByVal d2 As System.DateTime) As Integer
      Dim ts As TimeSpan
      Select Case interval
        Case "d"
          d1 = New System.DateTime(d1.Year, d1.Month, d1.Day)
          d2 = New System.DateTime(d2.Year, d2.Month, d2.Day)
          ts = d2 - d1
          Return CInt(ts.TotalDays)
        Case Else
          Return 0
      End Select
    End Function

  End Class

#End Region

#Region "Excel helper stuff -------------------------------------------------"

  Friend Class Excel
    ''' <summary>
    ''' Prepares one CSV field. A field that contains the delimiter, CR, LF, a double quote or an
    ''' apostrophe is wrapped in double quotes, its double quotes are doubled, and CRLF is reduced
    ''' to LF. An empty string is returned as is.
    ''' </summary>
    Friend Shared Function ValidateCsv(ByVal csv As String, ByVal delim As String) As String
      Const Quote As String = """"
      Const EscapedQuote As String = Quote & Quote

      If csv.Length > 0 Then
        If csv.IndexOf(delim) > -1 OrElse csv.IndexOf(vbCr) > -1 OrElse csv.IndexOf(vbLf) > -1 OrElse csv.IndexOf(Quote) > -1 OrElse csv.IndexOf("'") > -1 Then
          If csv.IndexOf(vbCrLf) > -1 Then
            csv = csv.Replace(vbCrLf, vbLf)
          End If
          ' Der String enthält mindestens ein spezielles CSV-Sonderzeichen (Delimiter, CR(LF) oder Quote),
          ' also den String am Anfang und am Ende mit Quotes umklammern
          ' Vorhandene Quotes mit Doppel-Quotes escapen. Example: the input "x becomes """x".
          csv = Quote & csv.Replace(Quote, EscapedQuote) & Quote
        End If
      End If
      Return csv
    End Function
  End Class

#End Region

#Region "Misc / Directory / Process -----------------------------------------"

  Friend Class Misc

    ''' <summary>
    ''' Same mapping as Convert.Abs: True gives 1 and False gives 0.
    ''' </summary>
    Friend Shared Function Abs(ByVal value As Boolean) As Integer
      If value Then
        Return 1
      Else
        Return 0
      End If
    End Function

    ''' <summary>
    ''' GUID in the default form: lowercase hex with hyphens and no braces.
    ''' </summary>
    Friend Shared Function CreateGuid() As String
      Return Guid.NewGuid.ToString
    End Function

    ''' <summary>
    ''' The same GUID form wrapped in curly braces.
    ''' </summary>
    Friend Shared Function CreateGuidInBrackets() As String
      Return "{" & Guid.NewGuid.ToString & "}"
    End Function

  End Class

  ''' <summary>
  ''' Wrapper around DirectoryInfo whose FullName always ends with a backslash.
  ''' </summary>
  Friend Class Directory

    Private _Info As DirectoryInfo

    Friend Sub New(ByVal FullName As String)
      NewEx(New DirectoryInfo(FullName))
    End Sub

    Friend Sub New(ByVal Info As DirectoryInfo)
      NewEx(Info)
    End Sub

    ''' <summary>
    ''' Both constructors end here. A Nothing DirectoryInfo throws ArgumentNullException.
    ''' </summary>
    Private Sub NewEx(ByVal Info As DirectoryInfo)
      If Info Is Nothing Then Throw New ArgumentNullException
      _Info = Info
    End Sub

    ''' <summary>
    ''' Drops a trailing backslash, so a root such as C:\ is named "C:".
    ''' </summary>
    Friend ReadOnly Property Name() As String
      Get
        Dim s As String = _Info.Name
        If s.EndsWith("\") Then
          s = s.Substring(0, s.Length - 1)
        End If
        Return s
      End Get
    End Property

    ''' <summary>
    ''' Always ends with "\" so callers can append a file name directly.
    ''' </summary>
    Friend ReadOnly Property FullName() As String
      Get
        Dim s As String = _Info.FullName()
        If s.EndsWith("\") = False Then
          s &= "\"
        End If
        Return s
      End Get
    End Property

    Friend ReadOnly Property Exists() As Boolean
      Get
        Return _Info.Exists
      End Get
    End Property

    ''' <summary>
    ''' Nothing for a root. If DirectoryInfo reports no parent, the root of the path is used
    ''' instead.
    ''' </summary>
    Friend ReadOnly Property Parent() As PrideTor.Directory
      Get
        If Me.IsRoot() Then Return Nothing
        Dim di As DirectoryInfo = _Info.Parent
        If di Is Nothing Then di = _Info.Root
        If di Is Nothing = False Then
          Return New PrideTor.Directory(di)
        End If
        Return Nothing
      End Get
    End Property

    Friend ReadOnly Property Root() As PrideTor.Directory
      Get
        Return New PrideTor.Directory(_Info.Root)
      End Get
    End Property

    ''' <summary>
    ''' True when the path is its own root, e.g. C:\.
    ''' </summary>
    Friend ReadOnly Property IsRoot() As Boolean
      Get
        Return _Info.Root.FullName = _Info.FullName
      End Get
    End Property

    ''' <summary>
    ''' Creates the folder, and any missing parent folders, only if it does not exist yet.
    ''' </summary>
    Friend Sub Create()
      If _Info.Exists = False Then
        _Info.Create()
      End If
    End Sub

    ''' <summary>
    ''' Pattern uses the file system wildcards * and ?, e.g. "*.log".
    ''' </summary>
    Friend Function GetFiles(ByVal Pattern As String) As System.IO.FileInfo()
      Return _Info.GetFiles(Pattern)
    End Function

    ''' <summary>
    ''' Appends a backslash unless the path already ends with one. An empty path stays empty.
    ''' </summary>
    Friend Shared Sub QualifyPath(ByRef Path As String)
      If Path.Length > 0 AndAlso Path.EndsWith("\") = False Then
        Path = Path & "\"
      End If
    End Sub

  End Class

  Friend Class Process

    ''' <summary>
    ''' True if an outlook.exe runs in the same Windows session as this process. Instances belonging
    ''' to other logged-on users are ignored.
    ''' </summary>
    Friend Shared Function IsOutlookRunning() As Boolean
      Dim oOutlookProcesses() As System.Diagnostics.Process
      Dim oProcess As System.Diagnostics.Process
      Dim iSessIdCurrentUser As Integer
      Dim iSessIdProcess As Integer
      Dim sProcName As String

      oOutlookProcesses = System.Diagnostics.Process.GetProcessesByName("outlook")
      iSessIdCurrentUser = System.Diagnostics.Process.GetCurrentProcess.SessionId

      For Each oProcess In oOutlookProcesses
        Try
          ' MainModule throws for processes this one may not inspect. The Catch skips such entries
          ' and the loop continues.
          sProcName = oProcess.MainModule.ModuleName
          iSessIdProcess = oProcess.SessionId

          ' Prozess aus anderer Session kann vernachlässigt werden!
          If String.Compare(sProcName, "outlook.exe", True) = 0 AndAlso iSessIdProcess = iSessIdCurrentUser Then
            ' Ok, es sollte sich um das richtige Outlook.exe handeln, mit dem unsere Applikation (Addin) geladen werden soll
            Return True
          End If
        Catch ex As Exception
        Finally
          oProcess.Dispose()
        End Try
      Next
      Return False
    End Function

    ' Datei(en) via Windows-Shell oeffnen

    Friend Shared Function OpenWebsite(ByVal Url As String, Optional ByVal WindowStyle As System.Diagnostics.ProcessWindowStyle = System.Diagnostics.ProcessWindowStyle.Normal) As System.Diagnostics.Process
      ' Starts the URL through the shell, which opens the default handler for its scheme.
      Dim p As New System.Diagnostics.ProcessStartInfo
      p.WindowStyle = WindowStyle
      p.FileName = Url
      Try
        Return Global.System.Diagnostics.Process.Start(p)
      Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
        ' Mono's shell does not open URLs here; xdg-open is the desktop's URL opener.
        Return Global.System.Diagnostics.Process.Start("xdg-open", Url)
      End Try
    End Function

    ''' <summary>
    ''' Runs Explorer with "/n, /select, "path"". With SelectFile the path names an item that is
    ''' selected in its folder; otherwise the folder itself opens. The path is quoted so spaces
    ''' survive.
    ''' </summary>
    Friend Shared Function WinExplorer(ByVal Folder As String, Optional ByVal SelectFile As Boolean = False, Optional ByVal WindowStyle As System.Diagnostics.ProcessWindowStyle = System.Diagnostics.ProcessWindowStyle.Normal) As System.Diagnostics.Process
      Dim s As String = "/n"
      If SelectFile Then
        s &= ", /select"
      End If
      Folder = """" & Folder & """"
      s &= ", " & Folder
      Dim p As New Global.System.Diagnostics.ProcessStartInfo
      p.WindowStyle = WindowStyle
      p.FileName = "explorer.exe"
      p.Arguments = s
      Return Global.System.Diagnostics.Process.Start(p)
    End Function

    ''' <summary>
    ''' Opens the file with the "open" verb of its registered type. It throws if no handler is
    ''' registered.
    ''' </summary>
    Friend Shared Function OpenFile(ByVal File As String, Optional ByVal WindowStyle As System.Diagnostics.ProcessWindowStyle = System.Diagnostics.ProcessWindowStyle.Normal) As System.Diagnostics.Process
      Dim p As New System.Diagnostics.ProcessStartInfo
      p.WindowStyle = WindowStyle
      p.FileName = File
      p.Verb = "open"
      Return Global.System.Diagnostics.Process.Start(p)
    End Function

    ''' <summary>
    ''' Prints through the file type's "print" verb. The window is hidden by default.
    ''' </summary>
    Friend Shared Function PrintFile(ByVal File As String, Optional ByVal WindowStyle As System.Diagnostics.ProcessWindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden) As System.Diagnostics.Process
      Dim p As New System.Diagnostics.ProcessStartInfo
      p.WindowStyle = WindowStyle
      p.FileName = File
      p.Verb = "print"
      Return Global.System.Diagnostics.Process.Start(p)
    End Function

  End Class

#End Region

#Region "UserAccessRights ---------------------------------------------------"

  ''' <summary>
  ''' Effective file system rights of the current Windows user on one file or folder. Explicit and
  ''' inherited rules for the user and for every group in the user's token are all taken into
  ''' account.
  ''' </summary>
  Friend Class UserAccessRights

    Private pFileInfo As System.IO.FileInfo
    Private pRights As Dictionary(Of String, AccessRight)
    Private pUser As WindowsIdentity

    ''' <summary>
    ''' A path that does not exist throws: DirectoryNotFoundException when it has no extension,
    ''' otherwise FileNotFoundException.
    ''' </summary>
    Public Sub New(ByVal filePath As String)

      ' determine if path currently points to a file or directory
      If Not (System.IO.File.Exists(filePath) OrElse System.IO.Directory.Exists(filePath)) Then
        If String.IsNullOrEmpty(System.IO.Path.GetExtension(filePath)) Then
          Throw New DirectoryNotFoundException()
        Else
          Throw New FileNotFoundException()
        End If
      End If

      pFileInfo = New FileInfo(filePath)
      pUser = WindowsIdentity.GetCurrent

      ' Initialize rights list
      pRights = New Dictionary(Of String, AccessRight)
      Dim right As String
      ' Keys are all FileSystemRights names, aliases included, so every name that a Can* property
      ' looks up exists.
      For Each right In [Enum].GetNames(GetType(FileSystemRights))
        pRights.Add(right, New AccessRight)
      Next

      ' Initialize Rights of current user
      InitializeRights()

    End Sub

#Region "Access Rights"

    ''' <summary>
    ''' All Can* properties follow one rule: any matching Deny rule wins, and without an Allow rule
    ''' the right is False.
    ''' </summary>
    Public ReadOnly Property CanAppendData() As Boolean
      Get
        If (pRights(FileSystemRights.AppendData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.AppendData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanChangePermissions() As Boolean
      Get
        If (pRights(FileSystemRights.ChangePermissions.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ChangePermissions.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    ''' <summary>
    ''' CreateDirectories has the same enum value as AppendData, so this reads the same entry.
    ''' </summary>
    Public ReadOnly Property CanCreateDirectories() As Boolean
      Get
        If (pRights(FileSystemRights.AppendData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.AppendData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    ''' <summary>
    ''' CreateFiles has the same enum value as WriteData.
    ''' </summary>
    Public ReadOnly Property CanCreateFiles() As Boolean
      Get
        If (pRights(FileSystemRights.WriteData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.WriteData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanDelete() As Boolean
      Get
        If (pRights(FileSystemRights.Delete.ToString).Deny OrElse Not _
         pRights(FileSystemRights.Delete.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanDeleteSubdirectoriesAndFiles() As Boolean
      Get
        If (pRights(FileSystemRights.DeleteSubdirectoriesAndFiles.ToString).Deny OrElse Not _
         pRights(FileSystemRights.DeleteSubdirectoriesAndFiles.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanExecuteFile() As Boolean
      Get
        If (pRights(FileSystemRights.ExecuteFile.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ExecuteFile.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanFullControl() As Boolean
      Get
        If (pRights(FileSystemRights.FullControl.ToString).Deny OrElse Not _
         pRights(FileSystemRights.FullControl.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    ''' <summary>
    ''' ListDirectory has the same enum value as ReadData.
    ''' </summary>
    Public ReadOnly Property CanListDirectory() As Boolean
      Get
        If (pRights(FileSystemRights.ReadData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanModify() As Boolean
      Get
        If (pRights(FileSystemRights.Modify.ToString).Deny OrElse Not _
         pRights(FileSystemRights.Modify.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanRead() As Boolean
      Get
        If (pRights(FileSystemRights.Read.ToString).Deny OrElse Not _
         pRights(FileSystemRights.Read.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanReadAndExecute() As Boolean
      Get
        If (pRights(FileSystemRights.ReadAndExecute.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadAndExecute.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanReadAttributes() As Boolean
      Get
        If (pRights(FileSystemRights.ReadAttributes.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadAttributes.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanReadData() As Boolean
      Get
        If (pRights(FileSystemRights.ReadData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanReadExtendedAttributes() As Boolean
      Get
        If (pRights(FileSystemRights.ReadExtendedAttributes.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadExtendedAttributes.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanReadPermissions() As Boolean
      Get
        If (pRights(FileSystemRights.ReadPermissions.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ReadPermissions.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanSynchronize() As Boolean
      Get
        If (pRights(FileSystemRights.Synchronize.ToString).Deny OrElse Not _
         pRights(FileSystemRights.Synchronize.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanTakeOwnership() As Boolean
      Get
        If (pRights(FileSystemRights.TakeOwnership.ToString).Deny OrElse Not _
         pRights(FileSystemRights.TakeOwnership.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    ''' <summary>
    ''' Traverse has the same enum value as ExecuteFile.
    ''' </summary>
    Public ReadOnly Property CanTraverse() As Boolean
      Get
        If (pRights(FileSystemRights.ExecuteFile.ToString).Deny OrElse Not _
         pRights(FileSystemRights.ExecuteFile.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanWrite() As Boolean
      Get
        If (pRights(FileSystemRights.Write.ToString).Deny OrElse Not _
         pRights(FileSystemRights.Write.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanWriteAttributes() As Boolean
      Get
        If (pRights(FileSystemRights.WriteAttributes.ToString).Deny OrElse Not _
         pRights(FileSystemRights.WriteAttributes.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanWriteData() As Boolean
      Get
        If (pRights(FileSystemRights.WriteData.ToString).Deny OrElse Not _
         pRights(FileSystemRights.WriteData.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

    Public ReadOnly Property CanWriteExtendedAttributes() As Boolean
      Get
        If (pRights(FileSystemRights.WriteExtendedAttributes.ToString).Deny OrElse Not _
         pRights(FileSystemRights.WriteExtendedAttributes.ToString).Allow) Then
          Return False
        Else
          Return True
        End If
      End Get
    End Property

#End Region

    ''' <summary>
    ''' Setting Path reads the rules again for the new file or folder.
    ''' </summary>
    Public Property Path() As String
      Get
        Return pFileInfo.FullName
      End Get
      Set(ByVal value As String)
        pFileInfo = New System.IO.FileInfo(value)
        ResetRights()
        InitializeRights()
      End Set
    End Property

    ''' <summary>
    ''' True only when every bit of the named right is in the rule. For example, a rule that grants
    ''' only Read does not contain Modify.
    ''' </summary>
    Private Function Contains(ByVal right As String, ByVal rule As FileSystemAccessRule) As Boolean

      Dim test As FileSystemRights = CType([Enum].Parse(GetType(FileSystemRights), right), FileSystemRights)
      ' return the result of a comparison of right and permission
      Return (test And rule.FileSystemRights) = test

    End Function

    ''' <summary>
    ''' Names of all Can* properties that are True, without the "Can" prefix and joined by "; ",
    ''' e.g. "Read; ReadData; Synchronize".
    ''' </summary>
    Public Function GetAllowedRights() As String
      Return GetRights(True)
    End Function

    Public Function GetDeniedRights() As String
      Return GetRights(False)
    End Function

    ''' <summary>
    ''' Uses reflection over public properties that start with "Can". A new Can* property therefore
    ''' appears in both lists automatically.
    ''' </summary>
    Private Function GetRights(ByVal rightState As Boolean) As String

      Dim sb As New System.Text.StringBuilder
      For Each info As Reflection.PropertyInfo In Me.GetType.GetProperties

        If (info.Name.StartsWith("Can") AndAlso info.CanRead) Then
          If CBool(info.GetValue(Me, Nothing)) = rightState Then
            sb.Append(info.Name.Substring(3) & "; ")
          End If
        End If
      Next

      'Remove trailing semicolon
      If sb.Length > 2 Then
        sb.Remove(sb.Length - 2, 2)
      End If

      Return sb.ToString

    End Function

    ''' <summary>
    ''' Fills the Allow and Deny flags. If the identity has no SID, or the ACL cannot be read, every
    ''' flag stays False and every Can* property reports False.
    ''' </summary>
    Private Sub InitializeRights()

      Dim acl As AuthorizationRuleCollection

      ' Without access-control lists, a path that is not read-only grants every right.
      If Not PlatformHasAccessControlLists() Then
        For Each Right As AccessRight In pRights.Values
          Right.Allow = (pFileInfo.Attributes And FileAttributes.ReadOnly) = 0
        Next
        Exit Sub
      End If

      If pUser.User Is Nothing Then
        Exit Sub
      End If

      If String.IsNullOrEmpty(Path) Then
        ResetRights()
      Else
        Try
          ' True, True includes both explicit and inherited rules. The SecurityIdentifier form
          ' makes them comparable with the user and group SIDs.
          acl = pFileInfo.GetAccessControl.GetAccessRules(True, True, GetType(SecurityIdentifier))
        Catch ex As System.UnauthorizedAccessException
          Exit Sub
        End Try

        ' first take care of rights for current user
        Dim i As Integer
        For i = 0 To acl.Count - 1
          Dim rule As FileSystemAccessRule = CType(acl.Item(i), FileSystemAccessRule)

          ' only parse current user AccessRule
          If pUser.User.Equals(rule.IdentityReference) Then

            ' loop through the names of rights specified in the FileSystemRights enumeration
            Dim right As String

            ' A single rule can set several names, because it carries a set of bits.
            For Each right In [Enum].GetNames(GetType(FileSystemRights))

              ' see if the current user's right is in the AccessRule being evaluated
              If Contains(right, rule) Then

                ' if yes then setting the Allow or DenyRight appropriately
                If AccessControlType.Deny = rule.AccessControlType Then
                  pRights(right).Deny = True
                Else
                  pRights(right).Allow = True
                End If
              End If
            Next
          Else
            ' not the current user, thus skipping entry
            Continue For
          End If
        Next

        ' gather rights from roles and groups the user participates in
        Dim rolesAndGroups As IdentityReferenceCollection = pUser.Groups
        Dim j As Integer ' counter for roles and groups
        Dim k As Integer ' loopcounter for acl entries
        ' The same evaluation runs for every group SID in the user's token, so rights granted only
        ' through a group also count.
        For j = 0 To rolesAndGroups.Count - 1
          For k = 0 To acl.Count - 1
            Dim rule As FileSystemAccessRule = CType(acl.Item(k), FileSystemAccessRule)

            ' see if the current role or group applies for the given permission
            If rolesAndGroups(j).Equals(rule.IdentityReference) Then
              Dim right As String

              For Each right In [Enum].GetNames(GetType(FileSystemRights))

                If Contains(right, rule) Then

                  If AccessControlType.Deny = rule.AccessControlType Then
                    pRights(right).Deny = True
                  Else
                    pRights(right).Allow = True
                  End If
                End If
              Next
            End If
          Next
        Next
      End If
    End Sub

    ''' <summary>
    ''' False where the platform has no user SID to match rules against, as Mono on Linux.
    ''' </summary>
    Private Function PlatformHasAccessControlLists() As Boolean
      Try
        Dim Sid As SecurityIdentifier = pUser.User
        Return True
      Catch ex As Exception When TypeOf ex Is NotImplementedException OrElse TypeOf ex Is PlatformNotSupportedException
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Clears all flags. This is used when Path is empty.
    ''' </summary>
    Private Sub ResetRights()
      For Each kvp As KeyValuePair(Of String, AccessRight) In pRights
        With kvp.Value
          .Allow = False
          .Deny = False
        End With
      Next
    End Sub

    ''' <summary>
    ''' One pair of flags per right. Both can be True when Allow and Deny rules exist together, and
    ''' Deny then decides.
    ''' </summary>
    Private Class AccessRight

      Private pAllow As Boolean
      Private pDeny As Boolean

      Public Property Deny() As Boolean
        Get
          Return pDeny
        End Get
        Set(ByVal value As Boolean)
          pDeny = value
        End Set
      End Property

      Public Property Allow() As Boolean
        Get
          Return pAllow
        End Get
        Set(ByVal value As Boolean)
          pAllow = value
        End Set
      End Property

    End Class

  End Class

#End Region

End Class
