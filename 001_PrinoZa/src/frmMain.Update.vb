Imports System.Security.Cryptography
Imports System.Windows
Imports PrinoZa.Forms
Imports System.Management
Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Function CheckUpdateVersion(ByRef link As String)

        ' The reply from the update server; link is assigned from it before the version
        ' comparison, so the caller gets it whether or not an update is found.
        Dim re As String
        ' The update site is the UpdSite setting, which GarroVel reads too, or the vendor's own.
        Dim site As String = GetSetting("UpdSite")
        If site = "" Then site = "https://updates.example/"

        ' The installed version 2.7692 is sent here and compared again below, so both literals
        ' must change together.
        re = GetServerResponse(site & "gcd_check_update.php?rc=&idrs=" & ToHex(gRSID) & "&ver=" & ToHex(2.7692)) 'Get version information
        link = InputGetFromString(re, "link")
        ' Val reads the leading number, so a reply version of 2.8 gives True, while a missing or
        ' non-numeric version gives 0 and False.
        If Val(InputGetFromString(re, "version")) > 2.7692 Then
            Return True 'Update is available
        Else
            Return False
        End If

    End Function

    Private Sub UpdateNowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateNowToolStripMenuItem.Click

        ' Errors are skipped, so a failed delete or download shows up only as the missing file
        ' checked below.
        On Error Resume Next

        Dim link As String = ""
        If CheckUpdateVersion(link) = True Then

            If MsgBox("VELMERIX Flex will be closed do you wish to proceed?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Removing any old installer first means the File.Exists check after the download
                ' reflects only this download.
                If File.Exists(gLocalPath & "\csm_flex_update.exe") Then File.Delete(gLocalPath & "\csm_flex_update.exe")
                DownloadFile(link, gLocalPath & "\csm_flex_update.exe")

                If File.Exists(gLocalPath & "\csm_flex_update.exe") Then
                    ' The flag is set before Application.Exit, so it is already 1 while the forms
                    ' close.
                    gLaunchUpdate = 1
                    Application.Exit()
                Else
                    MsgBox("Unable to download Update!")
                End If

            End If

        Else

            MsgBox("You are up to date.")

        End If

    End Sub

    ''' <summary>
    ''' Downloads an available update with no dialogs and reports only through the status label; it
    ''' does nothing unless gLaunchUpdate is 0, so it is skipped after a manual update set 1 or 2 or
    ''' an earlier silent run left 3.
    ''' </summary>
    Sub SilentRestartUpdate()

        If gLaunchUpdate = 0 Then


            gLaunchUpdate = 3 'Prevents the message being displayed


            Dim link As String = ""
            ' With no newer version there is nothing to fetch, and the close syncs as before.
            If CheckUpdateVersion(link) = False Then
                ' Restoring 0 lets a later call check again.
                gLaunchUpdate = 0
                Exit Sub
            End If

            If File.Exists(gLocalPath & "\csm_flex_update.exe") Then File.Delete(gLocalPath & "\csm_flex_update.exe")


            DownloadFile(link, gLocalPath & "\csm_flex_update.exe")

            If File.Exists(gLocalPath & "\csm_flex_update.exe") Then
                ' Appends the UD marker, so repeated updates add to tempu.dat rather than replace
                ' it.
                File.AppendAllText(gLocalPath & "\tempu.dat", "UD")
                UpdateSatusLabel("Please restart the computer to Update VELMERIX Flex")
            Else
                UpdateSatusLabel("Failed to update please contact VELMERIX Flex support")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same download as Update Now, but the program stays open; gLaunchUpdate 2 and the tempu.dat
    ''' marker record that the installer waits for a restart.
    ''' </summary>
    Private Sub RestartUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestartUpdateToolStripMenuItem.Click

        Dim link As String = ""
        If CheckUpdateVersion(link) = True Then

            If File.Exists(gLocalPath & "\csm_flex_update.exe") Then File.Delete(gLocalPath & "\csm_flex_update.exe")
            DownloadFile(link, gLocalPath & "\csm_flex_update.exe")

            If File.Exists(gLocalPath & "\csm_flex_update.exe") Then
                File.AppendAllText(gLocalPath & "\tempu.dat", "UD")
                gLaunchUpdate = 2
                MsgBox("Please close VELMERIX Flex & restart the computer")
            Else
                MsgBox("Unable to download Update!")
            End If

        Else

            MsgBox("You are up to date.")

        End If

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
