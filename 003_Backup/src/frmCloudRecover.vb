Imports System.IO
Imports System.Net

Public Class frmCloudRecover

    Private Sub frmCloudRecover_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtAccountNumber.Text = frmMain.InputGetFromString(frmMain.gSettings, "CloudAccountNumber")
        txtAccountPassword.Text = frmMain.InputGetFromString(frmMain.gSettings, "CloudAccountPassword")
    End Sub

    ''' <summary>
    ''' Fetches the newest database that PrinoZa sent to the site (SendSyncedDatabase), asking as a
    ''' fresh install does (ReceiveSyncedDatabase), and puts it over database.sld; the replaced copy
    ''' goes to backup\database.reverse as in frmRecover.
    ''' </summary>
    Private Sub btnRecover_Click(sender As Object, e As EventArgs) Handles btnRecover.Click
        Dim vSite As String = frmMain.InputGetFromString(frmMain.gSettings, "MainSite")
        Dim vArchive As String = Path.GetTempFileName()
        Dim vDatabase As String

        Try
            Using vClient As New WebClient
                vDatabase = frmMain.InputGetFromString(vClient.DownloadString(vSite & "gcd_receive_db_syncinfo.php?rc=" & "&acn=" & ToHex(txtAccountNumber.Text) & "&acp=" & ToHex(txtAccountPassword.Text) & "&sync_dt=&sync_cid=&sync_fi=" & ToHex("1")), "Database")
                ' The name comes from the server, so only a bare file name is fetched.
                If vDatabase.Length = 0 Or vDatabase <> Path.GetFileName(vDatabase) Then
                    MsgBox("Error: No cloud backup was found for this account")
                    Exit Sub
                End If
                vClient.DownloadFile(vSite & "gcd_sync_database/" & vDatabase, vArchive)
            End Using

            ' The archive holds database.sld alone, under the password that SendSyncedDatabase gives it.
            Using vZip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(vArchive), vOut As FileStream = File.Create(vArchive & ".sld")
                vZip.Entries.First().ExtractWithPassword(vOut, "ZIP_PASSWORD_PLACEHOLDER")
            End Using

            If File.Exists(frmMain.gDatabasePath & "\database.sld") Then
                File.Copy(frmMain.gDatabasePath & "\database.sld", frmMain.gDatabasePath & "\backup\database.reverse", True)
            End If
            File.Copy(vArchive & ".sld", frmMain.gDatabasePath & "\database.sld", True)
            File.Delete(vArchive)
            File.Delete(vArchive & ".sld")

            ' As in frmRecover, End stops the whole program.
            MsgBox("Recovery Completed")
            End

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each character as two hex digits after PrinoZa's ToHex escapes, the form the site reads.
    ''' </summary>
    Private Function ToHex(ByVal str As String) As String
        str = str.Replace("'", "\'").Replace(ControlChars.Quote, "\" & ControlChars.Quote).Replace("\", "\\")
        Return String.Concat(str.Select(Function(c) Hex(Asc(c)).PadLeft(2, "0"c)))
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
