Imports Microsoft.Win32
''' <summary>
''' Settings helpers. The functions that take a hive name work on that one hive only. The Try*
''' functions read HKCU before HKLM and write HKLM before HKCU.
''' </summary>
Module RegistryFunctions

    ' registry value types
    '
    Const REG_NONE = 0                      ' No value type
    Const REG_SZ = 1                        ' Unicode null-terminated string
    Const REG_EXPAND_SZ = 2                 ' Unicode null-terminated string (with embedded environment variables)
    Const REG_BINARY = 3                    ' Free form binary
    Const REG_DWORD = 4                     ' 32-bit number
    Const REG_DWORD_LITTLE_ENDIAN = 4       ' 32-bit number (same as REG_DWORD)
    Const REG_DWORD_BIG_ENDIAN = 5          ' 32-bit number
    Const REG_LINK = 6                      ' Symbolic Link (unicode)
    Const REG_MULTI_SZ = 7                  ' Multiple Unicode strings
    Const REG_RESOURCE_LIST = 8             ' Resource list in the resource map
    Const REG_FULL_RESOURCE_DESCRIPTOR = 9  ' Resource list in the hardware description
    Const REG_RESOURCE_REQUIREMENTS_LIST = 10

    Dim m_lngRetVal As Integer

    ''' <summary>
    ''' Retrieves the specified Integer value of a Registry Value matching the exact path in the given root key
    ''' </summary>
    ''' <param name="strRootKey">The root key in the registry such as HKEY_CURRENT_USER etc.</param>
    ''' <param name="strRegKeyPath">The registry key path where this value is to be read from.</param>
    ''' <param name="ValueName">The name of the value in the registry that is to be read.</param>
    ''' <returns>integer value of the registry value</returns>
    ''' <remarks></remarks>
    Public Function Get_RegistryInteger(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal ValueName As String) As Integer
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing

        ' Matching ignores case but needs the full hive name: "hkey_local_machine" works, "HKLM"
        ' does not.
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            rootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            rootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            rootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            rootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            rootKey = Registry.CurrentConfig
        Else
            rootKey = Nothing
        End If

        ' An unrecognised root name leaves rootKey as Nothing, so OpenSubKey throws and the Catch
        ' returns 0.
        Try
            regSubKey = rootKey.OpenSubKey(strRegKeyPath)

            If Not regSubKey Is Nothing Then
                ' A missing value gives CInt(Nothing), which is 0. Text that is not a number
                ' throws, and the Catch returns 0. A REG_SZ holding "12" reads as 12.
                Get_RegistryInteger = CInt(regSubKey.GetValue(ValueName))
            Else
                Get_RegistryInteger = 0
            End If

        Catch ex As Exception
            Get_RegistryInteger = 0
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Attempts to retrieve an integer value from the registry. the function tries and get the 
    ''' value from HKEY_CURRENT_USER. If the function retruns no result, we try and get the value 
    ''' from HKEY_LOCAL_MACHINE before returning failure.
    ''' </summary>
    ''' <param name="strRegKeyPath">Is the path to any registry subkey within HKCU and HKLM</param>
    ''' <param name="ValueName">is the value name refrencing the integer value the caller want to retrieve</param>
    ''' <returns>the integer value on success or 0 on no value found</returns>
    ''' <remarks></remarks>
    Public Function TryGetRegistryInteger(ByVal strRegKeyPath As String, ByVal ValueName As String) As Integer
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing

        Try
            rootKey = Registry.CurrentUser
            regSubKey = rootKey.OpenSubKey(strRegKeyPath)
            If Not regSubKey Is Nothing Then
                TryGetRegistryInteger = CInt(regSubKey.GetValue(ValueName))
            Else
                TryGetRegistryInteger = 0
            End If
        Catch ex As Exception
            TryGetRegistryInteger = 0
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

        ' A 0 read from HKCU falls through to HKLM only when HKCU holds no such value, so a stored
        ' per-user 0 is kept.
        If TryGetRegistryInteger = 0 AndAlso Not DoesHKEYLoclUserSettingExist(strRegKeyPath, ValueName) Then
            Try
                rootKey = Registry.LocalMachine
                regSubKey = rootKey.OpenSubKey(strRegKeyPath)
                If Not regSubKey Is Nothing Then
                    TryGetRegistryInteger = CInt(regSubKey.GetValue(ValueName))
                Else
                    TryGetRegistryInteger = 0
                End If
            Catch ex As Exception
                TryGetRegistryInteger = 0
            Finally
                If Not regSubKey Is Nothing Then regSubKey.Close()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Retrieves the specified string from the specified Hive, path and key name supplied by the caller
    ''' </summary>
    ''' <param name="strRootKey">The root key in the registry such as HKEY_CURRENT_USER etc.</param>
    ''' <param name="strRegKeyPath">The registry key where the search path begins.</param>
    ''' <param name="ValueName">The name of the value in the registry that is to be read.</param>
    ''' <returns>a string containing the value that was returned from the specified hive,path and subkey</returns>
    ''' <remarks></remarks>
    Public Function Get_RegistryString(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal ValueName As String) As String
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing

        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            rootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            rootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            rootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            rootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            rootKey = Registry.CurrentConfig
        Else
            rootKey = Nothing
        End If

        Try
            regSubKey = rootKey.OpenSubKey(strRegKeyPath)

            If Not regSubKey Is Nothing Then
                ' When the key exists but the value does not, GetValue returns Nothing and
                ' ToString throws. The Catch then returns Nothing.
                Get_RegistryString = regSubKey.GetValue(ValueName).ToString
            Else
                Get_RegistryString = Nothing
            End If

        Catch ex As Exception
            Get_RegistryString = Nothing
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' attempts to retrieve a registry stringvalue from the registry and first check HKCU and then HKLM
    ''' </summary>
    ''' <param name="strRegKeyPath">the registry path without the root key HKCU and HKLM</param>
    ''' <param name="ValueName">the value name the caller want to receive and there for refrences</param>
    ''' <returns>the string value of the registry key, if nothing is found Nothing is returned.</returns>
    ''' <remarks></remarks>
    Public Function TryGetRegistryString(ByVal strRegKeyPath As String, ByVal ValueName As String) As String
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing

        Try
            rootKey = Registry.CurrentUser
            regSubKey = rootKey.OpenSubKey(strRegKeyPath)

            If Not regSubKey Is Nothing Then
                TryGetRegistryString = regSubKey.GetValue(ValueName).ToString
            Else
                TryGetRegistryString = Nothing
            End If

        Catch ex As Exception
            TryGetRegistryString = Nothing
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

        ' In Visual Basic, comparing a string to Nothing with = is also true for an empty string.
        ' An empty HKCU value falls through to HKLM just like a missing one.
        If TryGetRegistryString = Nothing Then
            Try
                rootKey = Registry.LocalMachine
                regSubKey = rootKey.OpenSubKey(strRegKeyPath)

                If Not regSubKey Is Nothing Then
                    TryGetRegistryString = regSubKey.GetValue(ValueName).ToString
                Else
                    TryGetRegistryString = Nothing
                End If

            Catch ex As Exception
                TryGetRegistryString = Nothing
            Finally
                If Not regSubKey Is Nothing Then regSubKey.Close()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Writes the specified string to the specified Hive, path and key name supplied by the caller
    ''' </summary>
    ''' <param name="strRootKey">The root key in the registry such as HKEY_CURRENT_USER etc.</param>
    ''' <param name="strRegKeyPath">The registry key where the search path begins.</param>
    ''' <param name="strRegSubKey">The name of the value in the registry that is to be written.</param>
    ''' <param name="varRegData">The data that is to be written.</param>
    ''' <remarks></remarks>
    Public Sub Write_RegistryString(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal strRegSubKey As String, ByRef varRegData As String)
        Dim blnSuccess As Boolean
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            rootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            rootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            rootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            rootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            rootKey = Registry.CurrentConfig
        Else : rootKey = Nothing
        End If

        Try
            ' The key is opened writable. CreateSubKey also creates any missing intermediate keys
            ' of the path.
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If regSubKey Is Nothing Then
                regSubKey = rootKey.CreateSubKey(strRegKeyPath)
            End If

            If Not regSubKey Is Nothing Then
                ' A String argument is stored as REG_SZ, which Get_RegistryString and
                ' TryGetRegistryString read back.
                regSubKey.SetValue(strRegSubKey, varRegData)
            Else
                blnSuccess = False
            End If

        Catch ex As Exception
            ' This writer reports failures in a message box, as Write_RegistryInteger does.
            MsgBox(strRootKey & ControlChars.NewLine & ex.Message)
            blnSuccess = False
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try


    End Sub

    Public Sub TryWriteRegistryString(ByVal strRegKeyPath As String, ByVal strRegSubKey As String, ByRef varRegData As String)
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing
        rootKey = Registry.LocalMachine

        ' Opening HKLM for writing usually needs administrator rights. When that throws, the Catch
        ' writes the same value under HKCU, where the readers look first.
        Try

            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If regSubKey Is Nothing Then
                regSubKey = rootKey.CreateSubKey(strRegKeyPath)
            End If

            If (Not regSubKey Is Nothing) Then
                regSubKey.SetValue(strRegSubKey, varRegData)
            End If

            ' The HKLM value has just been written, and the readers check HKCU first. A leftover
            ' per-user copy would hide the new value, so it is removed here.
            If (DoesHKEYLoclUserSettingExist(strRegKeyPath, strRegSubKey)) Then
                ' DoesHKEYLoclUserSettingExist and Delete_RegistryValue handle their own errors. A
                ' failed check or delete here never reaches the HKCU fallback below.
                Delete_RegistryValue("HKEY_CURRENT_USER", strRegKeyPath, strRegSubKey)
            End If

        Catch ex As Exception
            ' Only reached when the HKLM attempt threw, so the setting then lives per user.
            rootKey = Registry.CurrentUser

            Try
                regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

                If regSubKey Is Nothing Then
                    regSubKey = rootKey.CreateSubKey(strRegKeyPath)
                End If

                If Not regSubKey Is Nothing Then
                    regSubKey.SetValue(strRegSubKey, varRegData)
                End If

            Catch exR As Exception
                ' As in TryWriteRegistryInteger, a failure in the HKCU fallback is shown to the user.
                MsgBox("HKEY_CURRENT_USER" & ControlChars.NewLine & exR.Message)
            End Try

        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the specified Integer value to the Registry matching the exact path given.
    ''' </summary>
    ''' <param name="strRootKey">The root key in the registry such as HKEY_CURRENT_USER etc.</param>
    ''' <param name="strRegKeyPath">The registry key where the search path begins.</param>
    ''' <param name="strRegSubKey">The name of the integer value in the registry that is to be written.</param>
    ''' <param name="varRegData">The data by ref that is to be written.</param>
    ''' <remarks></remarks>
    Public Sub Write_RegistryInteger(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal strRegSubKey As String, ByRef varRegData As Integer)
        Dim blnSuccess As Boolean
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            rootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            rootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            rootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            rootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            rootKey = Registry.CurrentConfig
        Else : rootKey = Nothing
        End If

        Try
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If regSubKey Is Nothing Then
                regSubKey = rootKey.CreateSubKey(strRegKeyPath)
            End If

            If Not regSubKey Is Nothing Then
                ' Stored as REG_DWORD, so the value keeps a numeric registry type and reads back
                ' through CInt unchanged.
                regSubKey.SetValue(strRegSubKey, varRegData, RegistryValueKind.DWord)

            Else
                blnSuccess = False
            End If

        Catch ex As Exception
            MsgBox(strRootKey & ControlChars.NewLine & ex.Message)
            blnSuccess = False
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Sub

    ''' <summary>
    ''' attempts to write the specified value to teh registry given the specified hives and path. The function will
    ''' start with HKEY_LOCAL_MACHINE as it is the prefered location for this setting. In the case of debug and user
    ''' stting limmitation it will write the setting to HKEY_CURRENT_USER if HKEY_LOCAL_MACHINE fails
    ''' </summary>
    ''' <param name="strRegKeyPath">is the group path within the Software area of the registry where this setting is to be added</param>
    ''' <param name="strRegSubKey">is the sub key name where the value is to be stored</param>
    ''' <param name="varRegData">is the value to be stored for later recal</param>
    ''' <remarks></remarks>
    Public Sub TryWriteRegistryInteger(ByVal strRegKeyPath As String, ByVal strRegSubKey As String, ByRef varRegData As Integer)
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing
        rootKey = Registry.LocalMachine

        Try
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If regSubKey Is Nothing Then
                regSubKey = rootKey.CreateSubKey(strRegKeyPath)
            End If

            If Not regSubKey Is Nothing Then
                regSubKey.SetValue(strRegSubKey, varRegData, RegistryValueKind.DWord)
            End If

            ' Same as the string version: drop the HKCU copy so that HKCU-first reads return the
            ' machine-wide value just written.
            If (DoesHKEYLoclUserSettingExist(strRegKeyPath, strRegSubKey)) Then
                Delete_RegistryValue("HKEY_CURRENT_USER", strRegKeyPath, strRegSubKey)
            End If


        Catch ex As Exception

            ' Errors in the HKCU fallback are shown in a message box, as in the string version.
            Try
                rootKey = Registry.CurrentUser
                regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

                If regSubKey Is Nothing Then
                    regSubKey = rootKey.CreateSubKey(strRegKeyPath)
                End If

                If Not regSubKey Is Nothing Then
                    regSubKey.SetValue(strRegSubKey, varRegData, RegistryValueKind.DWord)
                End If

            Catch exR As Exception
                MsgBox("HKEY_CURRENT_USER" & ControlChars.NewLine & exR.Message)
            End Try
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Determines whether the specified setting exists under HKEY_CURRENT_USER at the given path.
    ''' </summary>
    ''' <param name="strRegKeyPath">is the group path within the Software area of the registry where this setting is stored</param>
    ''' <param name="strRegSubKey">is the sub key name where the value is stored</param>
    ''' <returns>True if the setting exists</returns>
    ''' <remarks></remarks>
    Public Function DoesHKEYLoclUserSettingExist(ByVal strRegKeyPath As String, ByVal strRegSubKey As String) As Boolean
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing
        Dim strSetting As String
        rootKey = Nothing

        Try
            rootKey = Registry.CurrentUser
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)
            ' A missing key makes regSubKey Nothing, and a missing value makes GetValue return
            ' Nothing. Either one throws here, which returns False. An existing empty string
            ' counts as present.
            strSetting = regSubKey.GetValue(strRegSubKey).ToString

            If (strSetting Is Nothing) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Function


    ''' <summary>
    ''' Removes the specified value from the Registry matching the exact path given.
    ''' </summary>
    ''' <param name="strRootKey">The root key in the registry such as HKEY_CURRENT_USER etc.</param>
    ''' <param name="strRegKeyPath">The registry key where the search path begins.</param>
    ''' <param name="strRegSubKey">The string name of the value in the registry that is to be removed.</param>
    ''' <remarks></remarks>
    Public Sub Delete_RegistryValue(ByVal strRootKey As String, ByVal strRegKeyPath As String, ByVal strRegSubKey As String)
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            rootKey = Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            rootKey = Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            rootKey = Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            rootKey = Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            rootKey = Registry.CurrentConfig
        Else : rootKey = Nothing
        End If

        Try
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If Not regSubKey Is Nothing Then
                ' A missing key or value is skipped silently. Only errors such as missing rights
                ' or an unknown root name reach the message box.
                regSubKey.DeleteValue(strRegSubKey, False)
            End If

        Catch ex As Exception
            MsgBox(strRootKey & ControlChars.NewLine & ex.Message)
        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Sub

    Public Sub TryDeleteRegistryValue(ByVal strRegKeyPath As String, ByVal strRegSubKey As String)
        Dim rootKey As RegistryKey
        Dim regSubKey As RegistryKey = Nothing

        rootKey = Nothing

        ' Each hive has its own Try, so a failure on HKLM, such as missing rights, still lets the
        ' HKCU copy be removed.
        Try
            rootKey = Registry.LocalMachine
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If Not regSubKey Is Nothing Then
                ' Passing False makes a missing value a no-op instead of an error.
                regSubKey.DeleteValue(strRegSubKey, False)
            End If

        Catch ex As Exception

        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

        Try
            rootKey = Registry.CurrentUser
            regSubKey = rootKey.OpenSubKey(strRegKeyPath, True)

            If Not regSubKey Is Nothing Then
                regSubKey.DeleteValue(strRegSubKey, False)
            End If

        Catch ex As Exception

        Finally
            If Not regSubKey Is Nothing Then regSubKey.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Determins if the system is running 64bit OS 
    ''' </summary>
    ''' <returns>Boolean True=64bit</returns>
    ''' <remarks></remarks>
    Public Function Is64bit() As Boolean

        ' is this 64bit Windows platform?
        If Environment.Is64BitOperatingSystem Then
            ' This describes the OS, not the process, so a 32-bit process on 64-bit Windows also
            ' gets True.
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Determines the windows version during runtime
    ''' </summary>
    ''' <returns>String with the specefic version type</returns>
    ''' <remarks></remarks>
    Public Function getVersion() As String
        Dim osInfo As OperatingSystem = Environment.OSVersion
        Dim Version As String = ""

        ' Any other Win32NT major version, and any unlisted minor under Win32Windows, leaves the
        ' empty string. Only a non-Windows platform ID gives "Failed".
        Select Case osInfo.Platform

            Case PlatformID.Win32Windows

                ' Windows 95, 98, Millennium
                Select Case osInfo.Version.Minor
                    Case 0
                        Version = "Windows 95"
                    Case 10
                        Version = "Windows 98"
                    Case 90
                        Version = "Windows Millennium"
                End Select

            Case PlatformID.Win32NT
                ' Windows NT, 2000, XP, 2003, Vista

                Select Case osInfo.Version.Major
                    Case 3
                        ' Windows NT
                        Version = "Windows NT 3.51"
                    Case 4
                        ' Windows NT 4.0
                        Version = "Windows NT 4.0"
                    Case 5
                        ' Windows 2000, XP or Windows Server 2003
                        If osInfo.Version.Minor = 0 Then
                            Version = "Windows 2000"
                        ElseIf osInfo.Version.Minor = 1 Then
                            Version = "Windows XP"
                        Else
                            ' Every 5.x minor above 1 is reported as Windows Server 2003.
                            Version = "Windows Server 2003"
                        End If
                    Case 6
                        ' Windows Vista, Windows 7, Windows 8, Windows 8.1
                        If osInfo.Version.Minor = 0 Then
                            Version = "Windows Vista" ' Version (6.0)
                        ElseIf osInfo.Version.Minor = 1 Then
                            Version = "Windows 7" ' Version (6.1)
                        ElseIf osInfo.Version.Minor = 2 Then
                            Version = "Windows 8" ' Version (6.2)
                        Else
                            Version = "Windows 8.1" ' Version (6.3)
                        End If
                    Case 10
                        Version = "Windows 10"

                End Select

            ' Callers can tell an unknown platform ("Failed") apart from an unlisted Windows
            ' version ("").
            Case Else
                Version = "Failed"
        End Select

        osInfo = Nothing
        Return Version
    End Function
End Module
