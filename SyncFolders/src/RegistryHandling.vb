' Wraps string reads and writes, key creation and value deletion in a registry hive, reporting
' success as a Boolean instead of throwing. Each public routine resolves the hive through
' GetHiveKey. All but RegistryKeyExists first check that the key exists: a missing key makes Read,
' Set and Delete return False, while Create then makes the key. Exceptions are caught and become
' False.
Imports Microsoft.Win32
Module RegistryHandling
    Public Function ReadRegistryStringValue(Hive As RegistryHive, Key As String, ValueName As String, ByRef ValueFromRegistry As String) As Boolean
        ' Cleared first so the caller gets an empty string when the key is missing and False comes
        ' back before any read.
        ValueFromRegistry = ""

        If Not RegistryKeyExists(Hive, Key) Then
            Return False
        End If

        ' Stays True even if ValueName is absent, since GetValue then returns Nothing rather than
        ' throwing.
        ReadRegistryStringValue = True
        Try
            Dim RegHive As RegistryKey = GetHiveKey(Hive)
            Using RegKey As RegistryKey = RegHive.OpenSubKey(Key)
                ValueFromRegistry = CStr(RegKey.GetValue(ValueName))
            End Using
            RegHive.Close()
        Catch ex As Exception
            ReadRegistryStringValue = False
        End Try
    End Function

    Public Function SetRegistryStringValue(Hive As RegistryHive, Key As String, ValueName As String, NewValue As String) As Boolean
        ' The key is never created here; the caller must call CreateRegistryKey first, or this
        ' returns False.
        If Not RegistryKeyExists(Hive, Key) Then
            Return False
        End If

        SetRegistryStringValue = True
        Try
            Dim RegHive As RegistryKey = GetHiveKey(Hive)
            ' Opened writable, because a read-only handle would make SetValue throw and the
            ' function return False.
            Dim RegKey As RegistryKey = RegHive.OpenSubKey(Key, True)
            RegKey.SetValue(ValueName, NewValue)

            RegKey.Close()
            RegHive.Close()
        Catch ex As Exception
            SetRegistryStringValue = False
        End Try
    End Function

    Public Function CreateRegistryKey(Hive As RegistryHive, Key As String) As Boolean
        CreateRegistryKey = True

        ' An existing key counts as success, so repeated calls do nothing further and still return
        ' True.
        If RegistryKeyExists(Hive, Key) Then
            Return True
        End If

        Try
            Dim RegHive As RegistryKey = GetHiveKey(Hive)

            RegHive.CreateSubKey(Key)

            RegHive.Close()
        Catch ex As Exception
            CreateRegistryKey = False
        End Try
    End Function

    Public Function DeleteRegistryValue(Hive As RegistryHive, Key As String, ValueName As String) As Boolean
        If Not RegistryKeyExists(Hive, Key) Then
            Return False
        End If

        DeleteRegistryValue = True
        Try

            Dim RegHive As RegistryKey = GetHiveKey(Hive)
            Dim RegKey As RegistryKey = RegHive.OpenSubKey(Key, True)

            ' Passing False suppresses the error for a missing value, so deleting an absent name
            ' still returns True.
            RegKey.DeleteValue(ValueName, False)

            RegKey.Close()
            RegHive.Close()

        Catch ex As Exception
            DeleteRegistryValue = False
        End Try
    End Function

    Public Function RegistryKeyExists(Hive As RegistryHive, Key As String) As Boolean
        Dim RegKey As RegistryKey = Nothing

        RegistryKeyExists = True

        Try
            Dim RegHive As RegistryKey = GetHiveKey(Hive)
            ' OpenSubKey returns Nothing rather than throwing for an absent key; exceptions such
            ' as denied access also yield False below.
            RegKey = RegHive.OpenSubKey(Key)

            If IsNothing(RegKey) Then
                RegistryKeyExists = False
            Else
                RegKey.Close()
            End If

            RegHive.Close()
        Catch ex As Exception
            RegistryKeyExists = False
        End Try

    End Function

    Private Function GetHiveKey(Hive As RegistryHive) As RegistryKey
        Select Case Hive
            Case RegistryHive.ClassesRoot
                Return Registry.ClassesRoot

            Case RegistryHive.CurrentConfig
                Return Registry.CurrentConfig

            Case RegistryHive.CurrentUser
                Return Registry.CurrentUser

            Case RegistryHive.LocalMachine
                Return Registry.LocalMachine

            Case RegistryHive.PerformanceData
                Return Registry.PerformanceData

            Case RegistryHive.Users
                Return Registry.Users

        End Select
        ' Any hive value not matched above, such as DynData, falls back to CurrentUser.
        Return Registry.CurrentUser

    End Function

End Module
