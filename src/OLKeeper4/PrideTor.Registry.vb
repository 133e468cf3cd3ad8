Option Explicit On

Imports Microsoft.Win32

Partial Class PrideTor
  ''' <summary>
  ''' Thin wrappers over RegistryKey. Keys are opened read-only except for writes and deletes.
  ''' </summary>
  Friend Class Registry

    ''' <summary>
    ''' Returns Nothing when the subkey or the value is missing.
    ''' </summary>
    Friend Shared Function GetValue(ByVal Key As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal Name As String) As Object
      Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
        Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
      End Using
    End Function

    ''' <summary>
    ''' Returns "" when the subkey or the value is missing. A value that is not a string goes
    ''' through CType.
    ''' </summary>
    Friend Shared Function GetValueString(ByVal Key As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal Name As String) As String
      Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
        Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
      End Using
    End Function

    ''' <summary>
    ''' Creates the subkey path if it is missing, then writes. The stored kind follows the .NET type
    ''' of Value: a String becomes REG_SZ and an Integer becomes REG_DWORD.
    ''' </summary>
    Friend Shared Sub SetValue(ByVal Key As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal Name As String, ByVal Value As Object)
      Using k As Microsoft.Win32.RegistryKey = Key.CreateSubKey(SubKey)
        If k Is Nothing = False Then
          k.SetValue(Name, Value)
        End If
      End Using
    End Sub

    ''' <summary>
    ''' Deleting a value that does not exist throws ArgumentException. A missing subkey is ignored.
    ''' </summary>
    Friend Shared Sub DeleteValue(ByVal Key As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal Name As String)
      Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey, True)
        If k Is Nothing = False Then
          k.DeleteValue(Name)
        End If
      End Using
    End Sub

#Region " CurrentUser Registry Keys "

    ''' <summary>
    ''' The same operations, fixed to HKEY_CURRENT_USER.
    ''' </summary>
    Friend Class CurrentUser

      Friend Shared ReadOnly Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

      Friend Shared Function GetValue(ByVal SubKey As String, ByVal Name As String) As Object
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
          Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
        End Using
      End Function

      Friend Shared Function GetValueString(ByVal SubKey As String, ByVal Name As String) As String
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
          Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
        End Using
      End Function

      Friend Shared Sub SetValue(ByVal SubKey As String, ByVal Name As String, ByVal Value As Object)
        Using k As Microsoft.Win32.RegistryKey = Key.CreateSubKey(SubKey)
          If k Is Nothing = False Then
            k.SetValue(Name, Value)
          End If
        End Using
      End Sub

      Friend Shared Sub DeleteValue(ByVal SubKey As String, ByVal Name As String)
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey, True)
          If k Is Nothing = False Then
            k.DeleteValue(Name)
          End If
        End Using
      End Sub

      ''' <summary>
      ''' Values directly under the add-in's own key. AppSettings below uses its Settings subkey.
      ''' </summary>
      Friend Class AppRoot

        ''' <summary>
        ''' Computed once from ThisApp.DisplayName when the class is first used.
        ''' </summary>
        Friend Shared SubKey As String = "Software\PrideTor\" & ThisApp.DisplayName & "\"

        Friend Shared Function GetValue(ByVal Name As String) As Object
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
          End Using
        End Function

        Friend Shared Function GetValueString(ByVal Name As String) As String
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
          End Using
        End Function

        Friend Shared Sub SetValue(ByVal Name As String, ByVal Value As Object)
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.CreateSubKey(SubKey)
            If k Is Nothing = False Then
              k.SetValue(Name, Value)
            End If
          End Using
        End Sub

        Friend Shared Sub DeleteValue(ByVal Name As String)
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey, True)
            If k Is Nothing = False Then
              k.DeleteValue(Name)
            End If
          End Using
        End Sub

      End Class

      Friend Class AppSettings

        Friend Shared SubKey As String = "Software\PrideTor\" & ThisApp.DisplayName & "\Settings\"

        Friend Shared Function GetValue(ByVal Name As String) As Object
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
          End Using
        End Function

        Friend Shared Function GetValueString(ByVal Name As String) As String
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
          End Using
        End Function

        Friend Shared Sub SetValue(ByVal Name As String, ByVal Value As Object)
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.CreateSubKey(SubKey)
            If k Is Nothing = False Then
              k.SetValue(Name, Value)
            End If
          End Using
        End Sub

        Friend Shared Sub DeleteValue(ByVal Name As String)
          Using k As Microsoft.Win32.RegistryKey = CurrentUser.Key.OpenSubKey(SubKey, True)
            If k Is Nothing = False Then
              k.DeleteValue(Name)
            End If
          End Using
        End Sub

      End Class

    End Class

