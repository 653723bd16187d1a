Imports Microsoft.VisualBasic
Imports System.Runtime
Imports System.Security
Imports Microsoft.Win32


''' <summary>
''' Thin wrapper over Microsoft.Win32.Registry. Each public method takes a root from
''' RegistryPossibleRoots plus a subkey path, opens what it needs and closes it. Failures are
''' reported by re-raising the original error number, source and description through Err.Raise,
''' except in CreateKey, which swallows them and returns False.
''' </summary>
Public Class RegistryClass

#Region " Enums "

    ''' <summary>
    ''' These values are only this enum's own numbers; GetRegKey maps each one to a predefined root
    ''' through its Select, not by value.
    ''' </summary>
    Public Enum RegistryPossibleRoots
        HKEY_CLASSES_ROOT = 0
        HKEY_CURRENT_CONFIG = 1
        HKEY_CURRENT_USER = 2
        HKEY_DYNDATA = 3
        HKEY_LOCALE_MACHINE = 4
        HKEY_PERFORMANCE_DATA = 5
        HKEY_USERS = 6
    End Enum

#End Region

    ''' <summary>
    ''' Returns the matching predefined root key. A value outside the seven cases matches nothing
    ''' and returns Nothing, so callers fail on their next member call and land in their own error
    ''' handlers.
    ''' </summary>
    Private Function GetRegKey(ByVal lngRoot As RegistryPossibleRoots) As Microsoft.Win32.RegistryKey
        On Error GoTo L0
        Select lngRoot
            Case RegistryPossibleRoots.HKEY_CLASSES_ROOT
                GetRegKey = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryPossibleRoots.HKEY_CURRENT_CONFIG
                GetRegKey = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryPossibleRoots.HKEY_CURRENT_USER
                GetRegKey = Microsoft.Win32.Registry.CurrentUser
            Case RegistryPossibleRoots.HKEY_DYNDATA
                GetRegKey = Microsoft.Win32.Registry.DynData
            Case RegistryPossibleRoots.HKEY_LOCALE_MACHINE
                GetRegKey = Microsoft.Win32.Registry.LocalMachine
            Case RegistryPossibleRoots.HKEY_PERFORMANCE_DATA
                GetRegKey = Microsoft.Win32.Registry.PerformanceData
            Case RegistryPossibleRoots.HKEY_USERS
                GetRegKey = Microsoft.Win32.Registry.Users
        End Select
        Exit Function
        '-----------------------error--------------------------
L0:
        ' The error details are copied before On Error Resume Next, so cleanup steps that fail
        ' under it cannot replace them before Err.Raise passes them on.
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        On Error Resume Next
        '----------------------------------------------------
        GetRegKey = Nothing
        Err.Clear()
        '------------------error----------------------
        Err.Raise(vError, vSource, vDescription)
        Exit Function
        '----------------------------------------
    End Function

#Region " Does Key Exist "

    ''' <summary>
    ''' Opens the subkey read-only just to test for it: Nothing means missing and gives False, and
    ''' an opened key is closed at once. Access failures are re-raised instead of being reported as
    ''' False.
    ''' </summary>
    Public Function DoesKeyExist(ByVal RootKey As RegistryPossibleRoots, ByVal KeyName As String) As Boolean
        On Error GoTo L0
        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(RootKey)
        Dim blnReturn As Boolean
        '
        objKey = objKey.OpenSubKey(KeyName, False)
        '
        If objKey Is Nothing Then
            blnReturn = False
        Else
            blnReturn = True
        End If
        '
        If Not objKey Is Nothing Then
            objKey.Close()
            objKey = Nothing
        End If
        DoesKeyExist = blnReturn
        Exit Function

        '-----------------------error----------------------------
L0:
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        ' objKey may be Nothing here; Resume Next lets Close fail without hiding the saved error.
        On Error Resume Next
        '-------------------------------------------------------
        objKey.Close()
        objKey = Nothing
        '
        DoesKeyExist = blnReturn
        '------------------error----------------------
        Err.Clear()
        Err.Raise(vError, vSource, vDescription)
        '----------------------------------------
        Exit Function

    End Function

#End Region

