' Wraps the ANSI Windows registry APIs to read and write string values, and exposes read-only
' properties that find install and library paths from registry entries. SetRegValue creates or
' opens a key and writes a REG_SZ value, throwing a Win32Exception on any API failure. GetRegValue
' opens a key for query and reads into a fixed 255-character buffer. It returns an empty string
' when the read fails. The path properties build on GetRegValue, except InstallationPath, which
' uses the My.Computer registry wrapper.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices

Module RegFunctions

    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKEY_USERS As Integer = &H80000003
    Public Const KEY_QUERY_VALUE As Short = &H1S
    Public Const KEY_SET_VALUE As Short = &H2S
    Public Const KEY_CREATE_SUB_KEY As Short = &H4S
    Public Const KEY_ALL_ACCESS As Short = &H3FS
    Public Const REG_SZ As Short = 1
    Public Const ERROR_SUCCESS As Short = 0
    Public Const REG_OPTION_NON_VOLATILE As Short = 0
    Public Const CREATE_NEW As Short = 1
    Public Const OPEN_EXISTING As Short = 3
    Public Const SW_SHOW As Short = 5
    Public Const SW_SHOWNORMAL As Short = 1 ' same as Show, but not maximised

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer
    Public Declare Function RegSetValueEx Lib "advapi32" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal szData As String, ByVal cbData As Integer) As Integer

    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Public Declare Function RegCloseKey Lib "advapi32" (ByVal hKey As Integer) As Integer
    Public Declare Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Public Declare Function RegQueryValueEx Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal szData As String, ByRef lpcbData As Integer) As Integer

    ''' <summary>
    ''' Passed ByRef to RegCreateKeyEx; SetRegValue leaves every field at its zero default.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' Creates or opens lpszSubKey under hKey, then writes sName as a REG_SZ string, raising the
    ''' API error code as a Win32Exception.
    ''' </summary>
    Sub SetRegValue(ByRef hKey As Integer, ByRef lpszSubKey As String, ByVal sName As String, ByVal sValue As String)
        Dim hKeyResult As Integer
        Dim security As SECURITY_ATTRIBUTES
        Dim dwDisposition As Integer
        Dim n As Integer

        ' RegCreateKeyEx opens the key if it already exists, so repeated calls overwrite the value
        ' rather than failing.
        n = RegCreateKeyEx(hKey, lpszSubKey, 0, "", 0, KEY_ALL_ACCESS, security, hKeyResult, REG_SZ)
        If n <> ERROR_SUCCESS Then Throw New System.ComponentModel.Win32Exception(n)
        ' The byte count includes the terminating null, so "abc" is written with cbData 4.
        n = RegSetValueEx(hKeyResult, sName, 0, REG_SZ, sValue, Len(sValue) + 1)
        ' The handle is closed before the write result is checked, so it is released even when the
        ' exception below is thrown.
        RegCloseKey(hKeyResult)
        If n <> ERROR_SUCCESS Then Throw New System.ComponentModel.Win32Exception(n)

    End Sub

    ''' <summary>
    ''' Returns the string value or "", and never propagates an error; runtime errors are reported
    ''' in a message box instead.
    ''' </summary>
    Function GetRegValue(ByRef hKey As Integer, ByRef lpszSubKey As String, ByRef szKeyName As String) As Object
        On Error GoTo Error_Renamed

        Dim hKeyHandle As Integer
        Dim Ret As Integer
        Dim Res As Integer
        Dim sBuff As String
        ' Ret goes in as the buffer capacity (255) and comes back as the byte count actually
        ' stored, terminator included.
        sBuff = Space(255)
        Ret = Len(sBuff)

        'retrieves a handle to the registry key
        RegOpenKeyEx(hKey, lpszSubKey, 0, KEY_QUERY_VALUE, hKeyHandle)
        'retrieves the value that you want
        Res = RegQueryValueEx(hKeyHandle, szKeyName, 0, REG_SZ, sBuff, Ret)
        'closes the key
        RegCloseKey(hKeyHandle)

        If (Res = ERROR_SUCCESS) Then
            ' For a stored value "C:\x", Ret returns as 5, so Left keeps the 4 real characters and
            ' drops the null.
            GetRegValue = Left(sBuff, Ret - 1)
        Else
            GetRegValue = ""
        End If

        Exit Function

' Any runtime error lands here, shows its number and text to the user, and yields "".
Error_Renamed:

        Call MsgBox("ERROR #" & Str(Err.Number) & " : " & ErrorToString() & vbCr & "Please exit and try again.")
        GetRegValue = ""

    End Function

    Public ReadOnly Property is64BitProcess() As Boolean
        Get
            ' IntPtr is 8 bytes in a 64-bit process, giving 8 * 8 = 64.
            Dim bitness As Int32 = Marshal.SizeOf(GetType(IntPtr)) * 8
            If bitness = 64 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property InstallationPath As String
        Get
            ' The "" argument is returned when the key exists but has no InstallLocation value.
            Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\HyDraw CAD 2021", "InstallLocation", "")
        End Get
    End Property
    Public ReadOnly Property InstallPath1() As String
        Get
            Dim regkey As Integer = HKEY_CLASSES_ROOT
            Dim keyCLSID As String
            Dim strPath As String


            ' The empty value name reads the key's default value, which holds the CLSID used in
            ' the lookups below.
            keyCLSID = GetRegValue(regkey, "RenneRen.CLicenseCheck\CLSID", "")
            If keyCLSID <> "" Then
                strPath = GetRegValue(regkey, "CLSID\" & keyCLSID & "\InprocServer32", "CodeBase")

                ' The CodeBase lookup tries the native CLSID key first, then the Wow6432Node view,
                ' then a versioned subkey beneath it.
                If strPath Is String.Empty Then
                    strPath = GetRegValue(regkey, "Wow6432Node\CLSID\" & keyCLSID & "\InprocServer32", "CodeBase")
                End If
                If strPath Is String.Empty Then
                    strPath = GetRegValue(regkey, "Wow6432Node\CLSID\" & keyCLSID & "\InprocServer32\8.0.0.0", "CodeBase")

                End If
            End If

            ' When the ProgID key yields no CLSID, strPath was never assigned and Nothing is
            ' returned.
            Return strPath
        End Get
    End Property
    Public ReadOnly Property LibraryPath() As String
        Get
            ' Any error is cleared below, so callers get whatever strResult holds instead of an
            ' exception.
            On Error Resume Next
            Dim strResult As String
            strResult = GetRegValue(HKEY_LOCAL_MACHINE, "SOFTWARE\VEST, Inc\HyDrawV500", "LibraryDataPath")
            If Err.Number Then Err.Clear()
            Return strResult

        End Get
    End Property


End Module
