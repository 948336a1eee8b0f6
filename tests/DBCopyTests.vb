' Each test clears this machine's old and new database folders, then installs as the host does.
Public Class DBCopyTests
    Const OldDb = "/TorreRex/CleanersMate/Data/cleanersmate.mdb"
    Const NewData = "/usr/share/CleanersMate/Data/"
    ReadOnly VirtualStore As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "/VirtualStore/"

    Public Sub New()
        ' The constructor runs once per test, so each test starts with no old, new or VirtualStore
        ' data and only an old database containing "old".
        Run("rm", "-rf /TorreRex /usr/share/CleanersMate " & VirtualStore)
        Write(OldDb, "old")
    End Sub

    Private Sub Run(command As String, arguments As String)
        ' Waiting for exit means the installer's files are all written before the next assertion
        ' reads them.
        Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Sub Write(file As String, text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
    End Sub

    Private Sub Install()
        Run("mono", "/usr/lib/mono/4.5/installutil.exe InstallerUpdate.dll")
    End Sub

    <Fact>
    Public Sub InstallCopiesTheOldDatabaseAndLeavesAnOrigdbThere()
        Install()
        Assert.Equal("old", File.ReadAllText(NewData & "origdb.mdb"))
        ' The source changes between installs, yet the second check still expects "old", so an
        ' existing origdb.mdb must survive a reinstall.
        File.WriteAllText(OldDb, "changed")
        Install()
        Assert.Equal("old", File.ReadAllText(NewData & "origdb.mdb"))
    End Sub

    <Fact>
    Public Sub InstallPrefersTheVirtualStoreCopy()
        ' This path places the database under Program Files inside VirtualStore, the copy the
        ' installer should take over OldDb.
        Write(VirtualStore & "Program Files/TorreRex/CleanersMate/Data/cleanersmate.mdb", "store")
        Install()
        Assert.Equal("store", File.ReadAllText(NewData & "origdb.mdb"))
    End Sub

    <Fact>
    Public Sub InstallCopiesNothingWhenTheNewDatabaseIsThere()
        Write(NewData & "cleanersmate.mdb", "new")
        Install()
        Assert.False(File.Exists(NewData & "origdb.mdb"))
    End Sub

    <Fact>
    Public Sub CreateDataFolderMakesTheFolderAndSwallowsAnEmptyPath()
        Dim copy As New InstallerUpdate.DBCopy
        copy.Create_Data_Folder(NewData & "origdb.mdb")
        Assert.True(Directory.Exists(NewData))
        ' This passes only if an empty path raises no exception.
        copy.Create_Data_Folder("")
    End Sub
End Class