#Region " Create Key "

    ''' <summary>
    ''' CreateSubKey opens the key when it already exists, so True means the key is present
    ''' afterwards, whether new or not. A path with several backslash-separated levels is created as
    ''' needed.
    ''' </summary>
    Public Function CreateKey(ByVal rootkey As RegistryPossibleRoots, ByVal KeyName As String) As Boolean
        On Error GoTo L0

        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(rootkey)

        objKey = objKey.CreateSubKey(KeyName)

        If objKey Is Nothing Then
            CreateKey = False
        Else
            CreateKey = True
        End If

        objKey.Close()
        objKey = Nothing

        Exit Function
        '------------ If Error -------------------
L0:
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        ' Unlike the other handlers, this one clears the error without raising it, so any failure,
        ' including denied access, reaches the caller only as False.
        On Error Resume Next
        '-----------------------------------------
        objKey.Close()
        objKey = Nothing

        '------------------error----------------------
        Err.Clear()
        '----------------------------------------
    End Function

#End Region

#Region " Delete Key "

    ''' <summary>
    ''' AlsoSubKeyDelete selects DeleteSubKeyTree, which removes the key with everything under it.
    ''' Otherwise DeleteSubKey is used, and it fails when the key still has subkeys. A missing key
    ''' raises an error in both branches, so the method only ever returns True and failures arrive
    ''' as raised errors.
    ''' </summary>
    Public Function DeleteKey(ByVal rootkey As RegistryPossibleRoots, ByVal KeyName As String, Optional ByVal AlsoSubKeyDelete As Boolean = False) As Boolean
        '------------------ When Error -----------------
        On Error GoTo L0
        '-----------------------------------------------
        Dim blnReturn As Boolean = True
        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(rootkey)
        If AlsoSubKeyDelete = True Then
            objKey.DeleteSubKeyTree(KeyName)
        Else
            objKey.DeleteSubKey(KeyName)
        End If

        objKey.Close()
        objKey = Nothing
        '
        DeleteKey = blnReturn
        Exit Function
        '------------------ If Error -------------------
L0:
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        On Error Resume Next
        '-----------------------------------------------
        objKey.Close()
        objKey = Nothing
        '
        DeleteKey = blnReturn
        '------------------error----------------------
        Err.Clear()
        Err.Raise(vError, vSource, vDescription)
        '----------------------------------------
        Exit Function
    End Function

#End Region

#Region " Get Single Value "

    ''' <summary>
    ''' The key is opened twice, once inside DoesKeyExist and again here read-only. A missing value
    ''' name yields the empty default passed to GetValue, and a non-string value is converted to
    ''' String on return; a conversion failure is re-raised.
    ''' </summary>
    Public Function GetValue(ByVal lngrootkey As RegistryPossibleRoots, ByVal KeyName As String, ByVal ValueName As String) As String
        On Error GoTo L0
        '
        ' A missing key reads as an empty value; reading creates nothing.
        If DoesKeyExist(lngrootkey, KeyName) = False Then
            Return ""
        End If
        '
        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(lngrootkey)
        '
        objKey = objKey.OpenSubKey(KeyName)
        '
        GetValue = objKey.GetValue(ValueName, "")
        '
        objKey.Close()
        objKey = Nothing
        '------------
        Return GetValue
' Reached only through On Error, because the Return above leaves the function.
L0:
        '------------------ If Error -------------------
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        On Error Resume Next
        '-----------------------------------------------
        objKey.Close()
        objKey = Nothing
        '
        Err.Clear()
        Err.Raise(vError, vSource, vDescription)
    End Function

#End Region

#Region " Set Single value "

    ''' <summary>
    ''' Writes only into an existing key, opened for writing. When the key is missing, nothing is
    ''' created and False is returned, so CreateKey must run first for a new path.
    ''' </summary>
    Public Function CreateValue(ByVal rootkey As RegistryPossibleRoots, ByVal KeyName As String, ByVal ValueName As String, ByVal Value As String) As Boolean
        On Error GoTo L0
        Dim blnReturn As Boolean = False
        '
        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(rootkey)
        '
        objKey = objKey.OpenSubKey(KeyName, True)
        '
        If Not (objKey Is Nothing) Then
            ' Passing a String stores a string value; Flush then asks the registry to commit it
            ' before the key is closed.
            objKey.SetValue(ValueName, Value)
            objKey.Flush()
            '
            blnReturn = True
            '
            objKey.Close()
            objKey = Nothing
        Else
            blnReturn = False
        End If
        '
        CreateValue = blnReturn
        Exit Function
L0:
        '------------------ If Error -------------------
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        On Error Resume Next
        '-----------------------------------------------
        objKey.Close()
        objKey = Nothing
        '
        CreateValue = blnReturn
        '------------------error----------------------
        Err.Clear()
        Err.Raise(vError, vSource, vDescription)
        '----------------------------------------
        Exit Function
    End Function

#End Region

#Region " Delete Single Value "

    ''' <summary>
    ''' A missing key returns False, but a missing value name makes RegistryKey.DeleteValue throw,
    ''' and that error is re-raised to the caller instead of being returned as False.
    ''' </summary>
    Public Function DeleteValue(ByVal rootkey As RegistryPossibleRoots, ByVal KeyName As String, ByVal ValueName As String) As Boolean
        On Error GoTo L0
        Dim blnReturn As Boolean = False
        '
        Dim objKey As Microsoft.Win32.RegistryKey = GetRegKey(rootkey)
        '
        objKey = objKey.OpenSubKey(KeyName, True)
        '
        If Not (objKey Is Nothing) Then
            objKey.DeleteValue(ValueName)
            objKey.Flush()
            '
            blnReturn = True
            '
            objKey.Close()
            objKey = Nothing
        Else
            blnReturn = False
        End If
        '
        DeleteValue = blnReturn
        Exit Function
L0:
        '------------------ If Error -------------------
        Dim vError As Integer = Err.Number
        Dim vSource As String = Err.Source
        Dim vDescription As String = Err.Description
        On Error Resume Next
        '-----------------------------------------------
        objKey.Close()
        objKey = Nothing
        '
        DeleteValue = blnReturn
        '------------------error----------------------
        Err.Clear()
        Err.Raise(vError, vSource, vDescription)
        '----------------------------------------
        Exit Function
        '
    End Function

#End Region

End Class