#End Region

#Region " LocalMachine Registry Keys "

    ''' <summary>
    ''' The same operations on HKEY_LOCAL_MACHINE. Writing there needs administrative rights. A
    ''' 32-bit process on 64-bit Windows is redirected below Wow6432Node for Software keys.
    ''' </summary>
    Friend Class LocaleMachine

      Friend Shared ReadOnly Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine

      Friend Shared Function GetValue(ByVal SubKey As String, ByVal Name As String) As Object
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
          Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
        End Using
      End Function

      Friend Shared Function GetValueString(ByVal SubKey As String, ByVal Name As String) As String
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey)
          Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
        End Using
      End Function

      Friend Shared Sub SetValue(ByVal SubKey As String, ByVal Name As String, ByVal Value As Object)
        Using k As Microsoft.Win32.RegistryKey = Key.CreateSubKey(SubKey)
          If k Is Nothing = False Then
            k.SetValue(Name, Value)
          End If
        End Using
      End Sub

      Friend Shared Sub DeleteValue(ByVal SubKey As String, ByVal Name As String)
        Using k As Microsoft.Win32.RegistryKey = Key.OpenSubKey(SubKey, True)
          If k Is Nothing = False Then
            k.DeleteValue(Name)
          End If
        End Using
      End Sub

      Friend Class AppRoot

        Friend Shared SubKey As String = "Software\PrideTor\" & ThisApp.DisplayName & "\"

        Friend Shared Function GetValue(ByVal Name As String) As Object
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
          End Using
        End Function

        Friend Shared Function GetValueString(ByVal Name As String) As String
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
          End Using
        End Function

        Friend Shared Sub SetValue(ByVal Name As String, ByVal Value As Object)
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.CreateSubKey(SubKey)
            If k Is Nothing = False Then
              k.SetValue(Name, Value)
            End If
          End Using
        End Sub

        Friend Shared Sub DeleteValue(ByVal Name As String)
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey, True)
            If k Is Nothing = False Then
              k.DeleteValue(Name)
            End If
          End Using
        End Sub

      End Class

      Friend Class AppSettings

        ''' <summary>
        ''' Same layout as CurrentUser.AppSettings, but machine-wide.
        ''' </summary>
        Friend Shared SubKey As String = "Software\PrideTor\" & ThisApp.DisplayName & "\Settings\"

        Friend Shared Function GetValue(ByVal Name As String) As Object
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, Nothing, k.GetValue(Name, Nothing))
          End Using
        End Function

        Friend Shared Function GetValueString(ByVal Name As String) As String
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey)
            Return If(k Is Nothing, "", CType(k.GetValue(Name, String.Empty), String))
          End Using
        End Function

        Friend Shared Sub SetValue(ByVal Name As String, ByVal Value As Object)
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.CreateSubKey(SubKey)
            If k Is Nothing = False Then
              k.SetValue(Name, Value)
            End If
          End Using
        End Sub

        Friend Shared Sub DeleteValue(ByVal Name As String)
          Using k As Microsoft.Win32.RegistryKey = LocaleMachine.Key.OpenSubKey(SubKey, True)
            If k Is Nothing = False Then
              k.DeleteValue(Name)
            End If
          End Using
        End Sub

      End Class

    End Class

#End Region

  End Class
End Class
