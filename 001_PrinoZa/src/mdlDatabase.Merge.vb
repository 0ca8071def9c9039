' Inserts bordered tables into a RichTextBox's RTF, moves employee references from old IDs to new
' IDs across several tables, and fetches server text through a worker object; the remaining types
' are plain field holders. ReindexUserRecords reads temployee once, pairs rows by username, checks
' every pair, and issues UPDATE statements only if all pairs pass. ThreadWorker expects StrIn to
' be set before Run, and StrOut to be read once ThreadDone fires.
Imports System.IO
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Module mdlDatabase

    Structure fixSAD
        Public clientID As Long
        Public sad As String
    End Structure

    ''' <summary>
    ''' Appends Rows table rows of Columns equal-width cells, written as raw RTF control words, just
    ''' before the document's final paragraph mark.
    ''' </summary>
    Sub BuildTableAtEnd(ByRef Rtb1 As RichTextBox, ByVal Rows As Integer, ByVal Columns As Integer, Optional ByVal TotalWidth As Integer = 9000)

        ' Any runtime error moves execution to the next statement. For example, if the search text
        ' is not found, LastIndexOf returns -1, Insert throws, Str keeps the original RTF, and the
        ' control is reassigned unchanged.
        On Error Resume Next
        Dim CmdPars As String = "\par "
        Dim iRows As Integer = Rows
        Dim iCols As Integer = Columns

        ' The division yields a Double that is rounded to Integer. With TotalWidth 9000 and 3
        ' columns this gives 3000, so the cell right edges fall at 3000, 6000 and 9000 twips.
        Dim TwipsPerCol As Integer = TotalWidth / iCols

        For i As Integer = 1 To iRows
            CmdPars &= "\trowd \trqc\trgaph108\trrh280\trleft36"
            For j As Integer = 1 To iCols
                ' Each \cellx value is a cumulative right boundary, not a width, which is why it
                ' is multiplied by the column index.
                CmdPars &= "\clbrdrt\brdrdb\brdrsh\brdrs\clbrdrr\brdrdb\cellx" & CStr(TwipsPerCol * j)
            Next
            CmdPars &= "\pard"
            CmdPars &= "\intbl \row "

        Next

        CmdPars &= "\pard"

        Dim Str As String = Rtb1.Rtf
        ' Takes the second-to-last character of the RTF. The table is inserted before the last
        ' "\par" that is followed by that character.
        Dim f As String = Str(Str.Length - 2)
        Str = Str.Insert(Str.LastIndexOf("\par" & f), CmdPars)
        Rtb1.Rtf = Str
    End Sub

    Class EmployeeMatch
        Public id As Long
        Public id_old As Long
        Public created As String
        Public username As String
        Public username_old As String
    End Class

    ''' <summary>
    ''' Rows with id at or above 1000 fill an entry's new slot and rows below 1000 fill its old
    ''' slot. Each old emp_id is then rewritten to the new one in every table listed in gFormList,
    ''' and in tgservice, tcasenote and tfiles, for rows dated on or after the new row's date.
    ''' </summary>
    Sub ReindexUserRecords()
        Dim eList As New List(Of EmployeeMatch)
        SelQuery("SELECT * FROM temployee", 0, 0, True)

        Dim uName As String = ""
        Dim old_uName As String = ""
        Dim id As Long
        Dim dDate As String

        While slsGetRow(0)
            id = InputGet("id", 0, False, 0)
            uName = InputGet("username", 2, False, 0)
            dDate = InputGet("date", 0, False, 0)

            Dim bFound As Boolean = False
            ' The search matches only on the username field, which is set only by rows with id at
            ' or above 1000.
            For ii As Integer = 0 To eList.Count - 1
                If eList(ii).username = uName Then

                    If id >= 1000 Then
                        eList(ii).id = id
                        eList(ii).username = uName
                    Else
                        eList(ii).id_old = id
                        eList(ii).username_old = uName
                    End If

                    ' The created date comes from the new row for this user.
                    If id >= 1000 Then eList(ii).created = dDate
                    bFound = True
                    Exit For
                End If
            Next

            If Not bFound Then
                Dim ii As New EmployeeMatch
                If id >= 1000 Then
                    ii.id = id
                    ii.username = uName
                Else
                    ii.id_old = id
                    ii.username_old = uName
                End If

                ' For a fresh entry, the date is taken from whichever row came first. A later row
                ' with id at or above 1000 overwrites it.
                ii.created = dDate
                eList.Add(ii)
            End If
        End While

        Dim okcontinue As Boolean = True
        For Each EM As EmployeeMatch In eList
            ' Every entry must have equal new and old usernames and distinct IDs. A single entry
            ' with only one side filled fails the check, so no update runs at all.
            If ((EM.username <> EM.username_old) Or (EM.id = EM.id_old)) Then okcontinue = False
        Next
        If Not okcontinue Then
            MsgBox("User Match Incorect")
            Exit Sub
        End If

        For Each FormName As String In gFormList
            For Each EM As EmployeeMatch In eList
                ' Doubling single quotes keeps the date inside its SQL string literal. The date
                ' filter leaves rows older than the new account untouched.
                ExeQueryT("UPDATE " + FormName + " SET emp_id='" + JStrL(EM.id) + "' WHERE emp_id='" + JStrL(EM.id_old) + "' AND date>='" + Replace(EM.created, "'", "''") + "'", 0, True)
            Next
        Next

        '/////////////////////////////////////////////////////////

        For Each EM As EmployeeMatch In eList
            ExeQueryT("UPDATE tgservice SET emp_id='" + JStrL(EM.id) + "' WHERE emp_id='" + JStrL(EM.id_old) + "' AND date>='" + Replace(EM.created, "'", "''") + "'", 0, True)
        Next
        '/////////////////////////////////////////////////////////
        For Each EM As EmployeeMatch In eList
            ExeQueryT("UPDATE tcasenote SET emp_id='" + JStrL(EM.id) + "' WHERE emp_id='" + JStrL(EM.id_old) + "' AND date>='" + Replace(EM.created, "'", "''") + "'", 0, True)
        Next
        '/////////////////////////////////////////////////////////
        For Each EM As EmployeeMatch In eList
            ExeQueryT("UPDATE tfiles SET emp_id='" + JStrL(EM.id) + "' WHERE emp_id='" + JStrL(EM.id_old) + "' AND date>='" + Replace(EM.created, "'", "''") + "'", 0, True)
        Next


    End Sub
    Sub MergeDatabase()

    End Sub

    Class ServiceRecord
        Public nDate As Date
        Public ClientID As Long
        Public ServiceID As Long
        Public ID As Long
        Public num_u_clients As Long
        Public Form_IDCode As String
        Public User As String
        Public ActivityName As String
        Public ServiceName As String
        Public SessionLength As Double

    End Class

    Class SessionRecord
        Public nDate As Date
        Public SessionID As Long
        Public CaseID As Long
        Public ID As Long
    End Class

    Class tfile
        Public id As Long
        Public ndate As String
        Public mod_date As String
        Public emp_id As String
        Public name As String
        Public size As String
        Public type As String
        Public client_id As String
        Public shared_id As String
    End Class
    Class ClientRecord
        Public num_u_clients As Long
        Public ID As Long
        Public ClientIDs As String
    End Class
    Class FindRecordER
        Public ClientID As Long
        Public CaseID As Long
        Public SessionID As Long
        Public ID As Long
        Public nDate As String
    End Class
    Class tablefix
        Public GroupID As Long
        Public ID As Long

    End Class
    Class ResourceLookup
        Public ServiceTypeID As Long
        Public Encrypted As String
        Public Name As String

    End Class
    Private Class ThreadWorker
        Public Event ThreadDone As EventHandler
        Friend StrIn As String
        Friend StrOut As String


        ''' <summary>
        ''' Clears any leftover temp file, downloads SendStr to it, and downloads again if
        ''' FindRedirect returns a non-empty target. It then reads the file into a string and
        ''' deletes it. Any exception is swallowed, so the result is whatever sReturn held at that
        ''' moment, usually "".
        ''' </summary>
        Public Function GetServerResponseThread(ByVal SendStr As String)
            Dim tempFileName As String = "gcd.tmp"
            Dim sReturn As String = ""
            Dim Redirect As String


            If File.Exists(gTempPath & tempFileName) Then
                File.Delete(gTempPath & tempFileName)
            End If

            Try
                DownloadFile(SendStr, gTempPath & tempFileName)
                Redirect = FindRedirect(gTempPath & tempFileName)
                If Len(Redirect) > 0 Then
                    File.Delete(gTempPath & tempFileName)
                    DownloadFile(Redirect, gTempPath & tempFileName)
                End If

                Dim SR As StreamReader = File.OpenText(gTempPath & tempFileName)
                sReturn = SR.ReadToEnd()
                SR.Close()
                File.Delete(gTempPath & tempFileName)
            Catch
            End Try

            Return sReturn

        End Function


        ''' <summary>
        ''' Runs the download on the StrIn value set by the caller and stores the text in StrOut
        ''' before raising ThreadDone. Handlers run on the same thread that called Run.
        ''' </summary>
        Public Sub Run()
            StrOut = GetServerResponseThread(StrIn)
            RaiseEvent ThreadDone(Me, System.EventArgs.Empty)
        End Sub
    End Class

    Structure MergClient
        Dim ID1 As Long
        Dim ID2 As Long
        Dim strID As String

    End Structure

    Public Structure RelatedStruct
        Dim ID As Long
        Dim ClientID As Long
        Dim GroupID As Long
        Dim DoDelete1 As Boolean
        Dim DoDelete2 As Boolean
        Dim DoDelete3 As Boolean
    End Structure


    Public Structure Request
        Dim ntime As Long
        Dim type As Char
        Dim ID As Long
    End Structure
End Module
