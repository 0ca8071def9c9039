Imports Ionic.Zip
Imports System.Net

Module mdlImportExport
    Private oTestWrite As System.IO.StreamWriter

    Public Sub OpenTestLog()

    End Sub

    Public Sub WriteTestLog(ByVal log As String)

    End Sub
    Public Sub CloseTestLog()

    End Sub
    ''' <summary>
    ''' Opens the archive with DotNetZip and extracts every entry whose resolved path stays inside
    ''' folder, skipping the rest without notice. Any failure is written to standard error and
    ''' rethrown, so a caller using On Error Resume Next sees a nonzero Err.Number.
    ''' </summary>
    Public Sub ExtractArchive(ByVal mCurrentZip As String, ByVal folder As String, Optional ByVal Password As String = "")
        Try
            Using zipToUnpack As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(mCurrentZip)
                ' An empty password, the default, leaves the archive's password unset.
                If Password.Length > 0 Then zipToUnpack.Password = Password
                Dim e As Ionic.Zip.ZipEntry
                For Each e In zipToUnpack
                    ' With folder "C:\tmp", an entry named "..\x.txt" resolves to "C:\x.txt". That
                    ' path does not start with "C:\tmp\", so the entry is skipped.
                    If Not IsInsideFolder(folder, e.FileName) Then Continue For
                    e.Extract(folder)
                Next
            End Using

        Catch ex1 As Exception
            Console.Error.WriteLine("exception: {0}", ex1.ToString())
            ' Throw rethrows the same exception after logging it; ImportForm relies on this to
            ' detect a failed extraction.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Resolves the base folder to a full path, using the current directory when it is null or
    ''' empty, and resolves the entry against it so ".." segments collapse. It then does a
    ''' case-insensitive prefix test. Any exception from an invalid path returns False, so that
    ''' entry is skipped rather than stopping the extraction.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal entryName As String) As Boolean
        Try
            Dim root As String = If(String.IsNullOrEmpty(baseFolder), System.IO.Directory.GetCurrentDirectory(), System.IO.Path.GetFullPath(baseFolder))
            ' The trailing separator stops "C:\tmp" from also matching "C:\tmp2\file" in the
            ' prefix test.
            If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then root += System.IO.Path.DirectorySeparatorChar
            ' Path.Combine returns a rooted entry name unchanged, so an absolute entry outside
            ' root fails the test below.
            Dim target As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(root, entryName))
            Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function
    Private Sub LoadArchive(ByVal path As String, ByRef ListView1 As ListView)
    End Sub
    ''' <summary>
    ''' Adds Item only when no existing entry compares equal, so the list stays free of duplicates;
    ''' the scan is linear in the item count.
    ''' </summary>
    Public Sub AddToList(ByRef List As ListBox, ByVal Item As String)
        On Error Resume Next
        Dim H As Integer

        For H = 0 To List.Items.Count - 1
            If List.Items(H) = Item Then Exit Sub
        Next
        List.Items.Add(Item)

    End Sub
    ''' <summary>
    ''' Parses Data into a temporary CustomForm and reads its field count. For each field index
    ''' whose TableName is "tclientdetails", it adds the FieldName to List through AddToList, which
    ''' skips duplicates. A count of zero adds nothing, and On Error Resume Next lets the loop
    ''' continue past failing reads.
    ''' </summary>
    Public Sub UpdateClienFieldList(ByVal Data As String, ByRef List As ListBox)
        On Error Resume Next

        Dim H, i As Long
        Dim re As CustomForm = New CustomForm()
        re.LoadData(Data)

        H = re.LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For i = 0 To H - 1
            If re.LoadFieldKey(i, 50882, "TableName", -1) = "tclientdetails" Then
                AddToList(List, re.LoadFieldKey(i, 65172, "FieldName", -1))
            End If
        Next

    End Sub


    ''' <summary>
    ''' Registers the open form with the server and gets back an archive file name. It then writes
    ''' the form data, matching resources and form info to text files in gTempPath, zips them under
    ''' that name, uploads the zip and deletes the local files. Each early exit clears the wait
    ''' message first.
    ''' </summary>
    Private Sub SendServiceForm()
        Dim OneFile As String
        Dim sa As CustomForm = frmCustomForm.CustomContainer1.CustomForm1
        Dim iData As Byte() = Nothing
        Dim z As String
        ' A form with no IDCode has nothing to register, so nothing is sent.
        If IsNothing(sa.IDCode) Then Exit Sub

        ShowWaitMessage("Processing, please wait...", True, "")
        ' The server is queried only when InputSelectID returns True; otherwise the wait message
        ' is cleared and nothing is sent.
        If InputSelectID("trwd", 1, 0, 0) = True Then
            ' Every query value passes through ToHex(...).NoSpace before being appended; rc is
            ' sent empty.
            z = GetServerResponse(gMainSite + "gcd_sendforminfo.php?rc=" + "&idcode=" + ToHex(sa.IDCode).NoSpace + "&formid=" + ToHex(ConvertCodeToNumber(sa.IDCode)).NoSpace + "&formname=" + ToHex(sa.LoadFieldKey(-1, 52547, "glbFormName", -1)).NoSpace + "&formdate=" + ToHex(sa.LoadFieldKey(-1, 21330, "glbDate", -1)).NoSpace + "&oversion=" + ToHex(sa.LoadFieldKey(-1, 16042, "glbOVersion", -1)).NoSpace + "&version=" + ToHex(sa.LoadFieldKey(-1, 23623, "glbVersion", -1)).NoSpace + "&official=" + ToHex(JStrL(gOfficial)).NoSpace + "&idrs=" + ToHex(InputGet("idrs", 2, False, 0)).NoSpace + "&pass=" + ToHex(gOfficialPass).NoSpace + "&general=" + ToHex(sa.LoadFieldKey(-1, 16965, "glbFTGeneric", -1)).NoSpace)
        Else
            ShowWaitMessage("", False, "")
            Exit Sub
        End If

        ' The reply must carry a nonzero OK value; Val of a missing value is 0, which stops here.
        If Val(InputGetFromString(z, "OK")) = 0 Then ShowWaitMessage("", False, "") : Exit Sub
        If z = "Error" Or z = "NoSend" Then ShowWaitMessage("", False, "") : Exit Sub

        ' The reply's filename value becomes the name of the zip in the temp folder; an empty name
        ' stops the send.
        z = InputGetFromString(z, "filename")
        If Len(z) = 0 Then ShowWaitMessage("", False, "") : Exit Sub

        OneFile = gTempPath + z
        ' Removes a leftover zip of the same name so the new archive starts empty.
        System.IO.File.Delete(OneFile)

        Dim mFile As System.IO.StreamWriter
        ' For a type 2 form, the service snapshot is written before SetClientForm, because the
        ' client.txt write after that call captures the client form's data. Type 1 writes only
        ' client.txt.
        If sa.FormType = 2 Then
            mFile = System.IO.File.CreateText(gTempPath + "service.txt")
            sa.DeleteEncFrom()
            mFile.Write(sa.GetFormData)
            mFile.Close()

            mFile = System.IO.File.CreateText(gTempPath + "client.txt")
            sa.SetClientForm()
            mFile.Write(sa.GetFormData)
            mFile.Close()
            sa.nReadFromCacheList = False
        ElseIf sa.FormType = 1 Then
            mFile = System.IO.File.CreateText(gTempPath + "client.txt")
            sa.DeleteEncFrom()
            mFile.Write(sa.GetFormData)
            mFile.Close()
        End If

        Dim x As Long = 0
        Dim Code As String
        Code = sa.LoadFieldKey(-1, 1299, "glbIDCode", -1)
        mFile = System.IO.File.CreateText(mdlGlobal.gTempPath + "resource.txt")
        ' Single quotes in the code are doubled for the SQL literal, so O'x becomes O''x. The
        ' count is written first and the rows are then selected with the same condition.
        x = GetTotal("tresources WHERE fservices LIKE '%" + Replace(Code, "'", "''") + "%'", 0, 0, True)
        mFile.WriteLine("ResourceCount=" + JStrL(x))
        SelQuery("SELECT * FROM tresources WHERE fservices LIKE '%" + Replace(Code, "'", "''") + "%'", 0, 0, True)
        x = 0
        ' Each row writes four keys, R0_..., R1_... and so on, each ending in ";;". These indexes
        ' start at 0, matching ImportForm's loop from 0 to ResourceCount - 1.
        While slsGetRow(0)
            mFile.WriteLine("R" + JStrL(x) + "_resourcename=" + (InputGet("resourcename", 1, False, 0)) + ";;")
            mFile.WriteLine("R" + JStrL(x) + "_category=" + (InputGet("category", 1, False, 0)) + ";;")
            mFile.WriteLine("R" + JStrL(x) + "_description=" + (InputGet("fdescription", 1, False, 0)) + ";;")
            mFile.WriteLine("R" + JStrL(x) + "_fservices=" + (InputGet("fservices", 0, False, 0)) + ";;")
            x = x + 1
        End While
        InputCloseSelect(0)
        mFile.Close()

        'save fields
        mFile = System.IO.File.CreateText(gTempPath + "info.txt")
        mFile.WriteLine("FormType=" + JStrL(sa.FormType) + ";;")
        mFile.WriteLine("FormName=" + sa.FormName + ";;")
        mFile.WriteLine("FormID=" + ConvertCodeToNumber(sa.IDCode) + ";;")
        mFile.WriteLine("IDCode=" + sa.IDCode + ";;")

        ' When gOfficial is not 1, the first five characters of gRSID are written along with the
        ' organisation name and country; otherwise only a fixed OrgName line is written.
        If gOfficial <> 1 Then
            mFile.WriteLine("RSID=" + Mid(gRSID, 1, 5) + ";;")
            mFile.WriteLine("OrgName=" + gOrgName + ";;")
            mFile.WriteLine("Country=" + gCountry + ";;")
        Else
            mFile.WriteLine("OrgName=VELMERIX FLEX;;")
        End If

        'save the client fields
        Dim ss As String
        ' ImportForm later reads ClientFieldCount and CF-numbered keys from info.txt; this raw
        ' glbClientFields value is the only further content written to the file.
        ss = sa.LoadFieldKey(-1, 13531, "glbClientFields", -1)
        mFile.WriteLine(ss)

        Dim UploadUrl As String

        ' Each text file is closed before zipping so its contents are flushed to disk.
        Try
            'Make sure the text files are written to the HD
            mFile.Close()

            ' Entries are added with an empty directory path, so they sit at the archive root and
            ' ExtractArchive places them directly in the temp folder. A failure here is only
            ' logged, and the upload is still attempted.
            Using zip As ZipFile = New Ionic.Zip.ZipFile(OneFile, Console.Out)
                zip.AddItem(gTempPath + "info.txt", "")
                zip.AddItem(gTempPath + "client.txt", "")
                If sa.FormType = 2 Then zip.AddItem(gTempPath + "service.txt", "")
                zip.AddItem(gTempPath + "resource.txt", "")
                zip.Save()
                System.IO.File.Delete(gTempPath + "info.txt")
                System.IO.File.Delete(gTempPath + "client.txt")
                System.IO.File.Delete(gTempPath + "service.txt")
                System.IO.File.Delete(gTempPath + "resource.txt")

            End Using
        Catch ex1 As Exception
            Console.Error.WriteLine("exception: {0}", ex1.ToString())
        End Try

        UploadUrl = gMainSite + "gcd_uploadform.php"
        Try
            Using wClient As New System.Net.WebClient
                ' Both settings are process-wide and apply to every later request, not only this
                ' upload.
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                wClient.Headers.Add("Content-Type", "binary/octet-stream")
                ' UploadFile sends the zip and returns the response body. Any exception is
                ' swallowed, which leaves iData as Nothing.
                iData = wClient.UploadFile(UploadUrl, OneFile)
            End Using
        Catch ex As Exception
        End Try

        ' A Nothing reply means the upload failed; the local zip is deleted either way.
        If IsNothing(iData) Then
            System.IO.File.Delete(OneFile)
            ShowWaitMessage("", False, "")
            Exit Sub
        End If

        System.IO.File.Delete(OneFile)

        Text.Encoding.ASCII.GetString(iData)
        ShowWaitMessage("", False, "")

    End Sub

    ''' <summary>
    ''' Public entry point for sending the open form; On Error Resume Next keeps any error from
    ''' reaching the caller.
    ''' </summary>
    Public Sub ExportFormToWeb()
        On Error Resume Next

        SendServiceForm()

    End Sub

    Public Sub SendAllModfiedForms()

    End Sub

    Public Sub CheckFormUpdates()
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Asks the server for a download link, downloads and extracts form.zip into gTempPath and
    ''' reads info.txt. It then inserts or merges the form by FormType. Type 2 also imports
    ''' resources unless SkipResources is set, and merges the listed client fields into the client
    ''' details form. gDownloadSave is 1 while this runs and reset to 0 on exit.
    ''' </summary>
    Public Sub ImportForm(ByVal IDCode As String, Optional ByVal FormID As String = "", Optional ByVal AccountNumber As String = "", Optional ByVal SkipResources As Boolean = False)
        On Error Resume Next

        Dim InstallFile As String
        Dim z, url As String
        InstallFile = gTempPath + "form.zip"
        ShowWaitMessage("Installing Services, Please wait...", True, "")

        url = gMainSite + "gcd_getform.php?rc="
        url = url + "&idrs=" + ToHex(gRSID).NoSpace
        url = url + "&idcode=" + ToHex(IDCode).NoSpace
        url = url + "&formid=" + ToHex(FormID).NoSpace
        z = GetServerResponse(url)


        ' As with sending, a missing or zero OK value ends the import quietly.
        If Val(InputGetFromString(z, "OK")) = 0 Then ShowWaitMessage("", False, "") : Exit Sub

        z = InputGetFromString(z, "link")
        If Len(z) = 0 Then ShowWaitMessage("", False, "") : MsgBox("The software must have an internet connection to install correctly.") : Exit Sub
        gDownloadSave = 1

        Dim TempListView As New ListView

        ' Stale files from an earlier import are removed first so none of them is read as part of
        ' this one.
        System.IO.File.Delete(gTempPath + "info.txt")
        System.IO.File.Delete(gTempPath + "client.txt")
        System.IO.File.Delete(gTempPath + "service.txt")
        System.IO.File.Delete(gTempPath + "resource.txt")
        System.IO.File.Delete(gTempPath + "form.zip")
        DownloadFile(z, gTempPath + "form.zip")
        ' Err is cleared just before extraction so the next check reflects only the exception
        ' ExtractArchive rethrows.
        Err.Clear()
        ExtractArchive(gTempPath + "form.zip", gTempPath)
        If Err.Number <> 0 Then ShowWaitMessage("", False, "") : gDownloadSave = 0 : Exit Sub

        Dim z2 As String = ReadFileString(gTempPath + "info.txt")
        Dim FormType As Long = Val(InputGetFromString(z2, "FormType"))
        Dim FormName As String = InputGetFromString(z2, "FormName")
        IDCode = InputGetFromString(z2, "IDCode")
        Dim FormNameTitle As String
        Dim T As Integer
        FormNameTitle = FormName
        T = 0
        ' If another IDCode already uses the name, a counter is appended: "Intake" becomes
        ' "Intake0", then "Intake01", then "Intake012". Rows with the same IDCode are excluded, so
        ' re-importing a form keeps its own name.
        While GetTotal("tform WHERE idcode<>'" + InputEncrypt(IDCode, 2, False) + "' and formname='" + InputEncrypt(FormNameTitle, 2, False) + "'", 0, 0, True) > 0
            FormNameTitle = FormNameTitle + JStrL(T)
            T = T + 1
        End While
        FormName = FormNameTitle

        If FormType = 1 Then

            ' A new type 1 form is saved from client.txt as it is. An existing one is reloaded
            ' from the database, and the downloaded copy is trimmed with DeleteNonDefault,
            ' reordered and merged with it before saving.
            If GetTotal("tform WHERE idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True) = 0 Then
                Dim CustomForm2 As CustomForm = New CustomForm()
                CustomForm2.InitTempForm()

                Dim z4 As String = ReadFileString(gTempPath + "client.txt")
                Call LoadFromDatabase(FormType, IDCode, CustomForm2, z4, "")
                Call SaveToDatabase(CustomForm2, True)
                gDownloadSave = 0
            Else
                Dim CustomForm0 As CustomForm = New CustomForm()
                Call LoadFromDatabase(FormType, IDCode, CustomForm0, "", "")

                Dim CustomForm2 As CustomForm = New CustomForm()
                CustomForm2.InitTempForm()

                Dim z4 As String = ReadFileString(gTempPath + "client.txt")
                Call LoadFromDatabase(FormType, IDCode, CustomForm2, z4, "")

                CustomForm2.DeleteNonDefault()
                CustomForm2.ReOrderFieldsAfterDelete(0)


                CustomForm2.Merge(CustomForm0)
                Call SaveToDatabase(CustomForm2, True)
                gDownloadSave = 0
            End If

        ElseIf FormType = 2 Then

            If GetTotal("tform WHERE idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True) = 0 Then
                Dim CustomForm2 As CustomForm = New CustomForm()
                CustomForm2.InitTempForm()

                Dim z4 As String = ReadFileString(gTempPath + "service.txt")
                Call LoadFromDatabase(FormType, IDCode, CustomForm2, z4, "")
                Call SaveToDatabase(CustomForm2, True)
                gDownloadSave = 0

                ' A resource is inserted only when no row has the same resourcename. A
                ' ResourceCount of zero or one that is missing inserts nothing.
                If SkipResources = False Then
                    Dim z5 As String = ReadFileString(gTempPath + "resource.txt")
                    Dim z6 As Long = Val(InputGetFromString(z5, "ResourceCount"))
                    Dim zi As Long

                    For zi = 0 To z6 - 1
                        ' Mode 1 is used here to match the mode used when writing resourcename
                        ' below, so existing rows compare equal.
                        If GetTotal("tresources WHERE resourcename='" + InputEncrypt(InputGetFromString(z5, "R" + JStrL(zi) + "_resourcename"), 1, False) + "'", 0, 0, True) = 0 Then
                            InputClear("tresources")
                            InputAdd(DateNow(), "date", 0, False)
                            InputAdd(DateTimeNow(), "mod_date", 0, False)
                            InputAdd(0, "emp_id", 0, False)
                            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                            InputAdd("1.00", "active", 0, False)
                            InputAdd(InputGetFromString(z5, "R" + JStrL(zi) + "_resourcename"), "resourcename", 1, False)
                            InputAdd(InputGetFromString(z5, "R" + JStrL(zi) + "_category"), "category", 1, False)
                            InputAdd(InputGetFromString(z5, "R" + JStrL(zi) + "_description"), "fdescription", 1, False)
                            InputAdd(InputGetFromString(z5, "R" + JStrL(zi) + "_fservices"), "fservices", 0, False)
                            InputAdd(JStrL(1), "group_id", 0, False)
                            Call InputUpdate(0, False, 0)
                        End If
                    Next
                End If
            Else

                ' Choosing No aborts the whole import for an existing type 2 form, including the
                ' client field merge below.
                If MsgBox(FormName + " already exists. Do you wish to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    ShowWaitMessage("", False, "")
                    gDownloadSave = 0
                    Exit Sub
                End If

                Dim CustomForm0 As CustomForm = New CustomForm()
                CustomForm0.InitTempForm()
                Dim CustomForm1 As CustomForm = New CustomForm()
                CustomForm1.InitTempForm()

                Call LoadFromDatabase(FormType, IDCode, CustomForm0, "", "")

                Dim z4 As String = ReadFileString(gTempPath + "service.txt")
                Call LoadFromDatabase(FormType, IDCode, CustomForm1, z4, "")
                CustomForm1.Merge(CustomForm0)
                Call SaveToDatabase(CustomForm1, True)
                gDownloadSave = 0
            End If

            ' CFields(x3) gives indexes 0 to x3, so x3 = 3 allocates four slots; only 0 to 2 are
            ' filled.
            Dim x3 As Long = Val(InputGetFromString(z2, "ClientFieldCount"))
            Dim CFields(x3) As String
            Dim i As Long

            For i = 0 To x3 - 1
                CFields(i) = InputGetFromString(z2, "CF" + JStrL(i))
            Next
            Dim CustomForm4 As CustomForm = New CustomForm()
            CustomForm4.InitTempForm()

            Dim z3 As String = ReadFileString(gTempPath + "client.txt")
            Call LoadFromDatabase(FormType, IDCode, CustomForm4, z3, "")
            ' The downloaded client form keeps only the fields named in the CF list before being
            ' merged.
            CustomForm4.DeleteNotOnList(CFields, x3)
            CustomForm4.ReOrderFields(0)

            Dim CustomForm5 As CustomForm = New CustomForm()
            CustomForm5.InitTempForm()

            ' Nothing assigned to a Long gives 0.
            Dim referer As Long = Nothing
            ' The stored client details are merged with the filtered fields. The result is then
            ' given the fixed name, IDCode and type so it is saved as the client details form.
            Call LoadFromDatabase(1, "", CustomForm5, GetClientDetails(referer), "")
            CustomForm5.Merge(CustomForm4)
            CustomForm5.FormName = "Client Details"
            CustomForm5.IDCode = "tclientdetails"
            CustomForm5.FormType = 1
            Call SaveToDatabase(CustomForm5, True)
            gDownloadSave = 0
        End If
        ' Reset for every FormType, including types that matched neither branch.
        gDownloadSave = 0

        ' The extracted files and the zip are removed once their contents have been saved.
        System.IO.File.Delete(gTempPath + "info.txt")
        System.IO.File.Delete(gTempPath + "client.txt")
        System.IO.File.Delete(gTempPath + "service.txt")
        System.IO.File.Delete(gTempPath + "resource.txt")
        System.IO.File.Delete(gTempPath + "form.zip")

        ShowWaitMessage("", False, "")

        ShowWaitMessage("", False, "")
        Exit Sub

    End Sub
    Public Sub ImportDefaults()
        On Error Resume Next

    End Sub

End Module
