' Brings an existing local database up to the current schema and data layout, driven by the
' version number read from the trwd row. UpdateTables walks a series of independent version
' thresholds. It adds missing tables and columns, rewrites stored form definitions and sets flags
' that later passes act on; FixSub and PostUpdateC are such passes, keyed on gFixSad and the
' DoPostUpdate flags. Form definitions are handled as CrLf-separated key=value text, which
' GetFieldNameType, FindIndexInForm and InputGetFromStringF search and edit. CheckNewFileSystem
' separately decides, from mode, server version and whether tfiles exists, whether gNewFileSyetm
' is on.
Imports Microsoft.Win32
Imports System.IO
Imports Ionic.Zip
Imports PrinoZa.mdlDSS_Patch2015

Partial Module mdlDatabase



    ''' <summary>
    ''' Maps a slot number from 0 to 19 to a client-details column name and the field type label
    ''' that column should carry. Any other number returns without touching either ByRef argument,
    ''' so the caller keeps its previous values. Slots 0 to 7 and 8 to 14 form two parallel address
    ''' groups, and 15 to 19 are contact fields.
    ''' </summary>
    Public Sub GetFieldNameType(ByVal i As Integer, ByRef Name As String, ByRef FType As String)
        Select Case i
            Case 0
                FType = "LastName"
                Name = "f_c4f58b67f8629"
                Return
            Case 1
                FType = "AddressGroup"
                Name = "f_c4f58e80c8589"
                Return
            Case 2
                FType = "AddressBuildingName"
                Name = "f_c4f58edecea89"
                Return
            Case 3
                FType = "AddressStreet"
                Name = "f_c4f58fb876629"
                Return
            Case 4
                FType = "AddressSuburb"
                Name = "f_c4f590e37f1e9"
                Return
            Case 5
                FType = "AddressPostcode"
                Name = "f_c4f591195a3a9"
                Return
            Case 6
                FType = "AddressState"
                Name = "f_c4f591d3057a9"
                Return
            Case 7
                FType = "AddressCountry"
                Name = "f_c4f594079d9c9"
                Return
            Case 8
                FType = "PAddressGroup"
                Name = "f_c4f58f30c8029"
                Return
            Case 9
                FType = "PAddressBuildingName"
                Name = "f_c4f58f8900f89"
                Return
            Case 10
                FType = "PAddressStreet"
                Name = "f_c4f58fdbded69"
                Return
            Case 11
                FType = "PAddressSuburb"
                Name = "f_c56ab4e23bd5d"
                Return
            Case 12
                FType = "PAddressPostcode"
                Name = "f_c56ab911F49fd"
                Return
            Case 13
                FType = "PAddressState"
                Name = "f_c56abd214e67d"
                Return
            Case 14
                FType = "PAddressCountry"
                Name = "f_c56abd96faead"
                Return
            Case 15
                FType = "HomePhone"
                Name = "f_c4f58cde6eb09"
                Return
            Case 16
                FType = "WorkPhone"
                Name = "f_c4f58d6b78289"
                Return
            Case 17
                FType = "Mobile"
                Name = "f_c4f58d20c9049"
                Return
            Case 18
                FType = "Fax"
                Name = "f_c4f58de0d9f69"
                Return
            Case 19
                FType = "Email"
                Name = "f_c4f58dfd908c9"
                Return
        End Select

    End Sub
    ''' <summary>
    ''' Returns the numeric index N of the entry whose line reads FN_FieldName=Name, or -1 when
    ''' there is no match. It finds the match, steps back to the CrLf that starts that line, then
    ''' skips CR, LF and the letter F so Val reads only the digits. For example, text containing
    ''' CrLf then F12_FieldName=f_x gives 12, since Val stops at the underscore.
    ''' </summary>
    Public Function FindIndexInForm(ByVal nStr As String, ByVal Name As String)
        Dim R As Integer
        R = InStr(nStr, "_FieldName=" & Name)
        If R > 0 Then
            R = InStrRev(nStr, vbCrLf, R)
            FindIndexInForm = Val(Trim(Mid(nStr, R + 3)))
        Else
            FindIndexInForm = -1
        End If

    End Function
    ''' <summary>
    ''' Returns the text after fieldName= up to the next CrLf, for example Email from the line
    ''' F3_FType=Email. It returns an empty string if the key is absent or the value has no CrLf
    ''' after it, so the last line of a definition must end with CrLf to be read. The second search
    ''' starts at the key match and therefore lands on the equals sign just after the key.
    ''' </summary>
    Public Function InputGetFromStringF(ByVal Input As String, ByVal fieldName As String)
        Dim R, p As Integer
        On Error Resume Next
        R = InStr(Input, fieldName & "=")
        If R = 0 Then InputGetFromStringF = "" : Exit Function
        R = InStr(R, Input, "=")
        If R = 0 Then InputGetFromStringF = "" : Exit Function
        R = R + 1
        p = InStr(R, Input, vbCrLf)
        If p = 0 Then InputGetFromStringF = "" : Exit Function
        InputGetFromStringF = Mid(Input, R, p - R)
    End Function
    ''' <summary>
    ''' Recomputes the sad column of every tclientdetails row from its street field. It runs only
    ''' when gFixSad is set, which UpdateTables does when it rewrites client field types. Rows are
    ''' first read into an array so the select is closed before any update is issued. The updates
    ''' are then queued in bulk mode and flushed in batches, and the flag is cleared at the end so a
    ''' second call does nothing.
    ''' </summary>
    Public Sub FixSub()
        Dim ClientID() As fixSAD
        Dim R, Ln, RRn As Integer
        If gFixSad = False Then Exit Sub
        ShowWaitMessage("Please Wait Updating...", True, "")
        Ln = GetTotal("tclientdetails", 0, 0, True)
        ReDim ClientID(Ln)
        SelQuery("SELECT * FROM tclientdetails", 0, 0, True)
        R = 0
        While slsGetRow(0)
            ClientID(R).clientID = Val(InputGet("id", 0, False, 0))
            ' f_c4f58fb876629 is the AddressStreet column in GetFieldNameType's table.
            ClientID(R).sad = GetAddressKey(InputGet("f_c4f58fb876629", 1, False, 0))
            R = R + 1
        End While
        InputCloseSelect(0)
        R = 0
        While R <= Ln - 1
            gBulkEnter = True
            RRn = RRn + 1
            ' Progress percentage; for example row 50 of 200 gives 25.
            Dim RR As Integer = (R / Ln) * 100
            ShowWaitMessage("Please Wait Updating " & Str(Trim(RR)) & "%", True, "")
            Application.DoEvents()
            InputClear("tclientdetails")
            InputAdd(ClientID(R).sad, "sad", 1, False)
            InputUpdate(ClientID(R).clientID, False, 0)
            ' Flushes queued updates in batches of 100; the call after the loop sends the last
            ' partial batch, which would otherwise stay queued.
            If RRn >= 100 Then
                RunBulkQuery(0)
                RRn = 0
            End If
            R = R + 1
        End While
        RunBulkQuery(0)
        gBulkEnter = False
        gFixSad = False
        ShowWaitMessage("", False, "")
    End Sub
    ''' <summary>
    ''' Applies schema and data upgrades by comparing gVersionDatabase against fixed thresholds.
    ''' Each block is independent, and most additions are guarded by existence checks. Thresholds
    ''' are compared as decimal numbers, not dotted versions: a database at 2.19 runs the blocks for
    ''' below 2.2, 2.21, 2.23 and higher, but skips those for below 2.1503, 2.151 or 2.19. On Error
    ''' Resume Next lets a failing statement fall through to the next step rather than end the
    ''' upgrade.
    ''' </summary>
    Public Sub UpdateTables()

        On Error Resume Next
        ' Loads the stored version; if the trwd row cannot be selected, gVersionDatabase keeps
        ' whatever value it already held.
        If InputSelectID("trwd", 1, 0, 0) = True Then
            gVersionDatabase = InputGet("ver", 2, False, 0)
            InputCloseSelect(0)
        End If

        ' Columns are added with no declared type, like the typeless columns in the CREATE TABLE
        ' statements below.
        If ColumnNameExists("tcasenote", "access") = False Then
            ExeQuery("ALTER TABLE tcasenote ADD access", 0)
        End If

        If CheckTableExsists("tfiles", 0) Then
            If ColumnNameExists("tfiles", "access") = False Then
                ExeQuery("ALTER TABLE tfiles ADD access", 0)
            End If
        End If

        ' These four tables are created whenever they are missing, whatever the version.
        If CheckTableExsists("tis_open", 0) = False Then ExeQuery("Create Table If Not Exists tis_open (id INTEGER PRIMARY KEY,date NUMERIC,emp_id,service_id,client_id,session)", 0)
        If CheckTableExsists("tgroups", 0) = False Then ExeQuery("Create Table If Not Exists tgroups (id INTEGER PRIMARY KEY,date NUMERIC,group_name,client_list,unidentified_clients)", 0)
        If CheckTableExsists("tremap", 0) = False Then ExeQuery("Create Table If Not Exists tremap (id INTEGER PRIMARY KEY,date NUMERIC,activity_id,activity_name,remap_case,remap_session)", 0)
        If CheckTableExsists("tsynclog", 0) = False Then ExeQuery("Create Table If Not Exists tsynclog (id INTEGER PRIMARY KEY,date NUMERIC,sync_file_name)", 0)

        If gVersionDatabase < 2.1503 Then
            Dim s As String
            Dim i As Long
            If CheckTableExsists("tform", 0) Then
                ' Changes field 0 of one specific form from Decimal to Alphanumeric format by
                ' plain text replacement in its stored definition.
                SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt("cid_c73c1f113e77f", 2, False) & "'", 0, 0, True)
                If slsGetRow(0) Then
                    s = InputGet("data", 2, True, 0)
                    i = Val(InputGet("id", 0, False, 0))
                    InputCloseSelect(0)
                    s = Replace(s, "F0_Format=Decimal", "F0_Format=Alphanumeric")
                    InputClear("tform")
                    InputAdd(s, "data", 2, True)
                    InputUpdate(i, False, 0)
                End If
                InputCloseSelect(0)
            End If
        End If

        If gVersionDatabase < 2.1504 Then
            If ColumnNameExists("tform", "key") = False Then
                ExeQuery("ALTER TABLE tform ADD key", 0)
            End If
        End If


        ' Site-specific change, applied only when the installation id read from trwd matches one
        ' value; gRSID is also read by PostUpdateC and PatchLorlatix.
        If gVersionDatabase < 2.546 Then
            If InputSelectID("trwd", 1, 0, 0) = True Then
                gRSID = InputGet("idrs", 2, False, 0)
                InputCloseSelect(0)
            End If
            If Not IsNothing(gRSID) AndAlso gRSID = "GBONWBTC522776" Then
                ExeQuery("UPDATE toutlet SET dss_outlet_name='" & InputEncrypt("Harbourside Community Hub", 2, False) & "'", 0)
            End If

        End If

        ' Each form's idcode is used as a table name, and each such table gets a bool_op column if
        ' it lacks one. The ids are collected first, so the select is not being iterated while the
        ' ALTER statements run.
        If gVersionDatabase < 2.1506 Then
            SelQuery("SELECT * FROM tform", 0, 0, True)
            Dim Items As New List(Of String)
            While slsGetRow(0)
                Items.Add(InputGet("idcode", 2, False, 0))
            End While
            For i As Integer = 0 To Items.Count - 1
                If ColumnNameExists(Items(i), "bool_op") = False Then
                    ExeQuery("ALTER TABLE " & Items(i) & " ADD bool_op", 0)
                End If
            Next
            If InputSelectID("trwd", 1, 0, 0) = True Then
                gRSID = InputGet("idrs", 2, False, 0)
                InputCloseSelect(0)
            End If

        End If

        If gVersionDatabase < 2.151 Then
            ExeQuery("DELETE FROM toutlet WHERE name=''", 0)
            If ColumnNameExists("trwd", "cstrpt") = False Then
                ExeQuery("ALTER TABLE trwd ADD cstrpt", 0)
            End If

        End If


        If gVersionDatabase < 2.19 Then
            ExeQuery("DELETE FROM toutlet WHERE (name='' OR name= NULL) AND id<>'1'", 0)
        End If

        ' Removes outlet rows with no name, keeping the row with id 1, and creates tdlist if it is
        ' missing.
        If gVersionDatabase < 2.21 Then
            ExeQuery("DELETE FROM toutlet WHERE (name='' OR name IS NULL) AND id<>'1'", 0)
            If CheckTableExsists("tdlist", 0) = False Then ExeQuery("Create Table If Not Exists tdlist (id INTEGER PRIMARY KEY,list_id,list_item,color)", 0)
        End If

        If gVersionDatabase < 2.617 Then
            If ColumnNameExists("tdlist", "color") = False Then
                ExeQuery("ALTER TABLE tdlist ADD color", 0)
            End If
        End If
        ' Checked on every run regardless of version, as are data_source and participation_type
        ' below.
        If ColumnNameExists("trwd", "sync_datetime") = False Then
            ExeQuery("ALTER TABLE trwd ADD sync_datetime", 0)
        End If

        ' Reconciles the stored client-details form with the fixed slot table. For each of the 20
        ' slots whose column appears in the definition, its FN_FType value is replaced with the
        ' expected label when the two differ. For example, if f_c4f58dfd908c9 is field 9 with
        ' F9_FType=None, the text becomes F9_FType=Email. gFixSad is then set so that FixSub
        ' recomputes the address keys.
        If gVersionDatabase < 2.2 Then

            Dim ColumnName, ColumnType As String
            Dim Pos As Integer
            Dim nStr, nValue As String
            Dim idForm As Long
            ColumnName = ""
            ColumnType = ""
            If CheckTableExsists("tform", 0) Then
                SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt("tclientdetails", 2, False) & "'", 0, 0, True)
                If slsGetRow(0) Then
                    nStr = InputGet("data", 2, True, 0)
                    idForm = Val(InputGet("id", 0, False, 0))
                    InputCloseSelect(0)
                    For i As Integer = 0 To 19
                        GetFieldNameType(i, ColumnName, ColumnType)
                        Pos = FindIndexInForm(nStr, ColumnName)
                        If Pos > -1 Then
                            nValue = InputGetFromStringF(nStr, "F" & Trim(Str(Pos)) & "_FType")
                            If nValue <> ColumnType Then
                                nStr = Replace(nStr, "F" & Trim(Str(Pos)) & "_FType=" & nValue, "F" & Trim(Str(Pos)) & "_FType=" & ColumnType)
                            End If
                        End If
                    Next
                    InputClear("tform")
                    InputAdd(nStr, "data", 2, True)
                    InputUpdate(idForm, False, 0)

                End If
                InputCloseSelect(0)
                gFixSad = True
            End If
        End If

        ' Same pass as the bool_op block above, adding bool_op_b to every form table.
        If gVersionDatabase < 2.23 Then
            SelQuery("SELECT * FROM tform", 0, 0, True)
            Dim Items As New List(Of String)
            While slsGetRow(0)
                Items.Add(InputGet("idcode", 2, False, 0))
            End While
            For i As Integer = 0 To Items.Count - 1
                If ColumnNameExists(Items(i), "bool_op_b") = False Then
                    ExeQuery("ALTER TABLE " & Items(i) & " ADD bool_op_b", 0)
                End If
            Next
        End If

        If gVersionDatabase < 2.1513 Then DeleteDuplicatesRelated()

        If gVersionDatabase < 2.1517 Then
            If CheckTableExsists("tclientdetails", 0) = True Then
                ' Rows with no client type default to type 1, except the row with id 1.
                ExeQuery("UPDATE tclientdetails SET client_type='1' WHERE client_type is null AND id<>'1'", 0)
            End If
        End If
        If gVersionDatabase < 2.152 Then
            If ColumnNameExists("trwd", "excmenu") = False Then
                ExeQuery("ALTER TABLE trwd ADD excmenu", 0)
            End If
        End If
        If CheckTableExsists("tclientdetails", 0) Then
            If ColumnNameExists("tclientdetails", "data_source") = False Then
                ExeQuery("ALTER TABLE tclientdetails ADD data_source", 0)
            End If
        End If

        If ColumnNameExists("tgservice", "participation_type") = False Then
            ExeQuery("ALTER TABLE tgservice ADD participation_type", 0)
        End If
        If gVersionDatabase < 2.26 Then
            If ColumnNameExists("temployee", "mainbar") = False Then
                ExeQuery("ALTER TABLE temployee ADD mainbar", 0)
                ' Existing employees get mainbar 2 only when the column is newly added, so a rerun
                ' does not overwrite values set since.
                ExeQuery("UPDATE temployee SET mainbar='2'", 0)
            End If
            If ColumnNameExists("temployee", "groupstart") = False Then
                ExeQuery("ALTER TABLE temployee ADD groupstart", 0)
            End If
            If ColumnNameExists("trwd", "rem_font") = False Then
                ExeQuery("ALTER TABLE trwd ADD rem_font", 0)
            End If
            If ColumnNameExists("tlink_client", "first") = False Then
                ExeQuery("ALTER TABLE tlink_client ADD first", 0)
            End If
            If ColumnNameExists("tlink_client", "last") = False Then
                ExeQuery("ALTER TABLE tlink_client ADD last", 0)
            End If
            If ColumnNameExists("tlink_client", "dob") = False Then
                ExeQuery("ALTER TABLE tlink_client ADD dob", 0)
            End If

        End If

        If gVersionDatabase < 2.47 Then
            If CheckTableExsists("toutletactivity", 0) Then
                If ColumnNameExists("toutletactivity", "prefix") = False Then
                    ExeQuery("ALTER TABLE toutletactivity ADD prefix", 0)
                End If
            End If

        End If

        ' These set flags only; the work itself happens in a later pass.
        If gVersionDatabase < 2.764 Then
            DoPostUpdateG = True
        End If

        If gVersionDatabase < 2.624 Then
            DoPostUpdateF = True
        End If
        If gVersionDatabase < 2.42 Then
            DSSMajorUpdate()
        End If

        If gVersionDatabase < 2.446 Then
            UpdateReferralRecords()
        End If
        If gVersionDatabase < 2.506 Then
            ExeQuery("DELETE FROM toutlet WHERE name='" & InputEncrypt("", 2, False) & "' OR name IS NULL", 0)
            DoPostUpdateA = True
        End If
        If gVersionDatabase < 2.539 Then
            ' Dropping tfiles makes CheckNewFileSystem find it missing and offer to rebuild it.
            ExeQuery("Drop Table If Exists tfiles", 0)
        End If
        If gVersionDatabase < 2.565 Then
            DoPostUpdateB = True
        End If
        If gVersionDatabase < 2.572 Then
            If ColumnNameExists("tform", "group_clients") = False Then
                ExeQuery("ALTER TABLE tform ADD group_clients", 0)
            End If
            If ColumnNameExists("tgservice", "group_clients") = False Then
                ExeQuery("ALTER TABLE tgservice ADD group_clients", 0)
            End If
        End If
        If gVersionDatabase < 2.624 Then
            If ColumnNameExists("tgservice", "group_name") = False Then
                ExeQuery("ALTER TABLE tgservice ADD group_name", 0)
            End If
        End If
        ' PostUpdateC reads DoPostUpdateE to decide whether to run PatchLorlatix.
        If gVersionDatabase < 2.618 Then DoPostUpdateE = True
        If gVersionDatabase < 2.62 Then
            If ColumnNameExists("toutlet", "dss_outlet_name2") = False Then
                ExeQuery("ALTER TABLE toutlet ADD dss_outlet_name2", 0)
            End If
        End If
        ' Set unconditionally once every upgrade step has run.
        gSyncLoopOff = True

    End Sub
    ''' <summary>
    ''' Decides whether gNewFileSyetm is on. Web mode turns it on and makes sure a files folder
    ''' exists under the local database path. When tfiles is missing and the app is in local mode or
    ''' the server is newer than 2.17, the user is asked to confirm a long migration.
    ''' CopyTfilesToCurrentDatabase runs only if ExtractTFiles reports success. If tfiles then
    ''' exists, the flag follows the same local-or-server test, which overrides the web-mode value.
    ''' </summary>
    Public Sub CheckNewFileSystem()
        gNewFileSyetm = False
        If gWebMode = 1 Then
            gNewFileSyetm = True
            If System.IO.Directory.Exists(gLocalDatabasePath & "\files") = False Then
                System.IO.Directory.CreateDirectory(gLocalDatabasePath & "\files")
            End If
        End If

        If CheckTableExsists("tfiles", 0) = False Then
            If gLocalMode = True Or gVersionServer > 2.17 Then
                If MsgBox("The following update requires everyone else to exit from CSM Flex. This process may take 15 to 20 minutes, please do not interrupt the process. Do you wish to continue?", vbYesNo) = vbYes Then
                    If ExtractTFiles() = True Then CopyTfilesToCurrentDatabase()
                End If
            End If
        End If
        If CheckTableExsists("tfiles", 0) Then
            If gVersionServer > 2.17 Or gLocalMode Then
                gNewFileSyetm = True
            Else
                gNewFileSyetm = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs follow-up steps keyed on the installation id in gRSID and on the DoPostUpdateC and
    ''' DoPostUpdateE flags. The first block runs on every call for its site, but it guards both the
    ''' form import and the column add with existence checks, so repeat calls change nothing.
    ''' </summary>
    Public Sub PostUpdateC()
        If gRSID = "SGMXSJTL781287" Then
            If CheckTableExsists("cid_1686a4a3e6cb74", 0) = False Then
                mdlImportExport.ImportForm("cid_1686a4a3e6cb74", "", "", False)
            End If
            If ColumnNameExists("tclientdetails", "f_16bc005a664ef1") = False Then
                ExeQuery("ALTER TABLE tclientdetails ADD f_16bc005a664ef1", 0)
            End If

        End If
        If DoPostUpdateC Then
            If Not IsNothing(gRSID) AndAlso gRSID = "GBONWBTC522776" Then
                ExeQuery("UPDATE toutlet SET dss_outlet_name='" & InputEncrypt("Harbourside Community Hub", 2, False) & "'", 0)
            End If
        End If
        If DoPostUpdateC Then
            ' Renames one service description for one site, limited to rows linked to outlet
            ' activity 1; both the new and the matched text pass through InputEncrypt with mode 1.
            If Not IsNothing(gRSID) AndAlso gRSID = "BTNIZIWN957159" Then
                ExeQuery("UPDATE tgservice SET description='" & InputEncrypt("Children And Parent Support Services", 1, False) & "' WHERE description='" & InputEncrypt("Fees Charged", 1, False) & "' AND dss_outlet_activity='1'", 0)
            End If
        End If

        If DoPostUpdateE Then
            PatchLorlatix()
        End If

    End Sub
    ''' <summary>
    ''' For one installation, appends a drop-down field to a service form definition unless a field
    ''' with that name is already present. It then reorders the text and saves it back to tform.
    ''' </summary>
    Public Sub PatchLorlatix()
        If Not IsNothing(gRSID) AndAlso gRSID = "MGYDSVVE724698" Then
            Dim Data As String
            Dim idformlorlatix As Long
            Dim idLast As Integer
            Data = GetServiceForm(idformlorlatix, "cid_11a5ee8c0d9ff7")
            ' The new field takes index idLast and the stored field count grows by one: when
            ' getFieldCount returns 12, the block is written with F12_ keys and glbField_Count
            ' becomes 13. The raised count is saved only if the field is actually appended, since
            ' the save sits inside the check below.
            idLast = getFieldCount(Data)
            Data = Data.Replace("glbField_Count=" & idLast.ToString, "glbField_Count=" & (idLast + 1).ToString)

            If Data.IndexOf("f_1558f103344c47") = -1 Then
                Dim c47search As String
                c47search = "F7_FType=None" & vbCrLf
                c47search &= "F7_LabelName=Activities for social Connectedness and Participation" & vbCrLf
                c47search &= "F7_FieldName=f_1558f103344c47" & vbCrLf
                c47search &= "F7_FieldType=Drop Down Menu" & vbCrLf
                c47search &= "F7_FieldDelete=0" & vbCrLf
                c47search &= "F7_RightSide=False" & vbCrLf
                c47search &= "F7_DefaultFieldValue=" & vbCrLf
                c47search &= "F7_Format=Alphanumeric" & vbCrLf
                c47search &= "F7_Order=f_c55cd223c3406_+1" & vbCrLf
                c47search &= "F7_Summary=False" & vbCrLf
                c47search &= "F7_Mandatory=False" & vbCrLf
                c47search &= "F7_Multiline=False" & vbCrLf
                c47search &= "F7_MultilineSize=160" & vbCrLf
                c47search &= "F7_Protect=False" & vbCrLf
                c47search &= "F7_Unique=False" & vbCrLf
                c47search &= "F7_Search=False" & vbCrLf
                c47search &= "F7_FixedList=False" & vbCrLf
                c47search &= "F7_DefaultValue=False" & vbCrLf
                c47search &= "F7_Official=0" & vbCrLf
                c47search &= "F7_Default=False" & vbCrLf
                c47search &= "F7_ListOnly=False" & vbCrLf
                c47search &= "F7_ClientFilter=[1]" & vbCrLf
                c47search &= "F7_DL_Count=3" & vbCrLf
                c47search &= "F7_DL_0=ProgrammeA" & vbCrLf
                c47search &= "F7_DL_1=ProgrammeB" & vbCrLf
                c47search &= "F7_DL_2=ProgrammeC" & vbCrLf
                ' Visibility is keyed to field f_c55cd223c3406 holding this label text; the Order
                ' entry above references the same field.
                c47search &= "F7_VisibleIf=f_c55cd223c3406|Activities for social Connectedness and Participation" & vbCrLf
                c47search &= "F7_OnChangeUpdateForm=" & vbCrLf
                ' The template is written with F7 and renumbered in one pass, which relies on F7
                ' appearing in the block only as the key prefix.
                c47search = c47search.Replace("F7", "F" & idLast.ToString)
                Data &= c47search
                Data = ReOrderForm(Data)
                ' An id of -1 after GetServiceForm skips the save.
                If idformlorlatix <> -1 Then
                    InputClear("tform")
                    InputAdd(Data, "data", 2, True)
                    InputUpdate(idformlorlatix, False, 0)

                End If
            End If
        End If

    End Sub

End Module
