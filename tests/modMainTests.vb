Imports Microsoft.Win32

Public Class modMainTests
    ''' <summary>
    ''' A random suffix gives every test instance its own key, so no existing key is touched.
    ''' </summary>
    Private ReadOnly KeyPath As String = "LSWawiFixTest" + Guid.NewGuid().ToString("N")

    <Theory>
    <InlineData(HKEY_ROOTS.HKEY_CURRENT_USER, "")>
    <InlineData(HKEY_ROOTS.VB_AND_VBA_PROGRAM_SETTINGS, "Software\VB and VBA Program Settings\")>
    Public Sub RegistryKeyIsMadeReadAndDeleted(Root As Integer, Prefix As String)
        ' A missing key reads as "" and cannot be deleted.
        Assert.Equal("", ReadRegistryValue(Root, KeyPath, "Version"))
        Assert.False(DeleteRegistryKey(Root, KeyPath))

        Assert.True(MakeRegistryKey(Root, KeyPath))
        Try
            ' The prefix shows where each root lands under HKEY_CURRENT_USER.
            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(Prefix + KeyPath, True)
                Key.SetValue("Version", "1.2.3")
            End Using
            Assert.Equal("1.2.3", ReadRegistryValue(Root, KeyPath, "Version"))
            Assert.Equal("", ReadRegistryValue(Root, KeyPath, "Missing"))
            Assert.True(DeleteRegistryKey(Root, KeyPath))
            Assert.Equal("", ReadRegistryValue(Root, KeyPath, "Version"))
        Finally
            ' Passing False means cleanup does not throw when the test already deleted the key.
            Registry.CurrentUser.DeleteSubKeyTree(Prefix + KeyPath, False)
        End Try
    End Sub

    <Fact>
    Public Sub CheckRegistryPathFindsLocalMachineKeyOnlyWhileItExists()
        ' Writing under HKEY_LOCAL_MACHINE normally works only when the test process runs
        ' elevated.
        Assert.True(MakeRegistryKey(HKEY_ROOTS.HKEY_LOCAL_MACHINE, KeyPath))
        Try
            Assert.True(CheckRegistryPath(KeyPath))
            Assert.True(CheckRegistryPath32(KeyPath))
        Finally
            Assert.True(DeleteRegistryKey(HKEY_ROOTS.HKEY_LOCAL_MACHINE, KeyPath))
        End Try
        Assert.False(CheckRegistryPath(KeyPath))
        Assert.False(CheckRegistryPath32(KeyPath))
    End Sub

    <Fact>
    Public Sub EasyVersionWeighsEachPart()
        ' Each part is weighted by four more decimal digits: 1·10^16 + 2·10^12 + 3·10^8 =
        ' 10002000300000000.
        Assert.Equal(10002000300000000L, easyVersion("1.2.3"))
        ' Parts compare as numbers, so 10 beats 9, unlike a text comparison.
        Assert.True(easyVersion("1.10") > easyVersion("1.9"))
        ' A non-numeric part counts as 0 and leaves the weights of the other parts unchanged.
        Assert.Equal(10000000300000000L, easyVersion("1.x.3"))
    End Sub

    <Fact>
    Public Sub SystemInfosNameMachineUserPlatformAndRights()
        Dim InfoText As String = GetSystemInfos()
        Assert.Contains("Dieser Computer: " + Environment.MachineName + vbCrLf, InfoText)
        Assert.Contains("Angemeldeter Benutzer: " + Environment.UserName + vbCrLf, InfoText)
        Assert.Contains("Plattform: " + OsPlatform() + vbCrLf, InfoText)
        ' The text ends with one of two phrases, chosen by isElevated.
        Assert.EndsWith(If(isElevated(), "App wird mit", "App wird nicht mit") + " Administrativen Rechten ausgeführt", InfoText)
    End Sub
End Class
