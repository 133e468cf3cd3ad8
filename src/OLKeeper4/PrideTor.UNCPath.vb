Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Partial Class PrideTor
''' <summary>
''' Turns the path of a mapped network drive into its UNC form through WNetGetUniversalName.
''' </summary>
Friend Class UNCPath

  <System.Serializable(), System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> Private Class UNCPathStruct
    <MarshalAs(UnmanagedType.LPStr)> Public UniversalName As String
    <MarshalAs(UnmanagedType.LPStr)> Public ConnectionName As String
    <MarshalAs(UnmanagedType.LPStr)> Public RemainingPath As String
  End Class

  <DllImport("mpr.dll")> _
  Private Shared Function WNetGetUniversalName(ByVal lpLocalPath As String, <MarshalAs(UnmanagedType.U4)> ByVal dwInfoLevel As Integer, ByVal lpBuffer As IntPtr, <MarshalAs(UnmanagedType.U4)> ByRef lpBufferSize As Integer) As Integer
  End Function

  ''' <summary>
  ''' The result always ends with a backslash, so callers append the file name directly. A local or
  ''' unmapped path comes back unchanged apart from that backslash.
  ''' </summary>
  Friend Shared Function GetUncPath(ByVal Path As String) As String
    Dim iBufferSize As Integer = 2000
    Dim ptrBuffer As System.IntPtr = Marshal.AllocHGlobal(iBufferSize)

    Try
      ' WNetGetUniversalName API retrieves a drive-based or UNC path 
      Dim nRet As Integer = UNCPath.WNetGetUniversalName(Path, &H2, ptrBuffer, iBufferSize)
      'If the function call succeeds, the return value is zero.
      If nRet = 0 Then
        Dim objUNCPath As New UNCPathStruct
        Marshal.PtrToStructure(ptrBuffer, objUNCPath)
        Directory.QualifyPath(objUNCPath.UniversalName)
        Return objUNCPath.UniversalName
      Else
        Dim s As String = Path
        Directory.QualifyPath(s)
        Return s
      End If
    Finally
      Marshal.FreeHGlobal(ptrBuffer)
    End Try
  End Function

End Class
End Class
