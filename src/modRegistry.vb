Option Strict Off
Module modRegistry

	''' <summary>
	''' ANSI versions of the registry functions, with handles typed as 32-bit Integer.
	''' </summary>
	Private Declare Function RegCreateKey Lib "advapi32.dll" Alias "RegCreateKeyA" (ByVal lKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
	Private Declare Function RegDeleteKey Lib "advapi32.dll" Alias "RegDeleteKeyA" (ByVal lKey As Integer, ByVal lpSubKey As String) As Integer
	Private Declare Function RegOpenKey Lib "advapi32.dll" Alias "RegOpenKeyA" (ByVal lKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
	Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal lKey As Integer) As Integer
	Private Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal lKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpData As Object, ByVal cbData As Integer) As Integer
	Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal lKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Object, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegDeleteValue Lib "advapi32.dll" Alias "RegDeleteValueA" (ByVal lKey As Integer, ByVal lpValueName As String) As Integer
    Private Declare Function RegEnumKeyEx Lib "advapi32.dll" Alias "RegEnumKeyExA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As Object) As Integer 'Returns FILETIME
    Private Declare Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Object, ByRef lpcbData As Integer) As Integer

	''' <summary>
	''' Predefined root handles; because the high bit is set, these Integer constants are negative
	''' values.
	''' </summary>
	Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
	Public Const HKEY_CURRENT_CONFIG As Integer = &H80000005
	Public Const HKEY_CURRENT_USER As Integer = &H80000001
	Public Const HKEY_DYN_DATA As Integer = &H80000006
	Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	Public Const HKEY_PERFORMANCE_DATA As Integer = &H80000004
	Public Const HKEY_USERS As Integer = &H80000003
	''' <summary>
	''' Registry value type codes, plus the result code that marks the end of an enumeration.
	''' </summary>
	Private Const REG_BINARY As Short = 3
	Private Const REG_DWORD As Short = 4
	Private Const REG_SZ As Short = 1
	Private Const REG_MULTI_SZ As Short = 7
	Private Const ERROR_NO_MORE_ITEMS As Short = 259
	Private Const BUFFER_SIZE As Integer = 255 'Size of all buffers. Enough for our purposes, but you can adjust as you need

    ''' <summary>
    ''' The trailing backslash lets App be appended directly, and CURRENT_USER_PATH sits one level
    ''' deeper.
    ''' </summary>
    Public Const LOCAL_MACHINE_PATH As String = "Software\Ixdalin\"
	Public Const CURRENT_USER_PATH As String = "Software\Ixdalin\RPS\"

	''' <summary>
	''' Returns value Key of HKEY_LOCAL_MACHINE\Software\Ixdalin\App\Section, or Default when the key
	''' or the value is missing.
	''' </summary>
	Public Function ReadFromRegistry(ByVal App As String, ByVal Section As String, ByVal Key As String, Optional ByVal [Default] As String = "") As String
		' OpenSubKey opens the key read-only and returns Nothing when the key is missing. For
		' example, App "A" and Section "B" open LOCAL_MACHINE_PATH & "A\B".
		Dim oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(LOCAL_MACHINE_PATH & App & "\" & Section)
		If oKey Is Nothing Then Return [Default]
		' GetValue returns Default when the value name is absent, and CStr turns a non-string
		' value such as a DWORD into text.
		ReadFromRegistry = CStr(oKey.GetValue(Key, [Default]))
		oKey.Close()
	End Function

	''' <summary>
	''' Sets value Key of HKEY_LOCAL_MACHINE\Software\Ixdalin\App\Section, creating the key if needed.
	''' </summary>
	Public Sub WriteToRegistry(ByVal App As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
		' CreateSubKey opens the key for writing when it exists and otherwise creates every
		' missing level of the path. Writing under HKEY_LOCAL_MACHINE needs sufficient rights, or
		' an exception is raised.
		Dim oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LOCAL_MACHINE_PATH & App & "\" & Section)
		' A String argument is stored as a REG_SZ value and replaces any existing value with the
		' same name.
		oKey.SetValue(Key, Value)
		oKey.Close()
	End Sub


End Module
