' Reads and writes application settings as key=value pairs in a Windows INI file through the
' kernel32 profile-string functions. SaveINI and GetINI are the general wrappers. The typed
' setters and getters fix the section to "Settings", use one key each, and always target
' modMain.iniFilePath. Boolean settings are written with CStr and read back through ToBool, so a
' getter's default is itself turned into text and becomes the result when the key or file is
' missing.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class MyIni
    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function WritePrivateProfileString(ByVal lpApplicationName As String,
    ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean

    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function GetPrivateProfileString(ByVal lpApplicationName As String,
                                                    ByVal lpKeyName As String, ByVal lpDefault As String,
                                                    ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer,
                                                    ByVal lpFileName As String) As Integer

    End Function
    ''' <summary>
    ''' The Boolean result of the API call is discarded, so a write that fails, for example in an
    ''' unwritable folder, goes unnoticed by callers.
    ''' </summary>
    Public Shared Sub SaveINI(section As String, key As String, value As String, iniFilePath As String)

        WritePrivateProfileString(section, key, value, iniFilePath)

    End Sub

    Public Shared Function GetINI(section As String,
                     key As String,
                     defaultValue As String,
                     iniFilePath As String) As String

        ' The API copies at most nSize characters including the terminating null, so stored values
        ' longer than 254 characters come back truncated.
        Dim sb As New StringBuilder(255)
        Dim result As String = ""

        ' Den Text aus der INI-Datei auslesen 
        GetPrivateProfileString(section, key, defaultValue, sb, sb.Capacity, iniFilePath)
        ' sb already holds either the stored value or defaultValue, because the API writes the
        ' default into the buffer when the key or file is missing; the returned length is not
        ' checked.
        result = sb.ToString()

        ' Den ausgelesenen Text zurückgeben 
        Return result

    End Function


    ''' <summary>
    ''' CStr of a Boolean writes "True" or "False", which ToBool maps back to the same value.
    ''' </summary>
    Public Shared Sub SetExpertModeEnabled(ByVal Value As Boolean)
        SaveINI("Settings", "ExpertModeEnabled", CStr(Value), modMain.iniFilePath)
    End Sub

    Public Shared Sub SetShowExpertSettings(ByVal Value As Boolean)
        SaveINI("Settings", "ShowExpertSettings", CStr(Value), modMain.iniFilePath)
    End Sub

    Public Shared Sub SetPosPath(ByVal Value As String)
        SaveINI("Settings", "PosPath", Value, modMain.iniFilePath)
    End Sub

    Public Shared Sub SetWawiPath(ByVal Value As String)
        SaveINI("Settings", "WawiPath", Value, modMain.iniFilePath)
    End Sub
    Public Shared Sub SetRepairDotNet(ByVal Value As Boolean)
        SaveINI("Settings", "RepairDotNet", CStr(Value), modMain.iniFilePath)
    End Sub

    Public Shared Sub SetCodeBase(ByVal Value As String)
        SaveINI("Settings", "CodeBase", Value, modMain.iniFilePath)
    End Sub

    Public Shared Function GetExpertModeEnabled(Optional ByVal Value As Boolean = False) As Boolean
        Dim iniString As String = GetINI("Settings", "ExpertModeEnabled", CStr(Value), modMain.iniFilePath)
        Return ToBool(iniString)
    End Function

    Public Shared Function GetShowExpertSettings(Optional ByVal Value As Boolean = False) As Boolean
        Dim iniString As String = GetINI("Settings", "ShowExpertSettings", CStr(Value), modMain.iniFilePath)
        Return ToBool(iniString)
    End Function

    Public Shared Function GetPosPath(Optional ByVal Value As String = "") As String
        Dim iniString As String = GetINI("Settings", "PosPath", Value, modMain.iniFilePath)
        Return iniString
    End Function

    Public Shared Function GetWawiPath(Optional ByVal Value As String = "") As String
        Dim iniString As String = GetINI("Settings", "WawiPath", Value, modMain.iniFilePath)
        Return iniString
    End Function
    ''' <summary>
    ''' Unlike the other Boolean getters, the default here is True, so a missing key turns the
    ''' repair on. A present but unrecognised value such as "yes" still gives False, because ToBool
    ''' ignores the default.
    ''' </summary>
    Public Shared Function GetRepairDotNet(Optional ByVal Value As Boolean = True) As Boolean
        Dim iniString As String = GetINI("Settings", "RepairDotNet", CStr(Value), modMain.iniFilePath)
        Return ToBool(iniString)
    End Function

    Public Shared Function GetCodeBase(Optional ByVal Value As String = "") As String
        Dim iniString As String = GetINI("Settings", "CodeBase", Value, modMain.iniFilePath)
        Return iniString
    End Function


    ''' <summary>
    ''' Case-insensitive: only 1, true and wahr yield True. Every other string, including 0, false,
    ''' falsch and empty, yields False, so the explicit False branch only lists the accepted
    ''' spellings. Example: "TRUE" becomes "true" and gives True, while "2" gives False.
    ''' </summary>
    Private Shared Function ToBool(Value As String) As Boolean
        Dim retval As Boolean = False
        Value = Value.ToLower
        If Value = "1" Or
            Value = "true" Or
            Value = "wahr" Then

            retval = True
        ElseIf Value = "0" Or
            Value = "false" Or
            Value = "falsch" Then
            retval = False
        End If

        Return retval
    End Function

End Class
