' Reads and writes the add-in's settings in three INI files through the Win32 private-profile
' functions, with one shared function per setting. Per-name entries (key, defaultIcon, command)
' live in Registory.ini, and the pc, tel, sip and plan sections live in Dialer.ini; both files sit
' under the common application data folder. Only the global method setting is read from the
' Dialer.ini beside the executable. Each getter passes a default that comes back when the file,
' section or entry is missing. Each setter trims its value and writes it as text, so numeric
' settings are passed in as strings.
Imports System.Text
Imports System.IO


Public Class Common

    ''' <summary>
    ''' Declared without Auto, so its strings are marshalled as ANSI while the two readers below use
    ''' Auto; it returns nonzero on success and zero on failure, and every setter passes that result
    ''' back unchanged.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Copies at most nSize - 1 characters plus a terminating null into the buffer, so with the 256
    ''' capacity used by every getter a longer value comes back cut to 255 characters; lpDefault is
    ''' copied instead when the section or entry is absent.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns nDefault when the entry is absent; otherwise the stored text is read as an integer.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Shared by all users of the machine; the trailing backslash lets file names be appended
    ''' directly.
    ''' </summary>
    Dim Shared iniDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Lanvozo\Dialer\"
    ''' <summary>
    ''' Also used by RibbonContactTel to locate the dialer executable; paths are built by plain
    ''' concatenation with no separator added.
    ''' </summary>
    Dim Shared iniExePath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Dim Shared iniDataName As String = iniDataPath & "Dialer.ini"
    ''' <summary>
    ''' Read only by IniGetMethod; no setter writes to this file.
    ''' </summary>
    Dim Shared iniExeName As String = iniExePath & "Dialer.ini"
    ''' <summary>
    ''' Holds one section per name passed as key, each with key, defaultIcon and command entries.
    ''' </summary>
    Dim Shared iniRegiName As String = iniDataPath & "Registory.ini"

    'IniGetKey
    Public Shared Function IniGetKey(key As String) As String
        ' The argument names the INI section, and the entry is always "key": IniSetKey("abc", " x
        ' ") stores x under [abc], after which IniGetKey("abc") returns x, while an unknown name
        ' returns an empty string.
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        ' Makes sure the data folder exists before the read; CreateDirectory does nothing when the
        ' folder is already there.
        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "key", "", returnStr, returnStr.Capacity, iniRegiName)
        IniGetKey = returnStr.ToString()
    End Function

    'IniGetDefaultIcon
    Public Shared Function IniGetDefaultIcon(key As String) As String
        ' Same section scheme as IniGetKey, reading the defaultIcon entry; an empty string comes
        ' back when it is absent.
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "defaultIcon", "", returnStr, returnStr.Capacity, iniRegiName)
        IniGetDefaultIcon = returnStr.ToString()
    End Function

    'IniGetCommand
    Public Shared Function IniGetCommand(key As String) As String
        ' Same section scheme as IniGetKey, reading the command entry.
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "command", "", returnStr, returnStr.Capacity, iniRegiName)
        IniGetCommand = returnStr.ToString()
    End Function

    'IniGetMethod
    Public Shared Function IniGetMethod() As String
        ' Reads the file beside the executable and creates no folder. RibbonContactTel splices the
        ' result into the executable name, so with the default AMI the path becomes the
        ' application base followed by AMIDialer.exe.
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        GetPrivateProfileString("global", "method", "AMI", returnStr, returnStr.Capacity, iniExeName)
        IniGetMethod = returnStr.ToString()
    End Function

    'IniGetDialog
    Public Shared Function IniGetDialog() As Integer
        ' Returns 0 when unset. RibbonContactTel.btnTel_Click asks for confirmation only when this
        ' is exactly 1, so any other value dials at once.
        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        IniGetDialog = GetPrivateProfileInt("pc", "dialog", 0, iniDataName)
    End Function

    'IniGetPcip
    Public Shared Function IniGetPcip() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("pc", "ip", "0.0.0.0", returnStr, returnStr.Capacity, iniDataName)
        IniGetPcip = returnStr.ToString()
    End Function

    'IniGetPosition
    Public Shared Function IniGetPosition() As Integer
        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        ' A missing position yields 1; after IniSetPosition(" 2 ") stores 2, this returns 2.
        IniGetPosition = GetPrivateProfileInt("pc", "position", 1, iniDataName)
    End Function

    'IniGetTelip
    Public Shared Function IniGetTelip() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("tel", "ip", "0.0.0.0", returnStr, returnStr.Capacity, iniDataName)
        IniGetTelip = returnStr.ToString()
    End Function

    'IniGetTelno
    Public Shared Function IniGetTelno() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        ' The extension is kept under the exten entry of [tel], the same entry IniSetTelno writes.
        GetPrivateProfileString("tel", "exten", "", returnStr, returnStr.Capacity, iniDataName)
        IniGetTelno = returnStr.ToString()
    End Function

    'IniGetContext
    Public Shared Function IniGetContext() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("tel", "context", "default", returnStr, returnStr.Capacity, iniDataName)
        IniGetContext = returnStr.ToString()
    End Function

    'IniGetSipip
    Public Shared Function IniGetSipip() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }
        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "ip", "127.0.0.1", returnStr, returnStr.Capacity, iniDataName)
        IniGetSipip = returnStr.ToString()
    End Function

    'IniGetSipUser
    Public Shared Function IniGetSipUser() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "user", "mark", returnStr, returnStr.Capacity, iniDataName)
        IniGetSipUser = returnStr.ToString()
    End Function

    'IniGetSipPass
    Public Shared Function IniGetSipPass() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "password", "mysecret", returnStr, returnStr.Capacity, iniDataName)
        IniGetSipPass = returnStr.ToString()
    End Function

    'IniGetSipPort
    Public Shared Function IniGetSipPort() As Integer
        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        ' Read as an integer; 5038 is returned when the entry is missing.
        IniGetSipPort = GetPrivateProfileInt("sip", "port", 5038, iniDataName)
    End Function

    'IniGetAlertInfo
    Public Shared Function IniGetAlertInfo() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "alertinfo", "", returnStr, returnStr.Capacity, iniDataName)
        IniGetAlertInfo = returnStr.ToString()
    End Function

    'IniGetPrefix
    Public Shared Function IniGetPrefix() As String
        Dim returnStr As New StringBuilder With {
            .Capacity = 256
            }

        If Not File.Exists(iniDataPath) Then
            Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("plan", "prefix", "", returnStr, returnStr.Capacity, iniDataName)
        IniGetPrefix = returnStr.ToString()
    End Function

    'IniSetKey
    Public Shared Function IniSetKey(key As String, setvalue As String) As Int32
        ' Trims before writing, so " abc " is stored as abc; a Nothing value throws on Trim before
        ' anything is written.
        IniSetKey = WritePrivateProfileString(key, "key", setvalue.Trim, iniRegiName)
    End Function

    'IniSetDefaultIcon
    Public Shared Function IniSetDefaultIcon(key As String, setvalue As String) As Int32
        IniSetDefaultIcon = WritePrivateProfileString(key, "defaultIcon", setvalue.Trim, iniRegiName)
    End Function

    'IniSetCommand
    Public Shared Function IniSetCommand(key As String, setvalue As String) As Int32
        IniSetCommand = WritePrivateProfileString(key, "command", setvalue.Trim, iniRegiName)
    End Function

    'IniSetDialog
    Public Shared Function IniSetDialog(setvalue As String) As Int32
        ' Takes text, although IniGetDialog reads it back as an integer: IniSetDialog("1") turns
        ' confirmation on, and any other stored value leaves it off.
        IniSetDialog = WritePrivateProfileString("pc", "dialog", setvalue.Trim, iniDataName)
    End Function

    'IniSetPcip
    Public Shared Function IniSetPcip(setvalue As String) As Int32
        IniSetPcip = WritePrivateProfileString("pc", "ip", setvalue.Trim, iniDataName)
    End Function

    'IniSetPosition
    Public Shared Function IniSetPosition(setvalue As String) As Int32
        IniSetPosition = WritePrivateProfileString("pc", "position", setvalue.Trim, iniDataName)
    End Function

    'IniSetTelip
    Public Shared Function IniSetTelip(setvalue As String) As Int32
        IniSetTelip = WritePrivateProfileString("tel", "ip", setvalue.Trim, iniDataName)
    End Function

    'IniSetTelno
    Public Shared Function IniSetTelno(setvalue As String) As Int32
        IniSetTelno = WritePrivateProfileString("tel", "exten", setvalue.Trim, iniDataName)
    End Function

    'IniSetContext
    Public Shared Function IniSetContext(setvalue As String) As Int32
        IniSetContext = WritePrivateProfileString("tel", "context", setvalue.Trim, iniDataName)
    End Function

    'IniSetSipip
    Public Shared Function IniSetSipip(setvalue As String) As Int32
        IniSetSipip = WritePrivateProfileString("sip", "ip", setvalue.Trim, iniDataName)
    End Function

    'IniSetSipUser
    Public Shared Function IniSetSipUser(setvalue As String) As Int32
        IniSetSipUser = WritePrivateProfileString("sip", "user", setvalue.Trim, iniDataName)
    End Function

    'IniSetSipPass
    Public Shared Function IniSetSipPass(setvalue As String) As Int32
        IniSetSipPass = WritePrivateProfileString("sip", "password", setvalue.Trim, iniDataName)
    End Function

    'IniSetSipPort
    Public Shared Function IniSetSipPort(setvalue As String) As Int32
        ' Stored as text; IniGetSipPort reads it back as an integer, falling back to its default
        ' only when the entry is absent.
        IniSetSipPort = WritePrivateProfileString("sip", "port", setvalue.Trim, iniDataName)
    End Function

    'IniSetAlertInfo
    Public Shared Function IniSetAlertInfo(setvalue As String) As Int32
        IniSetAlertInfo = WritePrivateProfileString("sip", "alertinfo", setvalue.Trim, iniDataName)
    End Function

    'IniSetPrefix
    Public Shared Function IniSetPrefix(setvalue As String) As Int32
        ' Writes the prefix entry of the [plan] section in the data-folder Dialer.ini, the same
        ' entry IniGetPrefix reads.
        IniSetPrefix = WritePrivateProfileString("plan", "prefix", setvalue.Trim, iniDataName)
    End Function
End Class
