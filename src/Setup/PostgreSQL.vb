Imports System.IO
Imports System.Net
Imports System.IO.Compression

Namespace Setup
''' <summary>
''' A Windows form that installs a chosen PostgreSQL version's binaries into the IXTERIA install
''' folder. Load fills the version combo box and selects the last entry, which fires
''' SelectedIndexChanged and sets postgresVersion. The install button reads that field to pick a
''' download link, then gets the install folder from the registry or from the user. It downloads the
''' zip to the temp folder unless a copy is already there, extracts it and swaps its bin folder into
''' bin64, keeping the previous one as bin64_old. Every failure ends in one message box, and
''' ResetFormStatus restores the controls afterwards.
''' </summary>
Public Class PostgreSQL

    ''' <summary>
    ''' Two-character version such as "15", cut from the combo box text; it picks the download link
    ''' and names the temp zip, the extract folder and the expected bin subfolder.
    ''' </summary>
    Dim postgresVersion As String

    Private Sub installPostgreSQLBtn_Click(sender As Object, e As EventArgs) Handles installPostgreSQLBtn.Click
        ' Disabled because the DoEvents loop below keeps processing clicks, and a second click
        ' would start another install; ResetFormStatus enables it again.
        installPostgreSQLBtn.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        Try

            ' Set download link depending on the selected version
            Dim downloadLink As String
            ' A version outside these six, including no selection, throws, and the outer Catch
            ' shows the German message.
            Select Case Me.postgresVersion
                Case "10"
                    downloadLink = "https://updates.example/downloads/postgresql-10.zip"
                Case "11"
                    downloadLink = "https://updates.example/downloads/postgresql-11.zip"
                Case "12"
                    downloadLink = "https://updates.example/downloads/postgresql-12.zip"
                Case "13"
                    downloadLink = "https://updates.example/downloads/postgresql-13.zip"
                Case "14"
                    downloadLink = "https://updates.example/downloads/postgresql-14.zip"
                Case "15"
                    downloadLink = "https://updates.example/downloads/postgresql-15.zip"
                Case Else
                    Throw New Exception("Bitte wählen Sie eine PostgreSQL Version aus.")
            End Select


            Dim installDir As String = Connectivity.ConnectionHelper.ReadRegistryValue("InstallDir")
            ' With no registry value the user must pick the folder; the choice is written back so
            ' later runs skip the dialog, and a cancelled dialog (empty path) aborts the install.
            If installDir = vbNullString Then
                MsgBox("Bitte zeigen Sie mir den Pfad zum IXTERIA Verzeichnis.", vbInformation, "Weg zum IXTERIA Verzeichnis angeben")

                Dim FBD As New FolderBrowserDialog
                FBD.ShowDialog()

                If Not FBD.SelectedPath = Nothing Then
                    installDir = FBD.SelectedPath
                    My.Forms.MainForm.RegistryWrite("InstallDir", installDir)
                Else
                    Throw New Exception("IXTERIA-Installationsordner nicht gefunden.")
                End If
            End If


            ' One cached archive per version, for example %TEMP%\postgresBin15.zip; if it already
            ' exists the download is skipped entirely.
            Dim tempPostgresZip = Path.GetTempPath() + String.Format("postgresBin{0}.zip", postgresVersion)

            If (File.Exists(tempPostgresZip) = False) Then
                statusLabel.Text = "Wird heruntergeladen:"

                Try


                    Using client = New System.Net.WebClient

                        ' Add an event handler for the DownloadProgressChanged event
                        AddHandler client.DownloadProgressChanged, AddressOf DownloadProgressChanged

                        ' Download the file
                        Dim download = client.DownloadFileTaskAsync(New Uri(downloadLink), tempPostgresZip)

                        ' Wait for the download to complete
                        While Not download.IsCompleted
                            ' Pumps window messages so progress events can update the bar and the
                            ' form stays responsive while this handler waits on the UI thread.
                            Windows.Forms.Application.DoEvents()
                        End While

                        ' Remove the event handler for the DownloadProgressChanged event
                        RemoveHandler client.DownloadProgressChanged, AddressOf DownloadProgressChanged

                        ' A failed download throws here, and one that broke off ends short
                        download.GetAwaiter().GetResult()
                        ' A file shorter than the server's Content-Length means the connection
                        ' broke off, and this is treated as a failure.
                        If New FileInfo(tempPostgresZip).Length < CLng(client.ResponseHeaders("Content-Length")) Then Throw New IOException("Verbindung unterbrochen.")

                    End Using

                Catch ex As Exception
                    ' Keep no broken archive for the next run
                    File.Delete(tempPostgresZip)
                    ' The partial file was deleted first so the File.Exists check cannot reuse it;
                    ' the wrapped message reaches the outer Catch.
                    Throw New Exception(String.Format("Download fehlgeschlagen:{0}", ex.Message))
                End Try

            Else
                statusLabel.Text = "Download gefunden..."
                Me.Refresh()
                ' Short pause so the user can read the status before extraction starts.
                System.Threading.Thread.Sleep(500)

            End If


            ' extract the downloaded archive file
            statusLabel.Text = "Wird extrahiert..."
            Me.Refresh()

            ' extract folder
            Dim extractFolder As String = Path.GetTempPath() + String.Format("postgreSQL{0}", Me.postgresVersion)

            ' ExtractToDirectory fails on files that already exist, so any earlier extraction of
            ' this version is removed first.
            If Directory.Exists(extractFolder) Then
                Directory.Delete(extractFolder, True)
            End If
            ZipFile.ExtractToDirectory(tempPostgresZip, extractFolder)

            statusLabel.Text = "Wird kopiert..."
            Me.Refresh()

            ' set bin folder
            Dim binfolder As String = extractFolder + String.Format("\postgresql-{0}", Me.postgresVersion) + "\bin"
            ' The archive must contain postgresql-<version>\bin; for "15" that is
            ' %TEMP%\postgreSQL15\postgresql-15\bin.
            If Directory.Exists(binfolder) Then
                Dim currentbinfolder As String = installDir + "\bin64"
                Dim oldbinfolder As String = installDir + "\bin64_old"

                ' Prüfen, ob der alte Ordner existiert und löschen
                If Directory.Exists(oldbinfolder) Then
                    ' Only one backup is kept, so the older backup goes before the current folder
                    ' takes its name.
                    Directory.Delete(oldbinfolder, True)
                End If

                ' Prüfen, ob der aktuelle Ordner existiert und umbenennen
                If Directory.Exists(currentbinfolder) Then
                    ' After the move bin64 no longer exists, and CopyDirectory below creates it
                    ' again; without an existing bin64, an empty one is created instead.
                    Directory.Move(currentbinfolder, oldbinfolder)
                Else
                    Directory.CreateDirectory(currentbinfolder)
                End If

                ' copy the PostgreSQL bin folder to the IXTERIA installation folder
                My.Computer.FileSystem.CopyDirectory(binfolder, currentbinfolder, True)

            Else
                Throw New Exception("Extrahierte PostgreSQL Binverzeichnis wurde nicht gefunden.")
            End If

            MsgBox("PostgreSQL Binverzeichnis wurde erfolgreich aktualisiert.", MsgBoxStyle.Information, "PostgreSQL Installation")
            ' close the form
            Me.Close()

        Catch ex As Exception
            ' The form stays open after an error, so the user can choose another version and
            ' retry.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")

        End Try

        ' Also runs after a successful install, once Me.Close has already been called.
        ResetFormStatus()
    End Sub

    Private Sub ResetFormStatus()
        ' progressbar reset
        progressBar.Value = 0

        ' reset status label
        statusLabel.Text = "Status:"

        ' enable button to download
        installPostgreSQLBtn.Enabled = True

        ' Restores the cursor that was set to a wait cursor when the install started.
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        ' ProgressPercentage runs from 0 to 100 and is shown directly on the bar.
        progressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub

    Private Sub AddValuesToComboBox()
        ' The Contains checks keep a repeated Load from adding duplicate entries.
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 10") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 10")
        End If
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 11") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 11")
        End If
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 12") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 12")
        End If
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 13") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 13")
        End If
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 14") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 14")
        End If
        If Not postgresqlVersionsCB.Items.Contains("PostgreSQL 15") Then
            postgresqlVersionsCB.Items.Add("PostgreSQL 15")
        End If

    End Sub

    Private Sub PostgreSQL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ResetFormStatus()
        AddValuesToComboBox()
        ' Selects the last entry, "PostgreSQL 15", so the newest version is the default and
        ' postgresVersion is set through the change handler.
        postgresqlVersionsCB.SelectedIndex = postgresqlVersionsCB.Items.Count - 1

    End Sub

    Private Sub postgresqlVersionsCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles postgresqlVersionsCB.SelectedIndexChanged
        ' Characters 11 and 12 follow the 11-character prefix "PostgreSQL ", so "PostgreSQL 15"
        ' gives "15"; every entry must keep exactly this format.
        postgresVersion = postgresqlVersionsCB.SelectedItem.ToString().Substring(11, 2)
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
End Class

End Namespace
