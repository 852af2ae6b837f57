''' <summary>
''' Thin wrappers over the Windows CE registry API in Coredll that work with raw integer key
''' handles. The public routines open or create a key under a root such as HKEY_LOCAL_MACHINE. They
''' hand string or DWORD data to the private SetValueEx or QueryValueEx, then close the handle.
''' Values always cross this boundary as strings, and DWORD data is converted with CInt and CStr.
''' </summary>
Friend Module RegistryModule

  Public Const NO_ERROR As Integer = 0
  Public Const ERROR_NONE As Integer = 0
  'Conditions 
  Public Const HKEY_CURRENT_USER As Integer = &H80000001
  Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
  Public Const KEY_ALL_ACCESS As Integer = &H3F
  Public Const REG_OPTION_NON_VOLATILE As Integer = 0
  Public Const REG_SZ As Integer = 1
  Public Const REG_DWORD As Integer = 4


  Declare Function RegCloseKey Lib "Coredll" (ByVal hkey As Integer) As Integer
  Declare Function RegCreateKeyEx Lib "Coredll" Alias "RegCreateKeyExW" (ByVal hkey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As Integer, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByVal lpdwDisposition As Integer) As Integer
  Declare Function RegDeleteKey Lib "Coredll" Alias "RegDeleteKeyW" (ByVal hkey As Integer, ByVal lpSubKey As String) As Integer
  Declare Function RegOpenKeyEx Lib "Coredll" Alias "RegOpenKeyExW" (ByVal hkey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
  ''' <summary>
  ''' These three declarations alias the same RegQueryValueExW and differ only in how lpData is
  ''' marshalled. ByRef Integer receives DWORD data, ByVal Integer lets 0 act as a null buffer for a
  ''' size-and-type probe, and String receives text.
  ''' </summary>
  Declare Function RegQueryValueExInt32 Lib "Coredll" Alias "RegQueryValueExW" (ByVal hkey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
  Declare Function RegQueryValueEx Lib "Coredll" Alias "RegQueryValueExW" (ByVal hkey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
  Declare Function RegQueryValueExString Lib "Coredll" Alias "RegQueryValueExW" (ByVal hkey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
  Declare Function RegSetValueExInt32 Lib "Coredll" Alias "RegSetValueExW" (ByVal hkey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer
  Declare Function RegSetValueExString Lib "Coredll" Alias "RegSetValueExW" (ByVal hkey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer

  Function CreateNewKey(ByVal lSection As Integer, ByVal sNewKeyName As String) As Integer
    ' Purpose : Create new or open existing Registry Key
    Dim lRetVal As Integer, hNewKey As Integer
    ' The last argument passes lRetVal by value while it is still 0, so no disposition is
    ' requested. samDesired is also 0.
    lRetVal = RegCreateKeyEx(lSection, sNewKeyName, 0, 0, 0, 0, 0, hNewKey, lRetVal)
    CreateNewKey = hNewKey
    RegCloseKey(hNewKey)
  End Function


  Function QueryValue(ByVal lSection As Integer, ByVal sKeyName As String, ByVal sValueName As String) As String
    ' Purpose : Obtain value of a Key
    Dim lRetVal As Integer, hKey As Integer, sValue As String
    ' The open's status is overwritten without being checked. When the read fails with a string or
    ' DWORD type, the caller receives an empty string.
    lRetVal = RegOpenKeyEx(lSection, sKeyName, 0, 0, hKey)
    lRetVal = QueryValueEx(hKey, sValueName, sValue)
    QueryValue = sValue
    RegCloseKey(hKey)
  End Function


  Private Function SetValueEx(ByVal hkey As Integer, ByVal sValueName As String, ByVal lType As Integer, ByVal vValue As String) As Integer
    ' Purpose : Set the value of a particular key
    Dim lValue As Integer, lRetVal As Integer, sValue As String
    Select Case lType
      Case REG_SZ
        ' cbData is a byte count that includes the terminator, at two bytes per UTF-16 character.
        ' "abc" becomes four characters, so 8 is passed.
        sValue = vValue & vbNullChar      ' Null-terminate string
        lRetVal = RegSetValueExString(hkey, sValueName, 0, lType, sValue, Len(sValue) * 2)
      Case REG_DWORD
        ' CInt throws on non-numeric text. Any type other than REG_SZ or REG_DWORD writes nothing
        ' and returns 0.
        lValue = CInt(vValue)
        lRetVal = RegSetValueExInt32(hkey, sValueName, 0, lType, lValue, 4)
    End Select
    SetValueEx = lRetVal
  End Function


  Private Function QueryValueEx(ByVal lhKey As Integer, ByVal szValueName As String, ByRef vValue As String) As Integer
    ' Purpose : Obtain value of a particular Key
    Dim lValue As Integer, lRetVal As Integer, lSize As Integer, lType As Integer
    ' This first call passes a null buffer, so the API reports only the value's type and its size
    ' in bytes. The second call then reads the data through the declaration that matches that
    ' type.
    lRetVal = RegQueryValueEx(lhKey, szValueName, 0, lType, 0, lSize)
    Select Case lType      ' Determine go retrieve string or numerical value
      Case REG_SZ
        ' lSize is in bytes while the string length is in characters, so this space-filled buffer
        ' is larger than the data.
        Dim sValue As String = New String(" "c, lSize + 10)
        lRetVal = RegQueryValueExString(lhKey, szValueName, 0, lType, sValue, lSize)
        ' The text is cut at the first null character. Appending vbNullChar guarantees InStr finds
        ' one, so a buffer without a terminator is returned whole.
        If lRetVal = NO_ERROR Then vValue = Left(sValue, InStr(sValue & vbNullChar, vbNullChar) - 1) Else vValue = ""
      Case REG_DWORD
        lRetVal = RegQueryValueExInt32(lhKey, szValueName, 0, lType, lValue, lSize)
        If lRetVal = NO_ERROR Then vValue = CStr(lValue) Else vValue = ""
      Case Else
        ' Calling routine should display error message
        lRetVal = -1          'Set as some non-zero value
    End Select
    QueryValueEx = lRetVal
  End Function


  Public Sub SetKeyValue(ByVal lSection As Integer, ByVal sKeyName As String, ByVal sValueName As String, ByVal vValueSetting As String, ByVal lValueType As Integer)
    ' Purpose : Set a given registry key value or create it if it doesn't exist
    Dim lRetVal As Integer, hKey As Integer
    ' The key is only opened here, never created. The open's status is not consulted before the
    ' write.
    lRetVal = RegOpenKeyEx(lSection, sKeyName, 0, 0, hKey)
    lRetVal = SetValueEx(hKey, sValueName, lValueType, vValueSetting)
    RegCloseKey(hKey)
  End Sub


End Module
