' Start-up module holding process-wide state (the main form, the INI path and the relaunch flags)
' and helpers for elevation, system information, registry access, file checks and version
' comparison. Main offers to relaunch elevated before any form is created; if the user agrees,
' this process ends and only the relaunched copy continues. ReadRegistryValue, DeleteRegistryKey
' and MakeRegistryKey turn exceptions into return values. The CheckRegistryPath functions have no
' Try, so errors from opening keys reach their callers.
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Reflection

Module modMain
    Public MainView As Form1


    ''' <summary>
    ''' Selects the root for the delete, create and read helpers. VB_AND_VBA_PROGRAM_SETTINGS maps
    ''' to "Software\VB and VBA Program Settings\" under HKEY_CURRENT_USER. A value outside this
    ''' list matches no Case, so delete and create report True and read returns "".
    ''' </summary>
    Public Enum HKEY_ROOTS
        HKEY_CLASSES_ROOT = 0
        HKEY_CURRENT_USER = 1
        HKEY_LOCAL_MACHINE = 2
        HKEY_USERS = 3
        HKEY_CURRENT_CONFIG = 4
        VB_AND_VBA_PROGRAM_SETTINGS = 5
    End Enum

    ''' <summary>
    ''' Lies next to the executable and is named after the assembly, e.g. directory C:\Tools and
    ''' assembly Setup give C:\Tools\Setup.ini. Every typed accessor in MyIni uses this path.
    ''' </summary>
    Public iniFilePath As String = My.Application.Info.DirectoryPath + "\" + My.Application.Info.AssemblyName + ".ini"

    ''' <summary>
    ''' StartAsAdmin reads silent and RepairDotNet to forward /silent and /nodotnet to the elevated
    ''' copy.
    ''' </summary>
    Public silent As Boolean = False
    Public NoAdmin As Boolean = False
    Public RepairDotNet As Boolean = True


#Region "Main"
    Sub Main()

        Application.EnableVisualStyles()


        ' On Yes, End terminates this process whether or not the elevated start succeeded. On No,
        ' the app continues with the current rights.
        If isElevated() = False Then
            If MsgBox("Möchten Sie die Anwendung jetzt mit administrativen Rechten ausführen?", MsgBoxStyle.YesNo, "Rechtemanagement") = MsgBoxResult.Yes Then
                StartNewProcessWithAdminCredentials()
                End
            End If
        End If

        MainView = New Form1
        Application.Run(MainView)
    End Sub
#End Region


#Region "Utilities"
    ''' <summary>
    ''' Under UAC, an administrator running without elevation holds a filtered token, so IsInRole
    ''' returns False until the process is started with runas.
    ''' </summary>
    Function isElevated() As Boolean
        Dim result As Boolean = False
        Dim id As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim p As New WindowsPrincipal(id)
        result = p.IsInRole(WindowsBuiltInRole.Administrator)
        Return result
    End Function

    ''' <summary>
    ''' Reports the bitness of Windows, not of this process, so a 32-bit build on 64-bit Windows
    ''' still gets "x64".
    ''' </summary>
    Function OsPlatform() As String
        Dim PlattformString As String = "x64"
        If Environment.Is64BitOperatingSystem = False Then
            PlattformString = "x86"
        End If
        Return PlattformString
    End Function

    Function GetSystemInfos() As String
        Dim InfoText As String = ""
        Dim ComputerInfos As Microsoft.VisualBasic.Devices.ComputerInfo = My.Computer.Info

        ' RAM is bytes divided by 1024 three times as a Double, so 17179869184 bytes shows "16",
        ' while a non-round size prints many decimals in the current culture's format.
        InfoText = "Dieser Computer: " + Environment.MachineName + vbCrLf +
                   "Betriebssystem: " + ComputerInfos.OSFullName + vbCrLf +
                   "Version: " + ComputerInfos.OSVersion + vbCrLf +
                   "Plattform: " + OsPlatform() + vbCrLf +
                   "RAM: " + CStr(ComputerInfos.TotalPhysicalMemory / 1024 / 1024 / 1024) + " GB" + vbCrLf +
                   "Angemeldeter Benutzer: " + Environment.UserName + vbCrLf

        If isElevated() = True Then
            InfoText &= "App wird mit Administrativen Rechten ausgeführt"
        Else
            InfoText &= "App wird nicht mit Administrativen Rechten ausgeführt"
        End If

        ComputerInfos = Nothing

        Return InfoText
    End Function

    ''' <summary>
    ''' Starts the same executable through the shell with the runas verb, which raises the UAC
    ''' prompt; no command-line arguments are passed on. If the user declines, Process.Start throws,
    ''' the message is shown and Nothing is returned.
    ''' </summary>
    Public Function StartNewProcessWithAdminCredentials() As Process
        Dim Pfad As String = Application.ExecutablePath
        Pfad.Replace("\\", "\")

        Dim processStart As ProcessStartInfo

        Try
            processStart = New ProcessStartInfo(Pfad)
            processStart.Verb = "runas"
            processStart.UseShellExecute = True

            Return Process.Start(processStart)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when already elevated. Otherwise it relaunches from the assembly's CodeBase URI
    ''' with runas and then calls Application.Exit whether or not the start succeeded, so a refused
    ''' prompt still closes the app.
    ''' </summary>
    Public Sub StartAsAdmin()
        If isElevated() = False Then

            Dim info As New ProcessStartInfo(Assembly.GetExecutingAssembly().CodeBase)
            info.UseShellExecute = True
            info.Verb = "runas"
            ' Resulting arguments: silent only gives "/silent", RepairDotNet False only gives "
            ' /nodotnet", and both give "/silent /nodotnet".
            If silent = True Then
                info.Arguments = "/silent"
            End If
            If RepairDotNet = False Then
                info.Arguments &= " /nodotnet"

            End If

            Try
                System.Diagnostics.Process.Start(info)
            Catch ex As Exception
                MsgBox("Der Benutzer hat nicht erlaubt das die Applikation Administratorrechte erhält")
            End Try

            Application.Exit()
        End If
    End Sub

#End Region

#Region "Registry"
    ''' <summary>
    ''' Opens HKEY_LOCAL_MACHINE through the 64-bit view explicitly, so a 32-bit process sees the
    ''' same keys as a 64-bit one. OpenSubKey returns Nothing for a missing key, which yields False.
    ''' </summary>
    Public Function CheckRegistryPath(ByVal Path As String) As Boolean
        Using baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            Dim skey As RegistryKey = baseKey.OpenSubKey(Path)

            If skey IsNot Nothing Then
                skey.Dispose()
                Debug.Print(Path & " Existiert")
                Return True
            Else
                Debug.Print(Path & " Existiert nicht")
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Tests the 32-bit view first and then the 64-bit view, returning True if the path exists in
    ''' either.
    ''' </summary>
    Public Function CheckRegistryPath32(ByVal Path As String) As Boolean
        Using x32BaseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
            Using x64BaseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                Dim x32skey As RegistryKey = x32BaseKey.OpenSubKey(Path)

                If x32skey IsNot Nothing Then
                    x32skey.Dispose()
                    Debug.Print(Path & " Existiert")
                    Return True
                End If

                Dim x64skey As RegistryKey = x64BaseKey.OpenSubKey(Path)

                If x64skey IsNot Nothing Then
                    x64skey.Dispose()
                    Debug.Print(Path & " Existiert")
                    Return True
                Else
                    Debug.Print(Path & " Existiert nicht")
                    Return False
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' DeleteSubKeyTree throws when the key does not exist or cannot be removed, for example under
    ''' HKEY_LOCAL_MACHINE without elevation, so both cases return False.
    ''' </summary>
    Public Function DeleteRegistryKey(ByVal Root As HKEY_ROOTS, ByVal Path As String) As Boolean
        Try
            Select Case Root
                Case HKEY_ROOTS.HKEY_CLASSES_ROOT : Registry.ClassesRoot.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_CURRENT_USER : Registry.CurrentUser.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_LOCAL_MACHINE : Registry.LocalMachine.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_USERS : Registry.Users.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.HKEY_CURRENT_CONFIG : Registry.CurrentConfig.DeleteSubKeyTree(Path)
                Case HKEY_ROOTS.VB_AND_VBA_PROGRAM_SETTINGS : Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\" & Path)
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' CreateSubKey opens an existing key or creates the whole missing path, so an existing key
    ''' also yields True. The handle is disposed at once because only the key's existence is needed.
    ''' </summary>
    Public Function MakeRegistryKey(ByVal Root As HKEY_ROOTS, ByVal Path As String) As Boolean
        Try
            Select Case Root
                Case HKEY_ROOTS.HKEY_CLASSES_ROOT : Registry.ClassesRoot.CreateSubKey(Path)?.Dispose()
                Case HKEY_ROOTS.HKEY_CURRENT_USER : Registry.CurrentUser.CreateSubKey(Path)?.Dispose()
                Case HKEY_ROOTS.HKEY_LOCAL_MACHINE : Registry.LocalMachine.CreateSubKey(Path)?.Dispose()
                Case HKEY_ROOTS.HKEY_USERS : Registry.Users.CreateSubKey(Path)?.Dispose()
                Case HKEY_ROOTS.HKEY_CURRENT_CONFIG : Registry.CurrentConfig.CreateSubKey(Path)?.Dispose()
                Case HKEY_ROOTS.VB_AND_VBA_PROGRAM_SETTINGS : Registry.CurrentUser.CreateSubKey("Software\VB and VBA Program Settings\" & Path)?.Dispose()
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing key makes OpenSubKey return Nothing; the following GetValue throws, and the Catch
    ''' turns that into "". A missing value gives "" through the GetValue default. Other types are
    ''' converted with ToString, e.g. a DWORD 1 becomes "1".
    ''' </summary>
    Public Function ReadRegistryValue(ByVal Root As HKEY_ROOTS, ByVal Path As String, ByVal Name As String) As String
        Dim BufferString As String = ""
        Try
            Select Case Root
                Case HKEY_ROOTS.HKEY_CLASSES_ROOT
                    Debug.Print("Wechsle zu [ClassesRoot]")
                    Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(Path, RegistryKeyPermissionCheck.ReadSubTree)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using

                Case HKEY_ROOTS.HKEY_CURRENT_USER
                    Debug.Print("Wechsle zu [CurrentUser]")
                    Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(Path, RegistryKeyPermissionCheck.ReadSubTree)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using

                ' Registry.LocalMachine follows this process's own registry view, unlike
                ' CheckRegistryPath, which forces the 64-bit view.
                Case HKEY_ROOTS.HKEY_LOCAL_MACHINE
                    Debug.Print("Wechsle zu [LocalMachine]")
                    Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(Path)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using

                Case HKEY_ROOTS.HKEY_USERS
                    Debug.Print("Wechsle zu [Users]")
                    Using key As RegistryKey = Registry.Users.OpenSubKey(Path)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using

                Case HKEY_ROOTS.HKEY_CURRENT_CONFIG
                    Debug.Print("Wechsle zu [CurrentConfig]")
                    Using key As RegistryKey = Registry.CurrentConfig.OpenSubKey(Path, RegistryKeyPermissionCheck.ReadSubTree)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using

                Case HKEY_ROOTS.VB_AND_VBA_PROGRAM_SETTINGS
                    Debug.Print("Wechsle zu [VB and VBA Program Settings]")
                    Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\" & Path, RegistryKeyPermissionCheck.ReadSubTree)
                        BufferString = key.GetValue(Name, "").ToString
                    End Using
            End Select
            Debug.Print("Lese von [" & Path & "] Wert: [" & Name & "] Gelesener Inhalt: [" & BufferString & "]")
            Return BufferString
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "Files"
    Public Function FileExists(ByVal sFile As String) As Boolean
        Return My.Computer.FileSystem.FileExists(sFile)
    End Function

    Public Function DirectoryExists(ByVal sDir As String) As Boolean
        Return My.Computer.FileSystem.DirectoryExists(sDir)
    End Function
#End Region


    Public Function easyVersion(VersionNr As String)
        Dim NummerValue As Long = 0
        Dim dotValue As Long = 0
        Dim iCount As Integer = 4
        For Each NummerX As String In VersionNr.Split("."c)
            dotValue = CLng(10000 ^ iCount)
            If IsNumeric(NummerX) = True Then
                NummerValue += CInt(NummerX) * dotValue
            End If
            iCount -= 1
        Next

        Return NummerValue
    End Function
End Module
