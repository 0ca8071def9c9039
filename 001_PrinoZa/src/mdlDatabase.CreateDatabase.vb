' Maintenance routines for a client-records database. They build the schema and the trwd record,
' move one client's data onto another id, purge records and clients older than a cutoff date with
' a balance carry-forward, and export or migrate stored files. Statements are built as SQL strings
' and run through ExeQuery, ExeQueryT or SelQuery; rows are read one at a time with slsGetRow and
' fields fetched with InputGet, while writes are staged with InputClear, InputAdd and InputUpdate.
' The form table list in gFormList is loaded lazily by both ChangeClientIDServiceT and
' DeleteAllRecords and then reused. CheckRegistry compares trwd fields against the chk snapshot
' written by UpdateRegistryCheck, and the date routines pair up: CheckClientIDLastRecordDate tests
' for rows on or after a date, while DeleteAllRecords and CorrectAdjustments act on rows before
' it.
Partial Module mdlDatabase

    ''' <summary>
    ''' Copies the source client's encrypted detail columns onto the target id, then re-points child
    ''' rows (case notes, files, services, calendar items and each form table) from nClientID to
    ''' nChangeClientID. With On Error Resume Next a failing statement is skipped and the later
    ''' updates still run. The source client row itself is not deleted here.
    ''' </summary>
    Public Sub ChangeClientIDServiceT(ByVal nClientID As Long, ByVal nChangeClientID As Long)
        On Error Resume Next
        SelQuery("SELECT * FROM tclientdetails WHERE id='" + JStrL(nClientID) + "'", 0, 0, True)
        Dim lastname As String = ""
        Dim firstname As String = ""
        Dim color As String = ""
        Dim generic As String = ""
        Dim dss_tfn_number As String = ""
        Dim dss_customer As String = ""
        Dim clientphonenumber As String = ""
        ' If the query returns more than one row, the loop keeps the values of the last one; if it
        ' returns none, every variable stays empty and no detail column is written below.
        While slsGetRow(0)
            lastname = InputGet("f_c4f58fb876629", 1, False, 0)
            firstname = InputGet("f_c4f590e37f1e9", 1, False, 0)
            color = InputGet("f_c4f591195a3a9", 1, False, 0)
            generic = InputGet("f_c4f591d3057a9", 1, False, 0)
            dss_tfn_number = InputGet("f_c4f58cde6eb09", 1, False, 0)
            dss_customer = InputGet("f_c4f58d20c9049", 1, False, 0)
            clientphonenumber = InputGet("f_c4f58dfd908c9", 1, False, 0)
        End While
        ' Each column is written only when the source value is non-empty, so a blank source field
        ' never overwrites the target's value; the value is re-encrypted with the same mode 1 it
        ' was read with.
        If lastname.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f58fb876629='" + InputEncrypt(lastname, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If firstname.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f590e37f1e9='" + InputEncrypt(firstname, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If color.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f591195a3a9='" + InputEncrypt(color, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If generic.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f591d3057a9='" + InputEncrypt(generic, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If dss_tfn_number.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f58cde6eb09='" + InputEncrypt(dss_tfn_number, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If dss_customer.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f58d20c9049='" + InputEncrypt(dss_customer, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        If clientphonenumber.Length > 0 Then
            ExeQueryT("UPDATE tclientdetails SET f_c4f58dfd908c9='" + InputEncrypt(clientphonenumber, 1, False) + "' WHERE id='" + JStrL(nChangeClientID) + "'", 0, True)
        End If
        ' Child rows are moved by matching the old id, so on a second call these updates find
        ' nothing left under nClientID.
        ExeQueryT("UPDATE tcasenote SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 0, True)

        Dim group_id As Long
        group_id = frmRelatedClients.GetLinkGroup(nClientID, group_id)

        ' Where tfiles is updated depends on gNewFileSyetm: when False the update goes to target
        ' 1, and only after CheckTableExsists finds the table there; when True it goes to target 0
        ' like the other tables.
        If gNewFileSyetm = False Then
            Dim bTfileExsist As Boolean = CheckTableExsists("tfiles", 1)
            If bTfileExsist = True Then
                ExeQueryT("UPDATE tfiles SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 1, True)
            End If
        Else
            ExeQueryT("UPDATE tfiles SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 0, True)
        End If
        ExeQueryT("UPDATE tgservice SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 0, True)
        ExeQueryT("UPDATE tcalitem  SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 0, True)

        ' gFormList is filled from tform rows whose type equals the encrypted "2" and is kept for
        ' later calls; DeleteAllRecords shares this cache. If the query finds no rows the list
        ' stays empty and is queried again on the next call.
        If gFormList.Count = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
            While slsGetRow(0)
                gFormList.Add(InputGet("idcode", 2, False, 0))
            End While
        End If
        ' Each idcode is used directly as a table name, and the UPDATE needs that table to have a
        ' client_id column; under On Error Resume Next a table without one is simply skipped.
        For i = 0 To gFormList.Count - 1
            ExeQueryT("UPDATE " + gFormList(i) + " SET client_id='" + JStrL(nChangeClientID) + "' WHERE client_id='" + JStrL(nClientID) + "'", 0, True)
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the client has no case note, service or calendar row dated on or
    ''' after strDate; the first table with a match returns False without counting the rest. The
    ''' &gt;= test is the complement of the &lt; used by DeleteAllRecords, so True means all such
    ''' rows fall in the range that routine removes. No return type is declared, so the Boolean
    ''' comes back as an Object.
    ''' </summary>
    Public Function CheckClientIDLastRecordDate(ByVal nClientID As Long, ByVal strDate As String)
        On Error Resume Next

        Dim strNoteID As String = JStrL(nClientID)
        ' Single quotes are doubled so the date text stays inside its SQL literal, e.g. a'b
        ' becomes a''b.
        Dim strSqlDate As String = Replace(strDate, "'", "''")

        ' GetTotal receives the table name followed by its WHERE clause as one string.
        Dim total As Long = GetTotal("tcasenote WHERE date>='" + strSqlDate + "' AND client_id='" + strNoteID + "'", 0, 0, True)
        If total > 0 Then
            Return False
        End If
        total = GetTotal("tgservice WHERE date>='" + strSqlDate + "' AND client_id='" + strNoteID + "'", 0, 0, True)
        If total > 0 Then
            Return False
        End If
        total = GetTotal("tcalitem WHERE date>='" + strSqlDate + "' AND client_id='" + strNoteID + "'", 0, 0, True)
        If total > 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Deletes every client except id 1 that CheckClientIDLastRecordDate reports as having no
    ''' activity on or after strDate; clients with any later note, service or calendar item are
    ''' kept. All ids are read into clientIDList first, so the id query has been read to its end
    ''' before the per-client counts and DeletePerson calls run their own statements.
    ''' </summary>
    Public Sub DeleteAllClients(ByVal strDate As String)
        On Error Resume Next

        ShowWaitMessage("Please Wait, Processing Records...", True, "")
        Dim clientIDList As New List(Of Long)

        SelQuery("SELECT id FROM tclientdetails WHERE id<>'1'", 0, 0, True)
        Dim strNoteID As String
        While slsGetRow(0)
            strNoteID = InputGet("id", 0, False, 0)
            ' Val turns the id text into a number; text that does not start with digits gives 0.
            clientIDList.Add(Val(strNoteID))
        End While

        For i = 0 To clientIDList.Count - 1
            If CheckClientIDLastRecordDate(clientIDList.Item(i), strDate) Then
                DeletePerson(clientIDList.Item(i))
            End If
        Next
        ' Under On Error Resume Next execution always reaches this line, so the wait message is
        ' closed even if a deletion failed.
        ShowWaitMessage("", False, "")

        Return
    End Sub
    ''' <summary>
    ''' Removes every case note, service, calendar item, file row and form row dated strictly before
    ''' strDate; rows on or after it stay. Client rows are left in place; DeleteAllClients removes
    ''' those using the complementary &gt;= test.
    ''' </summary>
    Public Sub DeleteAllRecords(ByVal strDate As String)
        On Error Resume Next

        ShowWaitMessage("Please Wait, Processing Records...", True, "")
        Dim strSqlDate As String = Replace(strDate, "'", "''")

        'delete tcasenote
        ExeQuery("DELETE FROM tcasenote WHERE date<'" + strSqlDate + "'", 0)

        'delete tgservice
        ExeQuery("DELETE FROM tgservice WHERE date<'" + strSqlDate + "'", 0)

        'delete tcalitem
        ExeQuery("DELETE FROM tcalitem WHERE date<'" + strSqlDate + "'", 0)

        'delete tfiles
        If gNewFileSyetm = True Then
            ExeQuery("DELETE FROM tfiles WHERE date<'" + strSqlDate + "'", 0)
        Else
            Dim bTfileExsist As Boolean = CheckTableExsists("tfiles", 1)
            If bTfileExsist = True Then
                ExeQuery("DELETE FROM tfiles WHERE date<'" + strSqlDate + "'", 1)
            End If
        End If

        If gFormList.Count = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
            While slsGetRow(0)
                gFormList.Add(InputGet("idcode", 2, False, 0))
            End While
        End If
        ' Form tables are cleared with the same cutoff, using the gFormList cache loaded above or
        ' by an earlier call.
        For i = 0 To gFormList.Count - 1
            ExeQuery("DELETE FROM " + gFormList(i) + " WHERE date<'" + strSqlDate + "'", 0)
        Next
        ShowWaitMessage("", False, "")
        Return
    End Sub

    ''' <summary>
    ''' Carries each resource's totals from before strDate forward as one tadjustments row dated
    ''' strDate, then deletes the older adjustment rows, so the pre-cutoff balance survives as a
    ''' single opening entry. Every resource's balance is taken and recorded before the delete runs.
    ''' </summary>
    Public Sub CorrectAdjustments(ByVal strDate As String)
        On Error Resume Next
        Dim qtyin As Double, qtyout As Double, debit As Double, credit As Double
        Dim strFromD As String = ""
        Dim strSqlDate As String = Replace(strDate, "'", "''")

        Dim resourceList As New List(Of String)

        ' Resource names are collected first; the loop below then issues its own queries for each
        ' resource.
        SelQuery("SELECT * FROM tresources", 0, 0, True)
        While slsGetRow(0)
            resourceList.Add(InputGet("resourcename", 1, False, 0))
        End While

        For i = 0 To resourceList.Count - 1
            Dim strResource As String = resourceList(i)
            Dim strKeyWhere As String = ""
            ' strFromD limits GetBalanceResource to rows dated before strDate; strKeyWhere is
            ' empty and bFromGS is False for every resource.
            strFromD = " AND date<'" + strSqlDate + "'"
            Dim bFromGS As Boolean = False

            GetBalanceResource(strResource, qtyin, qtyout, debit, credit, strKeyWhere, strFromD, bFromGS, "")

            ' A resource gets a row unless all four totals are zero; e.g. qtyin 5, qtyout 5, debit
            ' 0, credit 0 still gets a row because qtyin is nonzero.
            If qtyin <> 0 Or qtyout <> 0 Or debit <> 0 Or credit <> 0 Then
                InputClear("tadjustments")
                InputAdd(JStrD(qtyin), "qtyin", 0, False)
                InputAdd(JStrD(qtyout), "qtyout", 0, False)
                InputAdd(JStrD(credit), "credit", 0, False)
                InputAdd(JStrD(debit), "debit", 0, False)
                ' The row is dated strDate 00:00:00 rather than before it, so the DELETE of rows
                ' with date < strDate below leaves it in place.
                InputAdd(strDate + " 00:00:00", "date", 0, False)
                InputAdd(DateTimeNow(), "mod_date", 0, False)
                InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
                InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                ' resource and description use mode 1, the mode resourcename was read with; the
                ' numeric fields use mode 0.
                InputAdd(resourceList(i), "resource", 1, False)
                InputAdd("[Reconciliation]", "description", 1, False)
                InputAdd("", "invnumber", 1, False)
                InputUpdate(0L, False, 0)
            End If
        Next

        ' This runs only after the loop, so the old rows are still present while each resource's
        ' balance is taken.
        ExeQuery("DELETE FROM tadjustments WHERE date<'" + strSqlDate + "'", 0)

        Return
    End Sub

    ''' <summary>
    ''' Returns False when trwd's idrs, or dtlk unless gOverideDateCheck is set, no longer matches
    ''' the copy stored in chk by UpdateRegistryCheck; either mismatch alone is enough. It returns
    ''' True without comparing when g2ndKey is empty or idrs is "0".
    ''' </summary>
    Public Function CheckRegistry()
        On Error Resume Next
        Dim bRet As Boolean = True
        If Len(g2ndKey) > 0 Then
            InputSelectID("trwd", 1, 0, 0)
            Dim idrs As String = InputGet("idrs", 2, False, 0)
            If idrs <> "0" Then
                Dim chk As String = InputGet("chk", 1, False, 0)
                ' chk is the name=value;; string built by UpdateRegistryCheck, read back here by
                ' key.
                If idrs <> InputGetFromString(chk, "idrs") Then
                    bRet = False
                End If
                If gOverideDateCheck = False Then
                    If InputGet("dtlk", 2, False, 0) <> InputGetFromString(chk, "dtlk") Then
                        bRet = False
                    End If
                End If
                ' The selection is closed on both return paths.
                InputCloseSelect(0)
                Return bRet
            End If
        End If
        InputCloseSelect(0)
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds trwd's chk field as a snapshot of idrs, dtlk, dem, feat, mxu and eus in
    ''' name=value;; form, e.g. starting idrs=5;;, which CheckRegistry later reads back.
    ''' </summary>
    Public Sub UpdateRegistryCheck()
        On Error Resume Next
        If Len(g2ndKey) > 0 Then
            If InputSelectID("trwd", 1, 0, 0) = True Then
                Dim chk As String = ""
                Dim idrs As String = InputGet("idrs", 2, False, 0)
                chk = chk + "idrs=" + idrs + ";;"
                chk = chk + "dtlk=" + InputGet("dtlk", 2, False, 0) + ";;"
                chk = chk + "dem=" + InputGet("dem", 2, False, 0) + ";;"
                chk = chk + "feat=" + InputGet("feat", 2, False, 0) + ";;"
                chk = chk + "mxu=" + InputGet("mxu", 2, False, 0) + ";;"
                chk = chk + "eus=" + InputGet("eus", 2, False, 0) + ";;"
                ' The read selection is closed before InputClear begins staging the write to the
                ' same table.
                InputCloseSelect(0)
                InputClear("trwd")
                InputAdd(chk, "chk", 1, False)
                ' Nothing is written while idrs is "0", so the call from CreateDatabase, which has
                ' just stored idrs "0", leaves chk as it was; this matches CheckRegistry skipping
                ' its comparison for that value.
                If idrs <> "0" Then
                    InputUpdate(1L, False, 0)
                End If
            End If
        End If
        InputCloseSelect(0)
        Return
    End Sub
    ''' <summary>
    ''' Creates every table with Create Table If Not Exists, so a re-run keeps existing tables and
    ''' data, and writes trwd id 1. It returns False only when the clock is before the fixed
    ''' reference date; later failures are skipped by On Error Resume Next and True is still
    ''' returned. The tfiles layout here has an access column and no data column, the reverse of the
    ''' one CopyTfilesToCurrentDatabase builds.
    ''' </summary>
    Public Function CreateDatabase()

        On Error Resume Next
        ' DateDiff is negative when the current date precedes the parsed date, and in that case
        ' nothing is created.
        If DateDiff(DateInterval.Day, Date.Parse("2014-06-01"), System.DateTime.Now) < 0 Then
            MsgBox("Please correct the system date.")
            Return False
        End If
        'Core Objects
        ExeQuery("Create Table If Not Exists temployee (" +
                 "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                 "date NUMERIC," +
                 "mod_date NUMERIC," +
                 "title," +
                 "firstname," +
                 "displayname," +
                 "lastname," +
                 "username," +
                 "pass_word," +
                 "accesslevel," +
                 "nx," +
                 "active," +
                 "position," +
                 "email," +
                 "phone," +
                 "mobile," +
                 "access," +
                 "session," +
                 "mainbar," +
                 "groupstart" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists torganisation (" +
                 "id INTEGER PRIMARY KEY," +
                 "mod_date NUMERIC," +
                 "organisation_name," +
                 "street_address," +
                 "suburb," +
                 "state," +
                 "postcode," +
                 "country," +
                 "email," +
                 "phone_number," +
                 "fax_number," +
                 "website," +
                 "language," +
                 "org_type" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists trwd (" +
                 "id INTEGER PRIMARY KEY," +
                 "mod_date NUMERIC," +
                 "ver," +
                 "idrs," +
                 "dts," +
                 "dtns," +
                 "dtne," +
                 "dtlk," +
                 "wmsg," +
                 "lkmsg," +
                 "dtint," +
                 "dtscmp," +
                 "feat," +
                 "dem," +
                 "mxu," +
                 "vername," +
                 "chk," +
                 "cmsg," +
                 "mon," +
                 "back," +
                 "backp," +
                 "backv," +
                 "stg," +
                 "eus," +
                 "import," +
                 "cstrpt," +
                 "excmenu," +
                 "rem_font," +
                 "sync_datetime" +
                 ")", 0)

        ' trwd is created just above, so the row staged here can be written when InputUpdate runs
        ' below.
        InputClear("trwd")
        InputAdd(DateNow(), "dts", 2, False)
        InputAdd(DateTimeNow(), "mod_date", 0, False)


        ' dtns is set 23 days after today and dtne and dtlk 30 days after, all as yyyy-MM-dd; wmsg
        ' shows the 30-day date in the short date format.
        Dim nPlus As Date = System.DateTime.Now
        Dim nEnd As Date = System.DateTime.Now
        nPlus = nPlus.AddDays(23)
        nEnd = nEnd.AddDays(30)
        InputAdd("0", "idrs", 2, False)
        InputAdd("0000-00-00", "dtint", 2, False)
        InputAdd("0000-00-00", "dtscmp", 2, False)
        InputAdd(Trim(Str(2.7692)), "ver", 2, False)
        InputAdd(Format(nPlus, "yyyy-MM-dd"), "dtns", 2, False)
        InputAdd(Format(nEnd, "yyyy-MM-dd"), "dtne", 2, False)
        InputAdd(Format(nEnd, "yyyy-MM-dd"), "dtlk", 2, False)

        InputAdd("Please register this software by " + Format(nEnd, "d"), "wmsg", 2, False)
        InputAdd("Please register to continue using this software", "lkmsg", 2, False)
        InputAdd("5", "mxu", 2, False)
        InputAdd("0", "eus", 2, False)
        InputAdd("", "cmsg", 2, False)
        ' stg holds settings as name=value;; pairs, each followed by CRLF, using the same ;;
        ' separator as chk.
        Dim settings As String = ""
        settings += "AutoLogOut=10;;" + vbCrLf
        settings += "DefaultShareService=1;;" + vbCrLf
        settings += "CheckMessage=0;;" + vbCrLf
        settings += "RegisterLog=0;;" + vbCrLf
        InputAdd(settings, "stg", 2, True)
        ' The staged trwd values are written against id "1", the same id UpdateRegistryCheck
        ' updates.
        InputUpdate("1", True, 0)

        ' Runs right after the write; since idrs was just set to "0", it does not change chk.
        UpdateRegistryCheck()

        ExeQuery("Create Table If Not Exists tform (" +
                 "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                 "date NUMERIC," +
                 "mod_date NUMERIC," +
                 "emp_id INTEGER," +
                 "outlet_id INTEGER," +
                 "oversion," +
                 "version," +
                 "idcode," +
                 "type," +
                 "data," +
                 "formname," +
                 "client," +
                 "generic," +
                 "inqty," +
                 "outqty," +
                 "debit," +
                 "credit," +
                 "resource," +
                 "invnumber," +
                 "official," +
                 "modified," +
                 "read," +
                 "write," +
                 "cfields," +
                 "employee," +
                 "organization," +
                 "search," +
                 "key," +
                 "group_clients" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tcasenote (" +
                                       "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                                       "date NUMERIC," +
                                       "mod_date NUMERIC," +
                                       "emp_id INTEGER," +
                                       "outlet_id INTEGER," +
                                       "client_id INTEGER," +
                                       "title," +
                                       "note," +
                                       "readonly," +
                                       "shared_id," +
                                       "access" +
                                       ")", 0)

        ExeQuery("Create Table If Not Exists tal (" +
                 "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                 "date NUMERIC," +
                 "mod_date NUMERIC," +
                 "emp_id INTEGER," +
                 "outlet_id INTEGER," +
                 "id_code," +
                 "name," +
                 "active," +
                 "al_data," +
                 "als_data" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tlink_client (" +
                                       "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                                       "mod_date NUMERIC," +
                                       "group_id INTEGER," +
                                       "outlet_id INTEGER," +
                                       "client_id INTEGER," +
                                       "description," +
                                       "link_type," +
                                       "add_count," +
                                       "total_dep," +
                                       "first," +
                                       "last," +
                                       "dob" +
                                       ")", 0)

        ExeQuery("Create Table If Not Exists trecent_client (" +
                                       "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                                       "mod_date NUMERIC," +
                                       "emp_id INTEGER," +
                                       "outlet_id INTEGER," +
                                       "client_id INTEGER" +
                                       ")", 0)

        ExeQuery("Create Table If Not Exists treport (" +
                 "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                 "date NUMERIC," +
                 "mod_date NUMERIC," +
                 "emp_id INTEGER," +
                 "outlet_id INTEGER," +
                 "oversion," +
                 "version," +
                 "form_idcode," +
                 "idcode," +
                 "type," +
                 "data," +
                 "reportdata," +
                 "reportname" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tgservice (" +
                                       "id INTEGER PRIMARY KEY," +
                                       "date NUMERIC," +
                                       "mod_date NUMERIC," +
                                       "emp_id INTEGER," +
                                       "outlet_id INTEGER," +
                                       "client_id INTEGER," +
                                       "form_idcode," +
                                       "description," +
                                       "inqty," +
                                       "outqty," +
                                       "debit," +
                                       "credit," +
                                       "shared_id," +
                                       "res_info," +
                                       "num_u_clients," +
                                       "dss_outlet_activity," +
                                       "reasons_for_assistance," +
                                       "ref_source," +
                                       "group_clients," +
                                       "group_name," +
                                       "participation_type" +
                                       ")", 0)

        ExeQuery("Create Table If Not Exists tadjustments (" +
                                       "id INTEGER PRIMARY KEY," +
                                       "date NUMERIC," +
                                       "mod_date NUMERIC," +
                                       "emp_id INTEGER," +
                                       "outlet_id INTEGER," +
                                       "resource," +
                                       "description," +
                                       "invnumber," +
                                       "qtyin," +
                                       "qtyout," +
                                       "credit," +
                                       "debit" +
                                       ")", 0)

        ExeQuery("Create Table If Not Exists tcalitem (" +
                 "id INTEGER PRIMARY KEY AUTOINCREMENT," +
                 "date NUMERIC," +
                 "mod_date NUMERIC," +
                 "emp_id INTEGER," +
                 "outlet_id INTEGER, " +
                 "starttime, " +
                 "endtime," +
                 "subject,text, " +
                 "type, " +
                 "color, " +
                 "user_id, " +
                 "group_id, " +
                 "location_id, " +
                 "client_id, " +
                 "read,changed," +
                 "shared_id," +
                 "list_id," +
                 "user_share," +
                 "rep," +
                 "rem" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tcalendar (" +
                 "id INTEGER PRIMARY KEY," +
                 "emp_id," +
                 "outlet_id," +
                 "name," +
                 "description," +
                 "color," +
                 "type," +
                 "scale," +
                 "view," +
                 "permread," +
                 "permwrite" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists toutlet (" +
        "id INTEGER PRIMARY KEY," +
        "name," +
        "used," +
        "dss_outlet_name," +
        "dss_outlet_name2" +
        ")", 0)

        ExeQuery("Create Table If Not Exists tfilter (" +
                 "id INTEGER PRIMARY KEY," +
                 "emp_id," +
                 "name," +
                 "outlet," +
                 "fresource," +
                 "fservice," +
                 "fuser," +
                 "fdate" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tfiles (" +
       "id INTEGER PRIMARY KEY," +
       "date NUMERIC," +
       "mod_date NUMERIC," +
       "emp_id," +
       "name," +
       "size," +
       "type," +
       "client_id," +
       "shared_id," +
                 "access" +
       ")", 0)

        ExeQuery("Create Table If Not Exists tis_open (" +
                 "id INTEGER PRIMARY KEY," +
                 "date NUMERIC," +
                 "emp_id," +
                 "service_id," +
                 "client_id," +
                 "session" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tdlist (" +
                 "id INTEGER PRIMARY KEY," +
                 "list_id," +
                 "list_item," +
                 "color" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tgroups (" +
                 "id INTEGER PRIMARY KEY," +
                 "date NUMERIC," +
                 "group_name," +
                 "client_list," +
                 "unidentified_clients" +
                 ")", 0)

        ExeQuery("Create Table If Not Exists tremap (" +
                 "id INTEGER PRIMARY KEY," +
                 "date NUMERIC," +
                 "activity_id," +
                 "activity_name," +
                 "remap_case," +
                 "remap_session" +
                 ")", 0)

        ' Access levels are loaded and the defaults created only after every table exists.
        LoadAccessLevelList()
        frmAccessLevels.CreateDefaultAccessLevels()

        Return True
    End Function
    ''' <summary>
    ''' Writes each tfiles row's stored data out as a file named clientid_name, e.g. client 42 with
    ''' name report.pdf gives 42_report.pdf. In local mode the file goes into the files folder under
    ''' gLocalDatabasePath and is copied into files_backup. Otherwise it passes through one temp
    ''' file that PutFile sends on and that is then deleted.
    ''' </summary>
    Public Function ExtractTFiles()
        ShowWaitMessage("Please wait... Extracting Files", True, "")
        If gLocalMode = True Then
            If IO.Directory.Exists(gLocalDatabasePath + "\files_backup") = False Then
                IO.Directory.CreateDirectory(gLocalDatabasePath + "\files_backup")
            End If
            If IO.Directory.Exists(gLocalDatabasePath + "\files") = False Then
                IO.Directory.CreateDirectory(gLocalDatabasePath + "\files")
            End If
        End If

        SelQuery("SELECT * FROM tfiles", 0, 1, True)
        While slsGetRow(0)
            Dim strFileName As String = JStrL(CLng(InputGet("client_id", 0, False, 0))) + "_"
            strFileName = strFileName + InputGet("name", 1, False, 0)
            Dim strFilePath = ""
            If gLocalMode = True Then
                strFilePath = gLocalDatabasePath + "\files\" + strFileName
                ' A name containing .. or an absolute path could resolve outside either folder;
                ' such rows are skipped rather than written.
                If Not IsPathInFolder(gLocalDatabasePath + "\files", strFilePath) Or
                   Not IsPathInFolder(gLocalDatabasePath + "\files_backup", gLocalDatabasePath + "\files_backup\" + strFileName) Then
                    Continue While
                End If
            Else
                ' Every row reuses this single temp path, which is why it is deleted after each
                ' PutFile.
                strFilePath = System.IO.Path.GetTempPath() + "csm_temp_"
            End If

            ' The [FILEPATH] prefix with |data asks for the data column to be written to
            ' strFilePath; both branches below then use the file at that path.
            InputGetI("[FILEPATH]" + strFilePath + "|data", 1, True, 0)
            If gLocalMode = False Then
                PutFile(strFilePath, strFileName)
                System.IO.File.Delete(strFilePath)
            Else
                ' The copy overwrites any earlier backup with the same name.
                System.IO.File.Copy(strFilePath, gLocalDatabasePath + "\files_backup\" + strFileName, True)
            End If

        End While
        ShowWaitMessage("", False, "")
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when strPath, after full normalisation, lies inside strFolder. A separator
    ''' is appended to the base so a sibling such as files2 does not count as inside files; e.g.
    ''' base C:\db\files\ rejects C:\db\files\..\x, which resolves to C:\db\x. The comparison
    ''' ignores case, and any exception from GetFullPath, such as one for invalid characters, yields
    ''' False.
    ''' </summary>
    Private Function IsPathInFolder(ByVal strFolder As String, ByVal strPath As String) As Boolean
        Try
            Dim strBase As String = IO.Path.GetFullPath(strFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) + IO.Path.DirectorySeparatorChar
            Return IO.Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds tfiles at target 0 with a data column and copies the file rows into it, keeping
    ''' each row's original id but not its data. Rows are read fully into memory before any insert,
    ''' then written in bulk batches; if the final row count does not match, the new table is
    ''' dropped again and a message is shown.
    ''' </summary>
    Public Sub CopyTfilesToCurrentDatabase()
        ShowWaitMessage("Please wait... Updating Database", True, "")
        ' fileArray holds every row because the table at target 0 is dropped and recreated before
        ' the read. That read passes 1 as SelQuery's third argument, as ExtractTFiles does, rather
        ' than the 0 used by the other reads here.
        Dim fileArray As New List(Of tfile)

        'remove existing tfiles table
        ExeQuery("Drop Table If Exists tfiles", 0)
        'recreate
        ExeQuery("Create Table If Not Exists tfiles (" +
       "id INTEGER PRIMARY KEY," +
       "date NUMERIC," +
       "mod_date NUMERIC," +
       "emp_id," +
       "name," +
       "data," +
       "size," +
       "type," +
       "client_id," +
       "shared_id" +
       ")", 0)

        'copy query to memory
        SelQuery("SELECT id, date,mod_date,emp_id,name,size,type,client_id,shared_id FROM tfiles", 0, 1, True)
        Dim rowArray As mdlDatabase.tfile
        While slsGetRow(0)
            rowArray = New tfile
            rowArray.id = Val(InputGet("id", 0, False, 0))
            rowArray.ndate = InputGet("date", 0, False, 0)
            rowArray.mod_date = InputGet("mod_date", 0, False, 0)
            rowArray.emp_id = InputGet("emp_id", 0, False, 0)
            rowArray.name = InputGet("name", 1, False, 0)
            rowArray.size = InputGet("size", 0, False, 0)
            rowArray.type = InputGet("type", 0, False, 0)
            rowArray.client_id = InputGet("client_id", 0, False, 0)
            rowArray.shared_id = InputGet("shared_id", 0, False, 0)
            fileArray.Add(rowArray)
        End While
        ' With gBulkEnter set, the staged rows are run in batches through RunBulkQuery; the flag
        ' is cleared at the end whether or not the count check passes.
        gBulkEnter = True
        Dim bulkCount As Long = 0
        Dim totalCount As Long = 0
        For Each drow In fileArray

            InputClear("tfiles")
            InputAdd(drow.ndate, "date", 0, False)
            InputAdd(drow.mod_date, "mod_date", 0, False)
            InputAdd(drow.emp_id, "emp_id", 0, False)
            InputAdd(drow.name, "name", 1, False)
            InputAdd(drow.size, "size", 0, False)
            InputAdd(drow.type, "type", 0, False)
            InputAdd(drow.client_id, "client_id", 0, False)
            InputAdd(drow.shared_id, "shared_id", 0, False)
            ' InputUpdate is given the row's old id, so ids carry over unchanged; the data column
            ' is never staged, so it stays empty in the rebuilt table.
            InputUpdate(drow.id, True, 0)
            bulkCount = bulkCount + 1
            totalCount = totalCount + 1
            ' A batch runs whenever bulkCount passes 50, i.e. every 51 rows: 120 rows flush at 51
            ' and 102, and the remaining 18 are run by the check after the loop.
            If bulkCount > 50 Then
                bulkCount = 0
                RunBulkQuery(0)
            End If
        Next
        If bulkCount > 0 Then
            RunBulkQuery(0)
        End If

        ' If the table's row count differs from totalCount, the rebuilt table is dropped, leaving
        ' no tfiles table at target 0.
        If Not GetTotal("tfiles", 0, 0, True) = totalCount Or Not fileArray.Count = totalCount Then
            'roll back changes
            ExeQuery("Drop Table If Exists tfiles", 0)
            MsgBox("Error Occured During File Conversion!")
        End If

        gBulkEnter = False
        ShowWaitMessage("", False, "")
    End Sub

End Module
