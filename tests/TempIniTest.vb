''' <summary>
''' Points modMain.iniFilePath at LSWawiFix.ini in a new temporary folder for each test.
''' </summary>
Public MustInherit Class TempIniTest
    Implements IDisposable

    Protected ReadOnly Folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())

    Public Sub New()
        System.IO.Directory.CreateDirectory(Folder)
        modMain.iniFilePath = Folder + "\" + "LSWawiFix.ini"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        System.IO.Directory.Delete(Folder, True)
    End Sub

    Protected Sub WriteIni(ParamArray Lines As String())
        System.IO.File.WriteAllLines(System.IO.Path.Combine(Folder, "LSWawiFix.ini"), Lines)
    End Sub
End Class
