Imports System.IO.Compression

<Collection("App")>
Public Class PostgreSQLTests
    Private Const Success As String = "PostgreSQL Binverzeichnis wurde erfolgreich aktualisiert."
    ''' <summary>
    ''' Lies in the fixture's folder, which is emptied when the fixture starts, so updates never
    ''' touch a real installation.
    ''' </summary>
    Private ReadOnly installDir As String = Path.Combine(AppFixture.Root, "ixteria")
    ''' <summary>
    ''' Set by Update just before it deletes the temp archive, so a test can still ask whether one
    ''' was left.
    ''' </summary>
    Private archiveLeft As Boolean

    ' An archive at archivePath that holds entryName with the text "neu".
    Private Shared Sub MakeArchive(archivePath As String, entryName As String)
        Directory.CreateDirectory(Path.GetDirectoryName(archivePath))
        File.Delete(archivePath)
        Using archive = ZipFile.Open(archivePath, ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry(entryName).Open())
                writer.Write("neu")
            End Using
        End Using
    End Sub

    ' Stores an installation folder whose bin64 holds psql ("alt"), then chooses the version and
    ' clicks "aktualisieren". Returns the messages shown; removes what it left in the temp folder.
    Private Function Update(version As String) As List(Of String)
        ' A fresh folder for each call, so a bin64_old from an earlier update cannot make a later
        ' assert pass.
        If Directory.Exists(installDir) Then Directory.Delete(installDir, True)
        Directory.CreateDirectory(Path.Combine(installDir, "bin64"))
        File.WriteAllText(Path.Combine(installDir, "bin64", "psql"), "alt")
        Using main As New MainForm
            main.RegistryWrite("InstallDir", installDir)
        End Using

        Using dialog As New Setup.PostgreSQL
            dialog.Show()
            ' The item text is "PostgreSQL " followed by the version, e.g. "PostgreSQL 15".
            dialog.postgresqlVersionsCB.SelectedItem = "PostgreSQL " & version
            Try
                Return AppFixture.Modals(AddressOf dialog.installPostgreSQLBtn.PerformClick)
            Finally
                ' GetTempPath ends with a separator, so the names join by plain concatenation,
                ' e.g. /tmp/postgresBin15.zip.
                archiveLeft = File.Exists(Path.GetTempPath() & "postgresBin" & version & ".zip")
                File.Delete(Path.GetTempPath() & "postgresBin" & version & ".zip")
                If Directory.Exists(Path.GetTempPath() & "postgreSQL" & version) Then Directory.Delete(Path.GetTempPath() & "postgreSQL" & version, True)
            End Try
        End Using
    End Function

    Private Function InstalledPsql(folder As String) As String
        Return File.ReadAllText(Path.Combine(installDir, folder, "psql"))
    End Function

    <Fact>
    Public Sub UpdateDownloadsThroughTheStandIn()
        ' With no archive in the temp folder and none on the web server, the first update must try
        ' the download and get a 404.
        File.Delete(Path.GetTempPath() & "postgresBin15.zip")
        File.Delete(Path.Combine(AppFixture.Web, "downloads", "postgresql-15.zip"))
        Assert.StartsWith("Download fehlgeschlagen:", Update("15").Single())
        Assert.False(archiveLeft)
        Assert.Equal("alt", InstalledPsql("bin64"))

        ' The entry lies under postgresql-15/bin, the folder the second update is expected to put
        ' into bin64 while the old bin64 becomes bin64_old.
        MakeArchive(Path.Combine(AppFixture.Web, "downloads", "postgresql-15.zip"), "postgresql-15/bin/psql")

        Assert.Equal({Success}, Update("15"))
        Assert.Equal("alt", InstalledPsql("bin64_old"))
        Assert.Equal("neu", InstalledPsql("bin64"))
    End Sub

    <Fact>
    Public Sub ArchiveInTheTempFolderIsUsedWithoutDownload()
        ' The web folder has no postgresql-14.zip, so success shows that the archive already in
        ' the temp folder was used.
        MakeArchive(Path.GetTempPath() & "postgresBin14.zip", "postgresql-14/bin/psql")

        Assert.Equal({Success}, Update("14"))
        Assert.Equal("neu", InstalledPsql("bin64"))
    End Sub

    <Fact>
    Public Sub ArchiveWithoutBinFolderLeavesBin64()
        ' The archive has no bin folder, so the update must stop before moving bin64 aside.
        MakeArchive(Path.GetTempPath() & "postgresBin13.zip", "postgresql-13/readme")

        Assert.Equal({"Extrahierte PostgreSQL Binverzeichnis wurde nicht gefunden."}, Update("13"))
        Assert.Equal("alt", InstalledPsql("bin64"))
        Assert.False(Directory.Exists(installDir & "/bin64_old"))
    End Sub
End Class
