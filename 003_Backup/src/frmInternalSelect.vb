' Lists the database backups in the backup folder and restores the one the user picks over the
' live database file. On load, the form fills a three-column list from matching files, sorts it
' and renames the rows, while each row's Tag keeps the full path. The OK handler reads that Tag,
' asks for confirmation, saves the current file as a ".reverse" copy, copies the backup over it,
' may restore a files archive as well, and then ends the application.
Imports System.IO

Public Class frmInternalSelect
    ''' <summary>
    ''' Holds the header currently marked with a two-character "&gt; " or "&lt; " prefix, which
    ''' SortColumn strips before marking another header.
    ''' </summary>
    Dim m_SortingColumn As ColumnHeader     ' sort by clicking column. 

    Private Sub frmInternalSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim m_cDirInfo As New System.IO.DirectoryInfo(frmMain.gDatabasePath & "\backup")    ' backup directory
        Dim m_cFileInfo() As FileInfo = m_cDirInfo.GetFiles                                 ' get files


        '---------------------------------------------------------------------------------------------
        '               create column structure
        '
        With lvFiles
            .Clear()

            .View = View.Details
            .FullRowSelect = True
            .GridLines = True

            .Columns.Add("Name", 100)
            .Columns.Add("Date", 150)
            .Columns.Add("Byte Size", 150)

        End With


        '---------------------------------------------------------------------------------------------
        '                       create rows
        '
        Dim m_cFile As System.IO.FileInfo
        Dim m_cItem As ListViewItem

        For Each m_cFile In m_cFileInfo

            ' Only files whose first eight characters equal "database", ignoring case, are listed.
            ' Shorter names give a shorter Mid result and are skipped.
            If UCase(Mid(m_cFile.Name, 1, 8)) = UCase("database") Then
                m_cItem = New ListViewItem()
                m_cItem.Text = m_cFile.Name
                ' The Tag keeps the real path because the visible text is replaced with "Backup n"
                ' below, and btnOK_Click reads only the Tag.
                m_cItem.Tag = frmMain.gDatabasePath & "\backup\" & m_cFile.Name

                m_cItem.SubItems.Add(m_cFile.LastWriteTime)
                m_cItem.SubItems.Add(m_cFile.Length)
                lvFiles.Items.Add(m_cItem)
            End If

        Next

        '---------------------------------------------------------------------------------------------
        '                       sort files
        '
        SortColumn(1)
        ' The first call finds no sorted column and sorts the Date column ascending. The second
        ' call sees the same column marked "> " and switches to descending, leaving the header
        ' marked "< ".
        SortColumn(1)

        For i = 0 To lvFiles.Items.Count - 1
            ' Str puts a leading space before non-negative numbers, so the rows read "Backup 0",
            ' "Backup 1" and so on in their sorted order.
            lvFiles.Items(i).Text = "Backup" & Str(i)
        Next

    End Sub

    Public Sub SortColumn(ByVal nCol As Integer)

        Dim new_sorting_column As ColumnHeader = lvFiles.Columns(nCol)
        Dim sort_order As SortOrder

        ' Clicking the same column again flips the order. Clicking a different column, or a first
        ' sort, gives ascending.
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                sort_order = SortOrder.Ascending
            End If

            ' Removes the old two-character marker. This relies on every header stored in
            ' m_SortingColumn having been prefixed at 86 or 88.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        m_SortingColumn = new_sorting_column

        If sort_order = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        lvFiles.ListViewItemSorter = New clsListviewSorter(nCol, sort_order)
        lvFiles.Sort()

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        Dim szDatabase As String = ""
        Dim szFiles As String = ""

        '-----------------------------------------------------------------------------
        '       Extract Selected Item
        '
        For Each i As Integer In lvFiles.SelectedIndices
            ' If several rows are selected, the last one in SelectedIndices wins.
            szDatabase = lvFiles.Items(i).Tag
            ' The companion files backup path swaps "Database" for "Files" with a case-sensitive
            ' Replace. For example, "...\backup\Database1.sld" becomes "...\backup\Files1.sld".
            szFiles = Replace(lvFiles.Items(i).Tag, "Database", "Files")
        Next

        If Len(szDatabase) = 0 Then
            MsgBox("Please select a backup file")
            Exit Sub
        End If

        '-----------------------------------------------------------------------------
        '       Extract To Target (Original) Database
        '
        Dim dtDate As Date

        Try

            If Len(szDatabase) > 0 Then

                If File.Exists(frmMain.gDatabasePath & "\database.sld") And File.Exists(szDatabase) Then
                    ' dtDate is shared by both GetFileSize calls, so each half of the message is
                    ' formatted right after its own call.
                    Dim qSize As String = frmMain.GetFileSize(frmMain.gDatabasePath & "\database.sld", dtDate)

                    Dim szMsg As String = "The current database file date is " & Format(dtDate, "D") & " and file size is " & qSize & " bytes." & vbCrLf & vbCrLf

                    qSize = frmMain.GetFileSize(szDatabase, dtDate)

                    szMsg = szMsg & "The backup database file date is " & Format(dtDate, "D") & " and file size is " & qSize & " bytes." & vbCrLf & vbCrLf

                    szMsg = szMsg & "Do you wish to overwrite the current database with the backup database?"

                    Dim rs As MsgBoxResult = MsgBox(szMsg, MsgBoxStyle.YesNo)

                    ' The prompt appears only when both the live file and the backup exist. If
                    ' either one is missing, no confirmation is asked.
                    If rs = vbNo Then
                        Exit Sub
                    End If
                End If


                If File.Exists(szDatabase) Then
                    If File.Exists(frmMain.gDatabasePath & "\database.sld") Then
                        ' The live database is saved as database.reverse before it is overwritten,
                        ' so it can be recovered, but only the latest one is kept.
                        File.Copy(frmMain.gDatabasePath & "\database.sld", frmMain.gDatabasePath & "\backup\database.reverse", True)
                    End If
                    File.Copy(szDatabase, frmMain.gDatabasePath & "\database.sld", True)
                Else
                    Exit Sub
                End If

                '-----------------------------------------------------------------------------
                '       Extract To Target (Original) Files
                '
                Dim szFilesFolder As String
                szFilesFolder = frmMain.gDatabasePath

                If frmMain.gLocalMode = False Then
                    ' Outside local mode the files folder sits beside the database folder. For
                    ' example, "X:\database" becomes "X:\files".
                    szFilesFolder = Replace(szFilesFolder, "\database", "\files")
                Else
                    szFilesFolder = szFilesFolder & "\files"
                End If

                ' files.sld is restored only when the files folder does not exist, and not in local
                ' mode, where PrinoZa's Backup makes no Files backup (its files are in the database).
                If Not Directory.Exists(szFilesFolder) And Not frmMain.gLocalMode Then

                    If File.Exists(szFiles) Then
                        If File.Exists(frmMain.gDatabasePath & "\files.sld") Then
                            File.Copy(frmMain.gDatabasePath & "\files.sld", frmMain.gDatabasePath & "\backup\files.reverse", True)
                        End If
                        File.Copy(szFiles, frmMain.gDatabasePath & "\files.sld", True)
                    Else
                        Exit Sub
                    End If
                End If


                ' End stops the whole application at once, so no later code or form closing runs
                ' after a successful restore.
                MsgBox("Recovery Completed")
                End

            End If

        Catch ex As Exception
            ' An exception here can leave the database already replaced while files.sld is not.
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub
End Class
