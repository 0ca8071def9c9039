''' <summary>
''' Buffers audit lines in memory and writes them in batches, and routes attachment files to and
''' from storage. WriteLog formats one comma-separated line per action and adds it to a hidden
''' ListBox that serves as the buffer. Once the buffer passes 30 lines, FlushLog joins them and
''' hands the text to slsPutFile in mode "C". PutFile, DeleteFile and GetFile build the same storage
''' key and differ mainly in the mode string they pass on. The key is the file name under "files\",
''' prefixed by the local database folder in local mode, then gEncryptChar, QKey, gEncryptChar and
''' "-1". PutFile also calls ZipCopySend, which in web mode writes an encrypted zip copy into the
''' sync folder.
''' </summary>
Module mdlLog
    ''' <summary>
    ''' The ListBox is never shown. It serves only as an ordered string list shared by WriteLog and
    ''' FlushLog, so lines persist between calls until a flush clears them.
    ''' </summary>
    Private LogList As ListBox = New ListBox()


    Sub WriteLog(Action As String, Description As String, Optional Client_ID As Long = 0, Optional Service_ID As Long = 0)
        ' Any failure in formatting or buffering is skipped, so logging never interrupts the
        ' caller.
        On Error Resume Next

        If gLogIsOn = 1 Then
            Dim mystring As String

            ' Each line holds time, employee name (blank when no one is logged in), action,
            ' description, client and service, plus a trailing comma. Zero IDs leave their field
            ' empty, so client 42 with no service ends "..., Save, Edited, 42, ,".
            If gEmployeeID <> 0 Then
                mystring = DateTimeNow() + ", " + GetEmployeeDisplayName(gEmployeeID) + ", " + Action + ", " + Description
            Else
                mystring = DateTimeNow() + ", , " + Action + ", " + Description
            End If

            If Client_ID <> 0 Then
                mystring = mystring + ", " + JStrL(Client_ID)
            Else
                mystring = mystring + ", "
            End If

            If Service_ID <> 0 Then
                mystring = mystring + ", " + JStrL(Service_ID)
            Else
                mystring = mystring + ", "
            End If
            mystring = mystring + ","

            LogList.Items.Add(mystring)
            ' The 31st buffered line triggers a write, so up to 30 lines wait in memory between
            ' flushes.
            If LogList.Items.Count > 30 Then
                FlushLog()
            End If
        End If
    End Sub

    Sub FlushLog()
        On Error Resume Next
        ' With no logged-in employee the method returns before clearing, so buffered lines are
        ' kept and go out with a later flush.
        If gEmployeeID <= 0 Then Exit Sub
        Reconnect(0)
        Dim s As String = ""
        Dim pth As String = ""
        If gLocalMode = True Then pth = gLocalDatabasePath + "\"
        For index As Integer = 0 To LogList.Items.Count - 1
            s = s + LogList.Items(index).ToString() + vbCrLf
        Next
        ' All buffered lines go out in one call, joined with CRLF, under databaselog.txt plus the
        ' same encrypt-char, QKey and "-1" suffix that the file functions use.
        slsPutFile(pth + "databaselog.txt" + gEncryptChar + QKey + gEncryptChar + "-1", s, "C")
        ' Because errors are skipped, the buffer is cleared even if the write call failed.
        LogList.Items.Clear()
    End Sub

    ''' <summary>
    ''' There is no error trap here, so exceptions from creating the folder or from the zip copy
    ''' reach the caller. When the method does return, it returns True.
    ''' </summary>
    Public Function PutFile(SourcePath As String, Name As String)
        Dim pth As String = ""
        If gLocalMode = True Then
            pth = gLocalDatabasePath + "\"
            If Not System.IO.Directory.Exists(gLocalDatabasePath + "\files") Then
                System.IO.Directory.CreateDirectory(gLocalDatabasePath + "\files")
            End If
        End If
        If gLocalMode = True Then
            ' Both modes store under "files\", where GetFile and DeleteFile look.
            slsPutFile(pth + "files\" + Name + gEncryptChar + QKey + gEncryptChar + "-1", SourcePath, "F")
        Else
            slsPutFile(pth + "files\" + Name + gEncryptChar + QKey + gEncryptChar + "-1", SourcePath, "F")
        End If

        ' The zip copy is read from the stored path, not from SourcePath, so in local mode it
        ' takes the file just placed under the database folder.
        ZipCopySend(pth + "files\" + Name, Name)
        Return True
    End Function

    ''' <summary>
    ''' Only acts in web mode. The archive is named from GetSyncID and a key derived from the file
    ''' name, so sync ID 7 and key 123 give "7-FN123.sync" in sync\files. The entry is stored at the
    ''' archive root with AES-256 encryption.
    ''' </summary>
    Public Sub ZipCopySend(nPath As String, Name As String)
        If gWebMode = 1 Then
            If Not System.IO.Directory.Exists(gLocalPath & "\sync\files") Then
                System.IO.Directory.CreateDirectory(gLocalPath & "\sync\files")
            End If
            Dim sKey As String = CStr(GetSyncID())
            sKey = sKey & "-FN" & functionGetKeyFromString(Name).ToString()
            Using Zip As New Ionic.Zip.ZipFile
                Zip.Password = GetMainKey() & "F214"
                Zip.Encryption = Ionic.Zip.EncryptionAlgorithm.WinZipAes256
                Zip.AddFile(nPath, "")
                Zip.Save(gLocalPath & "\sync\files\" & sKey & ".sync")
            End Using

        End If
    End Sub

    Public Function DeleteFile(Name As String)
        Dim pth As String = ""
        If gLocalMode = True Then
            pth = gLocalDatabasePath + "\"
        End If
        ' Deletion uses the same key as PutFile, with empty content and mode "FK".
        slsPutFile(pth + "files\" + Name + gEncryptChar + QKey + gEncryptChar + "-1", "", "FK")
        Return True
    End Function

    Public Function GetFile(DestPath As String, Name As String)
        Dim pth As String = ""
        If gLocalMode = True Then
            pth = gLocalDatabasePath + "\"
        End If
        ' Reads the same key back into DestPath using the mode string "E" followed by "0F".
        slsGetFile(pth + "files\" + Name + gEncryptChar + QKey + gEncryptChar + "-1", DestPath, "E" + "0F")
        Return True
    End Function

End Module
