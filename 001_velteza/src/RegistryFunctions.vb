Option Strict Off

''' <summary>
''' Registry helpers that take the root hive as a name string. The Try routines work across two
''' hives: writes go to HKLM with HKCU as the fallback, and reads check HKCU first and then HKLM.
''' </summary>
Module RegistryFunctions

#Region "Constant and Global Variables Declarations"
    
    Dim m_lngRetVal As Integer

    ' Registry Specific Access Rights
    Private Const REG_NONE = 0
    Private Const REG_SZ = 1
    Private Const REG_EXPAND_SZ = 2
    Private Const REG_BINARY = 3
    Private Const REG_DWORD = 4
    Private Const REG_DWORD_LITTLE_ENDIAN = 4
    Private Const REG_DWORD_BIG_ENDIAN = 5
    Private Const REG_LINK = 6
    Private Const REG_MULTI_SZ = 7
    Private Const REG_RESOURCE_LIST = 8
    Private Const REG_FULL_RESOURCE_DESCRIPTOR = 9
    Private Const REG_RESOURCE_REQUIREMENTS_LIST = 10
#End Region

    ''' <summary>
    ''' Input neccessary parameters in order to obtain selected registry values
    '''  saved as an integer.
    ''' </summary>
    ''' <param name="strRootKey">E.g. strRootKey = "HKEY_LOCAL_MACHINE" </param>
    ''' <param name="strRegKeyPath">E.g. strRegKeyPath = "SOFTWARE\MyRegistryKey"</param>
    ''' <param name="ValueName">E.g. ValueName = "MySubKeyName"</param>
    ''' <returns>Returns saved integer held within registry.</returns>
    ''' <remarks></remarks>
    Public Function Get_RegistryInteger( _
      ByVal strRootKey As String, _
      ByVal strRegKeyPath As String, _
      ByVal ValueName As String) As Integer

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        ' Find Registry Key Root Location & Assign Key Root to RegKey Variable
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            RegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            RegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            RegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            RegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        ' An unrecognised root name leaves RegKey as Nothing, so OpenSubKey throws and the Catch
        ' returns 0. A Nothing root name throws at ToUpper, before this Try, and reaches the
        ' caller.
        Try
            ' Open the specified Subkey
            returnValue = RegKey.OpenSubKey(strRegKeyPath)
            ' Check to ensure RegKey isn't empty
            If Not returnValue Is Nothing Then
                ' Retrieve & Return Subkey Value
                Return CInt(returnValue.GetValue(ValueName))
            Else : Return 0
            End If
        Catch ex As Exception
            ' 0 is returned for a missing key, a missing value (CInt of Nothing is 0) and a value
            ' CInt cannot convert. Callers cannot tell these apart from a stored 0.
            Return 0
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Function

    ''' <summary>
    ''' looks in Cu and then in Lm registry keys
    ''' </summary>
    ''' <param name="strRegKeyPath"></param>
    ''' <param name="ValueName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetRegistryInteger( _
      ByVal strRegKeyPath As String, _
      ByVal ValueName As String) As Integer
        
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing
        'the registry value we want
        Dim result As Integer

        Try
            'check HKEY_CURRENT_USER
            RegKey = Microsoft.Win32.Registry.CurrentUser
            returnValue = RegKey.OpenSubKey(strRegKeyPath)
            If Not returnValue Is Nothing Then
                result = CInt(returnValue.GetValue(ValueName))
            Else
                result = 0
            End If
        Catch ex As Exception
            result = 0
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try

        'check HKEY_LOCAL_MACHINE, unless HKEY_CURRENT_USER holds the value, 0 included
        If result = 0 AndAlso Not DoesHKEYLoclUserSettingExist(strRegKeyPath, ValueName) Then
            Try
                RegKey = Microsoft.Win32.Registry.LocalMachine
                returnValue = RegKey.OpenSubKey(strRegKeyPath)
                If Not returnValue Is Nothing Then
                    result = CInt(returnValue.GetValue(ValueName))
                Else
                    result = 0
                End If
            Catch ex As Exception
                result = 0
            Finally
                If Not returnValue Is Nothing Then returnValue.Close()
            End Try
        End If

        ' 0 means HKCU holds 0, or neither hive held a value that CInt could convert.
        Return result
    End Function


    ''' <summary>
    ''' Input neccessary parameters in order to obtain selected registry values
    '''  saved as a string. To obtain registry values follow the format:
    ''' </summary>
    ''' <param name="strRootKey">E.g. strRootKey = "HKEY_LOCAL_MACHINE" </param>
    ''' <param name="strRegKeyPath">E.g. strRegKeyPath = "SOFTWARE\MyRegistryKey"</param>
    ''' <param name="ValueName">E.g. ValueName = "MySubKeyName"</param>
    ''' <returns>Returns saved string held within registry.</returns>
    ''' <remarks></remarks>
    Public Function Get_RegistryString( _
      ByVal strRootKey As String, _
      ByVal strRegKeyPath As String, _
      ByVal ValueName As String) As String

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        ' Find Registry Key Root Location & Assign Key Root to RegKey Variable
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            RegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            RegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            RegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            RegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        ' An unrecognised root name leaves RegKey as Nothing, so OpenSubKey throws and the Catch
        ' returns Nothing.
        Try
            ' Open the specified Subkey
            returnValue = RegKey.OpenSubKey(strRegKeyPath)
            ' Check to ensure RegKey isn't empty
            If Not returnValue Is Nothing Then
                ' Retrieve & Return Subkey Value
                Return returnValue.GetValue(ValueName).ToString
            Else : Return Nothing
            End If
        Catch ex As Exception
            ' A missing value also lands here, because ToString on the Nothing from GetValue
            ' throws.
            Return Nothing
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Function

    ''' <summary>
    ''' Input neccessary parameters in order to obtain selected registry values
    '''  saved as a string. To obtain registry values follows the format:
    ''' </summary>
    ''' <param name="strRegKeyPath">E.g. strRegKeyPath = "SOFTWARE\MyRegistryKey"</param>
    ''' <param name="ValueName">E.g. ValueName = "MySubKeyName"</param>
    ''' <returns>Returns saved string held within registry after searching in both
    ''' HKEY_CURRENT_USER and HKEY_LOCAL_MACHINE keys</returns>
    ''' <remarks></remarks>
    Public Function TryGetRegistryString( _
  ByVal strRegKeyPath As String, _
  ByVal ValueName As String) As String
        ' Declare New Regsty Key length
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing
        'the registry value we want
        Dim result As String

        'check HKEY_CURRENT_USER
        Try
            ' Assign Current User Key Root to RegKey variable
            RegKey = Microsoft.Win32.Registry.CurrentUser

            ' Open subkey within RegKey's key root
            returnValue = RegKey.OpenSubKey(strRegKeyPath)

            ' Check to ensure RegKey isn't empty
            If Not returnValue Is Nothing Then
                ' Retrieve & Return Subkey Value
                result = returnValue.GetValue(ValueName).ToString
            Else
                result = Nothing
            End If

        Catch ex As Exception
            result = Nothing
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try

        'check HKEY_LOCAL_MACHINE
        If result = Nothing Then
            Try
                ' Assign Local Machine Key Root to RegKey variable
                RegKey = Microsoft.Win32.Registry.LocalMachine
                ' Open subkey within RegKey's key root
                returnValue = RegKey.OpenSubKey(strRegKeyPath)
                ' Check to ensure RegKey isn't empty
                If Not returnValue Is Nothing Then
                    ' Retrieve & Return Subkey Value
                    result = returnValue.GetValue(ValueName).ToString
                Else
                    result = Nothing
                End If
            Catch ex As Exception
                result = Nothing
            Finally
                If Not returnValue Is Nothing Then returnValue.Close()
            End Try
        End If

        ' Nothing means neither hive gave a value, or both reads failed.
        Return result
    End Function

    ''' <summary>
    ''' Save a string variable or text into selected Windows registry sub key.
    ''' </summary>
    ''' <param name="strRootKey">strRootKey - Root Key including HKEY_LOCAL_MACHINE, HKEY_CURRENT_USER</param>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <param name="varRegData">varRegData - data which will be saved</param>
    ''' <remarks></remarks>
    Public Sub Write_RegistryString( _
      ByVal strRootKey As String, _
      ByVal strRegKeyPath As String, _
      ByVal strRegSubKey As String, _
      ByRef varRegData As String)

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing
        Dim succeeded As Boolean

        ' Find Registry Key Root Location & Assign Key Root to RegKey Variable
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            RegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            RegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            RegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            RegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        ' An unrecognised root name leaves RegKey as Nothing, so OpenSubKey throws and the message
        ' box shows the root name.
        Try
            ' Open the specified path
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)
            ' If it doesn't exist, create the path
            If returnValue Is Nothing Then
                ' CreateSubKey builds every missing level of the path in one call.
                returnValue = RegKey.CreateSubKey(strRegKeyPath)
            End If
            ' Check to make sure a key was returned
            If Not returnValue Is Nothing Then
                ' Set the Subkey Value based on var passed in
                returnValue.SetValue(strRegSubKey, varRegData)
            Else
                succeeded = False
            End If
            Exit Sub

        Catch ex As Exception
            ' This message box is the only report of a failure; the caller gets no result.
            MsgBox(strRootKey & vbCrLf & ex.Message)
            succeeded = False
            Exit Sub
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Save a string variable or text into selected Windows registry sub key.
    ''' </summary>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <param name="varRegData">varRegData - data which will be saved</param>
    ''' <remarks></remarks>
    Public Sub TryWriteRegistryString( _
        ByVal strRegKeyPath As String, _
        ByVal strRegSubKey As String, _
        ByRef varRegData As String)

        ' Declare New Registry Variable
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        ' Assign Local Machine Key Root to RegKey variable
        RegKey = Microsoft.Win32.Registry.LocalMachine

        ' A 32-bit process on 64-bit Windows sees HKLM\SOFTWARE through the WOW6432Node view.
        ' 32-bit and 64-bit sessions therefore keep separate HKLM values.
        Try
            ' Open the specified path
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)

            ' If it doesn't exist, create the path
            If returnValue Is Nothing Then
                returnValue = RegKey.CreateSubKey(strRegKeyPath)
            End If

            'set up local machine values
            If Not returnValue Is Nothing Then
                ' Set the Subkey Value based on var passed in
                returnValue.SetValue(strRegSubKey, varRegData)
            End If

            'delete the current user version of the value if this exists
            'because lm always takes priority
            Dim existsInCu As Boolean = DoesHKEYLoclUserSettingExist(strRegKeyPath, strRegSubKey)
            ' The readers check HKCU first, so a leftover HKCU copy would hide the value just
            ' written to HKLM. If the delete fails, Delete_RegistryValue shows a message box and
            ' the HKLM write stays in place.
            If existsInCu Then
                Delete_RegistryValue("HKEY_CURRENT_USER", strRegKeyPath, strRegSubKey)
            End If
            Exit Sub

        Catch ex As Exception
            'write it into the current user key if we can't do it in lm
            'this will work when running in dev mode
            ' Assign Current User Key Root to RegKey variable
            RegKey = Microsoft.Win32.Registry.CurrentUser

            ' Reached when opening, creating or setting in HKLM throws, for example when the
            ' process may not write to HKLM. The HKLM value is left as it was. The HKCU copy
            ' written here outranks it in the readers.
            Try
                ' Open the specified path
                returnValue = RegKey.OpenSubKey(strRegKeyPath, True)

                ' If it doesn't exist, create the path
                If returnValue Is Nothing Then
                    returnValue = RegKey.CreateSubKey(strRegKeyPath)
                End If

                'set up current user values
                If Not returnValue Is Nothing Then
                    ' Set the Subkey Value based on var passed in
                    returnValue.SetValue(strRegSubKey, varRegData)
                End If
            Catch ex2 As Exception
                ' Only a failure of the HKCU fallback is shown. The HKLM failure that led here is
                ' not.
                MsgBox("HKEY_CURRENT_USER" & vbCrLf & ex2.Message)
            End Try
            Exit Sub
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Save a integer variable into selected Windows registry sub key.
    ''' </summary>
    ''' <param name="strRootKey">strRootKey - Root Key including HKEY_LOCAL_MACHINE, HKEY_CURRENT_USER</param>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <param name="varRegData">varRegData - data which will be saved</param>
    ''' <remarks></remarks>
    Public Sub Write_RegistryInteger( _
        ByVal strRootKey As String, _
        ByVal strRegKeyPath As String, _
        ByVal strRegSubKey As String, _
        ByRef varRegData As Integer)

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing
        Dim succeeded As Boolean

        ' Find Registry Key Root Location & Assign Key Root to RegKey Variable
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            RegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            RegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            RegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            RegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        ' Open the specified path
        Try

            ' An unrecognised root name leaves RegKey as Nothing, so OpenSubKey throws into the
            ' silent Catch below.
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)
            ' If it doesn't exist, create the path
            If returnValue Is Nothing Then
                returnValue = RegKey.CreateSubKey(strRegKeyPath)
            End If
            ' Check to make sure a key was returned
            If Not returnValue Is Nothing Then
                ' Set the Subkey Value based on var passed in
                returnValue.SetValue(strRegSubKey, varRegData, Microsoft.Win32.RegistryValueKind.DWord)
            Else
                succeeded = False
            End If
            Exit Sub
        Catch ex As Exception
            ' As in the string writer, the message box is the only report of a failure.
            MsgBox(strRootKey & vbCrLf & ex.Message)
            succeeded = False
            Exit Sub
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Save a integer variable into selected Windows registry sub key.
    ''' </summary>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <param name="varRegData">varRegData - data which will be saved</param>
    ''' <remarks></remarks>
    Public Sub TryWriteRegistryInteger( _
        ByVal strRegKeyPath As String, _
        ByVal strRegSubKey As String, _
        ByRef varRegData As Integer)

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        ' Assign Local Machine Key Root to RegKey variable
        RegKey = Microsoft.Win32.Registry.LocalMachine

        Try
            ' Open the specified path
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)

            ' If it doesn't exist, create the path
            If returnValue Is Nothing Then
                returnValue = RegKey.CreateSubKey(strRegKeyPath)
            End If

            'set up local machine values
            If Not returnValue Is Nothing Then
                ' Set the Subkey Value based on var passed in
                returnValue.SetValue(strRegSubKey, varRegData, Microsoft.Win32.RegistryValueKind.DWord)
            End If

            'delete the current user version of the value if this exists
            'because lm always takes priority
            Dim existsInCu As Boolean = DoesHKEYLoclUserSettingExist(strRegKeyPath, strRegSubKey)
            ' The readers check HKCU first, so a leftover HKCU copy would hide the value just
            ' written to HKLM.
            If existsInCu Then
                Delete_RegistryValue("HKEY_CURRENT_USER", strRegKeyPath, strRegSubKey)
            End If
            Exit Sub

        Catch ex As Exception

            'write it into the current user key if we can't do it in lm
            'this will work when running in dev mode
            Try
                ' Assign Current User Key Root to RegKey variable
                RegKey = Microsoft.Win32.Registry.CurrentUser

                ' Open the specified path
                returnValue = RegKey.OpenSubKey(strRegKeyPath, True)

                ' If it doesn't exist, create the path
                If returnValue Is Nothing Then
                    returnValue = RegKey.CreateSubKey(strRegKeyPath)
                End If

                'set up current user values
                If Not returnValue Is Nothing Then
                    ' Set the Subkey Value based on var passed in
                    returnValue.SetValue(strRegSubKey, varRegData, Microsoft.Win32.RegistryValueKind.DWord)
                End If
            Catch ex2 As Exception
                MsgBox("HKEY_CURRENT_USER" & vbCrLf & ex2.Message)
            End Try
            ' When the HKCU fallback fails as well, a message box shows it, as in the string version.
            Exit Sub
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Returns true if an HKEY_CURRENT_USER setting exists fo this value
    ''' </summary>
    ''' <param name="strRegKeyPath"></param>
    ''' <param name="strRegSubKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoesHKEYLoclUserSettingExist( _
    ByVal strRegKeyPath As String, _
    ByVal strRegSubKey As String) As Boolean

        ' Declare New Registy Variable length
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing

        ' Check to see if a string variable exists in the HKCU registry
        Try
            ' Assign Current User Key Root to RegKey variable
            RegKey = Microsoft.Win32.Registry.CurrentUser
            ' The key is opened for writing. An HKCU key this process may only read therefore also
            ' reports False.
            Dim returnValue As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(strRegKeyPath, True)
            ' A missing key leaves returnValue as Nothing, and a missing value makes GetValue
            ' return Nothing. Either way the member access throws and the Catch reports False. Any
            ' present value, even an empty string, gives True.
            If returnValue.GetValue(strRegSubKey).ToString Is Nothing Then Return False Else Return True

        Catch ex As Exception
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Delete Key within selected Windows Registry Application Hive
    ''' </summary>
    ''' <param name="strRootKey">strRootKey - Root key of the registry sub key. It includes HKEY_LOCAL_MACHINE, HKEY_CURRENT_USER, etc.</param>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <remarks></remarks>
    Public Sub Delete_RegistryValue( _
    ByVal strRootKey As String, _
    ByVal strRegKeyPath As String, _
    ByVal strRegSubKey As String)

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        ' Find Registry Key Root Location & Assign Key Root to RegKey Variable
        If strRootKey.ToUpper = "HKEY_LOCAL_MACHINE" Then
            RegKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf strRootKey.ToUpper = "HKEY_USERS" Then
            RegKey = Microsoft.Win32.Registry.Users
        ElseIf strRootKey.ToUpper = "HKEY_CLASSES_ROOT" Then
            RegKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_USER" Then
            RegKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf strRootKey.ToUpper = "HKEY_CURRENT_CONFIG" Then
            RegKey = Microsoft.Win32.Registry.CurrentConfig
        End If

        ' An unrecognised root name leaves RegKey as Nothing, so OpenSubKey throws and the message
        ' box shows the root name.
        Try

            ' Open the specified path
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)

            ' If it exists, delete the value
            If Not (returnValue Is Nothing) Then
                ' Passing False to DeleteValue makes a value that is not there a no-op rather than
                ' an error.
                Call returnValue.DeleteValue(strRegSubKey, False)
            End If

            Exit Sub

        Catch ex As Exception
            MsgBox(strRootKey & vbCrLf & ex.Message)
            Exit Sub
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Delete registry value in HKEY_LOCAL_MACHINE and HKEY_CURRENT_USER
    ''' </summary>
    ''' <param name="strRegKeyPath">strRegKeyPath - Path of the registry key. E.g.: SOFTWARE\MyRegistryKey</param>
    ''' <param name="strRegSubKey">strRegSubKey - Name of sub key</param>
    ''' <remarks></remarks>
    Public Sub TryDeleteRegistryValue( _
   ByVal strRegKeyPath As String, _
   ByVal strRegSubKey As String)

        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim returnValue As Microsoft.Win32.RegistryKey = Nothing

        'delete from hklm
        Try
            ' Discover the path
            RegKey = Microsoft.Win32.Registry.LocalMachine
            ' Each hive has its own Try, so a failure in HKLM, such as lacking rights to write
            ' there, still lets the HKCU value be removed. All errors are dropped.
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)
            If Not (returnValue Is Nothing) Then
                Call returnValue.DeleteValue(strRegSubKey, False)
            End If
        Catch ex As Exception

        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try

        'delete from hkcu
        Try
            'find the path
            RegKey = Microsoft.Win32.Registry.CurrentUser
            returnValue = RegKey.OpenSubKey(strRegKeyPath, True)
            If Not (returnValue Is Nothing) Then
                ' Passing False to DeleteValue makes a value that is not there a no-op.
                Call returnValue.DeleteValue(strRegSubKey, False)
            End If
        Catch ex As Exception
        Finally
            If Not returnValue Is Nothing Then returnValue.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns true if the atuocad session is a 64 bit application
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Is64bit() As Boolean
        ' IntPtr.Size gives the pointer size of this process, not of Windows. It is 8 in a 64-bit
        ' process and 4 in a 32-bit one, even on 64-bit Windows.
        If IntPtr.Size = 8 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows the current version of windows
    ''' </summary>
    ''' <returns>A string representing the version of windows being run</returns>
    ''' <remarks></remarks>
    Public Function getVersion() As String

        Dim version As String = ""

        'get the operating system
        Dim os As OperatingSystem = Environment.OSVersion

        'Get version information about the os.
        Select Case (os.Platform)

            ' A 9x minor version other than 0, 10 or 90 leaves version as the empty string.
            Case PlatformID.Win32Windows
                'This is a pre-NT version of Windows
                Select Case (os.Version.Minor)
                    Case 0
                        version = "Windows 95"
                        Exit Select
                    Case 10
                        version = "Windows 98"
                        Exit Select
                    Case 90
                        version = "Windows Millennium"
                        Exit Select

                End Select
                Exit Select

            Case PlatformID.Win32NT
                'This is one of the NT based operating systems
                Select Case (os.Version.Major)
                    Case 3
                        version = "Windows NT 3.51"
                        Exit Select

                    Case 4
                        version = "Windows NT 4.0"
                        Exit Select

                    Case 5
                        If os.Version.Minor = 0 Then
                            version = "Windows 2000"
                        ElseIf os.Version.Minor = 1 Then
                            version = "Windows XP"
                        Else
                            ' Every 5.x minor of 2 or above is reported as Windows Server 2003.
                            version = "Windows Server 2003"
                        End If
                        Exit Select

                    Case 6
                        If os.Version.Minor = 0 Then
                            version = "Windows Vista"
                        ElseIf os.Version.Minor = 1 Then
                            version = "Windows 7"
                        ElseIf os.Version.Minor = 2 Then
                            version = "Windows 8"
                        Else
                            version = "Windows 8.1"
                        End If
                        Exit Select

                    Case 10
                        version = "Windows 10"
                        Exit Select
                
                End Select
               
            ' "Failed" is returned only when the platform is neither Win32Windows nor Win32NT.
            Case Else
                version = "Failed"

        End Select

        os = Nothing
        Return version
    End Function
End Module
