' Reads and writes the add-in's settings in Windows INI files through the kernel32 private-profile
' functions. Three files are used: a data file under the common application-data folder for the
' pc, tel, sip and plan sections, a second file in the same folder whose sections are named by the
' caller's key, and a file in the current AppDomain's application base folder that holds only the
' global method value. Each getter returns the stored value, or a fixed default when the entry is
' missing. Every getter except IniGetMethod creates the data folder first. Each setter trims its
' value and writes it straight to the file, so callers need no instance and no call order.
Imports System
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO

''' <summary>
''' All members are Shared, and the paths below are built once by static field initializers when the
''' class is first used.
''' </summary>
Public Class Common

  '書き込みItem
  <DllImport("KERNEL32.DLL")> _
  Public Shared Function WritePrivateProfileString( _
      ByVal lpAppName As String, _
      ByVal lpKeyName As String, _
      ByVal lpString As String, _
      ByVal lpFileName As String) As Integer
  End Function
  '読込みItem
  <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
  Public Shared Function GetPrivateProfileString( _
      ByVal lpAppName As String, _
      ByVal lpKeyName As String, _
      ByVal lpDefault As String, _
      ByVal lpReturnedString As StringBuilder, _
      ByVal nSize As Integer, _
      ByVal lpFileName As String) As Integer
  End Function
  ''' <summary>
  ''' GetPrivateProfileInt returns nDefault when the section or key is absent, so an integer getter
  ''' gets its default without parsing an empty string.
  ''' </summary>
  <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
  Public Shared Function GetPrivateProfileInt( _
      ByVal lpAppName As String, _
      ByVal lpKeyName As String, _
      ByVal nDefault As Integer, _
      ByVal lpFileName As String) As Integer
  End Function


  ''' <summary>
  ''' The trailing backslash lets the file names below be appended by plain concatenation.
  ''' </summary>
  Private Shared iniDataPath As String = Environment.GetFolderPath( _
                                         Environment.SpecialFolder.CommonApplicationData) _
                                       & "\Lanvozo\Dialer\"

  ''' <summary>
  ''' Base folder of the current application domain; file names are appended to it with no separator
  ''' added.
  ''' </summary>
  Private Shared iniExePath As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
  Private Shared iniDataName As String = iniDataPath & "Dialer.ini"
  Private Shared iniExeName As String = iniExePath & "Dialer.ini"
  ''' <summary>
  ''' Holds the sections named by a caller's key, read and written by the key, defaultIcon and
  ''' command accessors.
  ''' </summary>
  Private Shared iniRegiName As String = iniDataPath & "Registory.ini"

  ''' <summary>
  ''' Reads the "key" entry from the section named by the argument, e.g. IniGetKey("foo") reads key=
  ''' under [foo] in the key-named file. The 256 capacity is passed as nSize, so at most 255
  ''' characters come back and longer values are cut. A missing entry yields an empty string.
  ''' </summary>
  Public Shared Function IniGetKey(ByVal key As String) As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    ' Makes sure the data folder exists before its file is read; Directory.CreateDirectory leaves
    ' a folder that already exists unchanged.
    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString(key, "key", "", buf, buf.Capacity, iniRegiName)
    Return buf.ToString
  End Function
  ''' <summary>
  ''' Same lookup as IniGetKey, for the defaultIcon entry of the named section.
  ''' </summary>
  Public Shared Function IniGetDefaultIcon(ByVal key As String) As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString(key, "defaultIcon", "", buf, buf.Capacity, iniRegiName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetCommand(ByVal key As String) As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString(key, "command", "", buf, buf.Capacity, iniRegiName)
    Return buf.ToString
  End Function
  ''' <summary>
  ''' Reads from the file in the application base folder, not the data folder, and creates no
  ''' folder. Callers put this value in front of the executable name, so the default "AMI" makes
  ''' them look for AMIDialer.exe in that base folder.
  ''' </summary>
  Public Shared Function IniGetMethod() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定
    GetPrivateProfileString("global", "method", "AMI", buf, buf.Capacity, iniExeName)
    Return buf.ToString
  End Function
  ''' <summary>
  ''' Only the value 1 makes the dial handlers ask for confirmation; the default 0 and any other
  ''' number dial at once.
  ''' </summary>
  Public Shared Function IniGetDialog() As Integer
    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If
    Return GetPrivateProfileInt("pc", "dialog", 0, iniDataName)
  End Function
  Public Shared Function IniGetPcip() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("pc", "ip", "0.0.0.0", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  ''' <summary>
  ''' Read at add-in startup: 0 puts the cell-menu button first, while the default 1 or any other
  ''' value appends it at the end.
  ''' </summary>
  Public Shared Function IniGetPosition() As Integer
    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If
    Return GetPrivateProfileInt("pc", "position", 1, iniDataName)
  End Function
  Public Shared Function IniGetTelip() As String

    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("tel", "ip", "0.0.0.0", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetTelno() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("tel", "exten", "", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetContext() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("tel", "context", "default", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetSipip() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("sip", "ip", "127.0.0.1", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetSipUser() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("sip", "user", "amiuser", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetSipPass() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("sip", "password", "PASSWORD_PLACEHOLDER", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  ''' <summary>
  ''' The port is written as text by IniSetSipPort but read back as an integer, with 5038 when the
  ''' key is absent.
  ''' </summary>
  Public Shared Function IniGetSipPort() As Integer
    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If
    Return GetPrivateProfileInt("sip", "port", 5038, iniDataName)
  End Function
  Public Shared Function IniGetAlertInfo() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("sip", "alertinfo", "", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function
  Public Shared Function IniGetPrefix() As String
    Dim buf As New StringBuilder
    buf.Capacity = 256 'バッファサイズを指定

    If File.Exists(iniDataPath) = False Then
      Directory.CreateDirectory(iniDataPath)
    End If

    GetPrivateProfileString("plan", "prefix", "", buf, buf.Capacity, iniDataName)
    Return buf.ToString
  End Function



  '設定
  Public Shared Function IniSetKey(ByVal key As String, ByVal setvalue As String) As Integer
    ' Each setter trims surrounding whitespace and returns the API result, nonzero on success and
    ' zero on failure. A Nothing value throws at Trim. Unlike the getters, the setters do not
    ' create the data folder first.
    Return WritePrivateProfileString(key, "key", setvalue.Trim, iniRegiName)
  End Function
  Public Shared Function IniSetDefaultIcon(ByVal key As String, ByVal setvalue As String) As Integer
    Return WritePrivateProfileString(key, "defaultIcon", setvalue.Trim, iniRegiName)
  End Function
  Public Shared Function IniSetCommand(ByVal key As String, ByVal setvalue As String) As Integer
    Return WritePrivateProfileString(key, "command", setvalue.Trim, iniRegiName)
  End Function
  ''' <summary>
  ''' Stored as text; "1" is read back by IniGetDialog as the integer 1. The string is not checked
  ''' for being numeric here.
  ''' </summary>
  Public Shared Function IniSetDialog(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("pc", "dialog", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetPcip(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("pc", "ip", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetPosition(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("pc", "position", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetTelip(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("tel", "ip", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetTelno(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("tel", "exten", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetContext(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("tel", "context", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetSipip(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("sip", "ip", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetSipUser(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("sip", "user", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetSipPass(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("sip", "password", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetSipPort(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("sip", "port", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetAlertInfo(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("sip", "alertinfo", setvalue.Trim, iniDataName)
  End Function
  Public Shared Function IniSetPrefix(ByVal setvalue As String) As Integer
    Return WritePrivateProfileString("plan", "prefix", setvalue.Trim, iniDataName)
  End Function

End Class
