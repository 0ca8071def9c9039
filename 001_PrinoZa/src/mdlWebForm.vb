''' <summary>
''' Builds an HTML page from a cached form definition and shows it in a WebBrowser control.
''' CreateFormFromCache selects the cached form and sets the module-level nFormCachIndex, which
''' LoadFieldKey reads for every field lookup. It then asks GetHTMLFieldsSequenced for the markup,
''' saves it under ui\cache and navigates to it as a file URL. GetHTMLFieldsSequenced walks the
''' left-column fields and then the right-column fields in descending Order, emitting jQuery Mobile
''' markup for each field type. FindMinMaxOrder supplies the starting Order for each side, and
''' FindNextSide fetches each following field. Every field property comes through LoadFieldKey,
''' which turns the texts "True" and "False" into Booleans.
''' </summary>
Module mdlWebForm
    ''' <summary>
    ''' Set by CreateFormFromCache and read by LoadFieldKey and by the page title. It keeps its
    ''' earlier value (0 at start) when no cached form matches.
    ''' </summary>
    Dim nFormCachIndex As Integer 'Form in CachDB
    ''' <summary>
    ''' Compared against each field's ClientFilter text, which lists IDs in brackets such as "[1]".
    ''' </summary>
    Dim ClientFilterID As Integer 'Part of NonSyncDB for this field

    Public Sub HTMLFormTest()

    End Sub
    Public Sub CreateFormFromCache(ByRef WB As WebBrowser)
        Dim FormID As Long = 1
        Dim FormNames As String = "tclientdetails"
        ClientFilterID = 1

        ' The first match wins. If nothing matches, the earlier index stays, so the page is built
        ' from whichever form was selected before.
        For i1 = 0 To gListForm.Count - 1
            If gListForm.Item(i1).FormType = FormID And gListForm.Item(i1).IDCode = FormNames Then
                nFormCachIndex = i1
                Exit For
            End If
        Next
        Dim HTML As String = GetHTMLFieldsSequenced(False, False)

        Dim HTMLFile As String = gLocalPath + "\ui\cache\" + gListForm.Item(nFormCachIndex).IDCode + ".html"
        saveTextFile(HTMLFile, HTML)

        Dim DispLink As String = HTMLFile
        DispLink = DispLink.Replace("\", "/")
        DispLink = "File:///" + DispLink

        WB.Navigate(DispLink)
    End Sub

    ''' <summary>
    ''' Starting on the left side, the walk switches to the right column once the left runs out, so
    ''' one call emits both columns. Starting with RightSide True emits only the right column,
    ''' inside an empty left block.
    ''' </summary>
    Public Function GetHTMLFieldsSequenced(RightSide As Boolean, IncludeValue As Boolean)
        On Error Resume Next
        Dim FieldName As String = ""
        Dim Value As String = ""
        Dim Type As String = ""
        Dim Done As Boolean
        Dim DelayHeader As String = ""
        Dim Index As Integer
        Dim nGroupCount As Integer = 0
        Dim Format As String = ""
        Dim RowColCount As Integer
        Dim Min As Integer, Max As Integer, Count As Integer
        ' Max is the highest Order on this side. FindNextSide searches downward from RowColCount
        ' and lowers it to one below each field it finds. With Orders 5, 3 and 1, the walk finds
        ' 5, then searches from 4 and finds 3, then from 2 finds 1, then from 0 finds nothing.
        FindMinMaxOrder(Min, Max, RightSide, Count)
        RowColCount = Max
        ' The head, form and grid are written only once a first field is found. A form with no
        ' fields on either side therefore yields just the closing "</div>".
        Dim PostFirstHeader As Boolean = True
        Dim IsForm As Boolean = False
        Dim CheckBoxHeader As String = ""
        Dim InFieldSet As Boolean = False

        Do
            Done = False
            ' Each pass either emits one field or, when the current side is exhausted, falls
            ' through to the side switch below.
            If FindNextSide(RightSide, Index, RowColCount, FieldName, Value, Type, False, Format) = True Then
                If PostFirstHeader = True Then
                    ' Asset links are absolute file URLs under gLocalPath because the page is
                    ' opened as a local file from the cache folder.
                    Dim hostAddress As String = gLocalPath
                    hostAddress = hostAddress.Replace("\", "/")
                    hostAddress = "File:///" + hostAddress + "/"
                    DelayHeader = DelayHeader & "<!DOCTYPE html>"
                    DelayHeader = DelayHeader & "<html>"
                    DelayHeader = DelayHeader & "<head>"
                    ' Asks the IE-based WebBrowser control to use its newest document mode instead
                    ' of a legacy one.
                    DelayHeader = DelayHeader & "<meta http-equiv='X-UA-Compatible' content='IE=Edge'>"
                    DelayHeader = DelayHeader & "<meta charset='utf-8'>"
                    DelayHeader = DelayHeader & "<meta name='viewport' content='height=device-height,width=device-width,initial-scale=1.0,maximum-scale=1.0' >"
                    DelayHeader = DelayHeader & "<title>" + gListForm.Item(nFormCachIndex).FormName + "</title>"
                    DelayHeader = DelayHeader & "<link rel='shortcut icon' href='" + hostAddress + "ui/favicon.ico'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/css/font.css'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/css/themes/default/jquery.mobile-1.4.5.min.css'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/_assets/css/jqm-demos.css'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/css/custom.css'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/css/pikaday.css'>"
                    DelayHeader = DelayHeader & "<link rel='stylesheet' href='" + hostAddress + "ui/css/jquery.timeentry.css'>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/js/jquery.js'></script>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/_assets/js/index.js'></script>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/js/jquery.mobile-1.4.5.min.js'></script>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/js/custom.js'></script>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/js/jquery.plugin.min.js'></script>"
                    DelayHeader = DelayHeader & "<script type='text/javascript' src='" + hostAddress + "ui/js/jquery.timeentry.js'></script>"
                    DelayHeader = DelayHeader & "</head>"
                    DelayHeader = DelayHeader & "<form>"
                    DelayHeader = DelayHeader & "<div class='ui-grid-a'>"
                    DelayHeader = DelayHeader & "<div class='ui-block-a'>"
                    ' When the walk starts on the right side, the left block is closed empty at
                    ' once so the fields land in the right block.
                    If RightSide Then DelayHeader = DelayHeader & "</div><div class='ui-block-b'>"
                    PostFirstHeader = False
                    IsForm = True
                End If
                ' A run of check boxes shares one horizontal fieldset, and any other type closes
                ' the open fieldset first.
                If InFieldSet And (Not Type = "Check Box") Then
                    DelayHeader = DelayHeader & "</fieldset>"
                    InFieldSet = False
                End If

                Done = True
                ' On form type 1 outside edit mode, a field whose ClientFilter lacks "[1]" matches
                ' this empty branch and emits nothing. Done stays True, so the walk continues.
                ' Index - 1 is needed because FindNextSide returns the index plus one.
                If gListForm.Item(nFormCachIndex).FormType = 1 And gEditMode = 0 And InStr(CStr(LoadFieldKey(Index - 1, 39988, "ClientFilter")), "[" + JStrL(ClientFilterID) + "]") = 0 Then
                ElseIf Type = "Start Group" Then
                    nGroupCount = nGroupCount + 1
                    DelayHeader = DelayHeader & "<div data-role='collapsible'>"
                    DelayHeader = DelayHeader & "<h3>" + FieldName + "</h3>"
                ElseIf Type = "Check Box" Then
                    ' CheckBoxHeader holds the previous field's type, so a fieldset opens only on
                    ' the first check box of a run.
                    If Not (CheckBoxHeader = Type) Then
                        DelayHeader = DelayHeader & "<fieldset data-role='controlgroup' data-type='horizontal' data-mini='true'>"
                        InFieldSet = True
                    End If
                    DelayHeader = DelayHeader & "<input type='checkbox' id='" + FieldName + "' />"
                    DelayHeader = DelayHeader & "<label for='" + FieldName + "'>" + FieldName + "</label>"
                ElseIf Type = "Check List M" Then
                    DelayHeader = DelayHeader & "<div data-role='fieldcontain'>"
                    DelayHeader = DelayHeader & "<label for='select-choice-8' class='select'>" + FieldName + "</label>"
                    DelayHeader = DelayHeader & "<select name='select-choice-8' id='select-choice-8' multiple='multiple' data-native-menu='false' data-icon='grid' data-iconpos='left' data-mini='true'>"
                    DelayHeader = DelayHeader & "<option>Choose a few options:</option>"
                    DelayHeader = DelayHeader & "<optgroup label='" + FieldName + "'>"
                    DelayHeader = DelayHeader & "<option value='standard' selected=''>Standard: 7 day</option>"
                    DelayHeader = DelayHeader & "<option value='rush'>Rush: 3 days</option>"
                    DelayHeader = DelayHeader & "<option value='express'>Express: next day</option>"
                    DelayHeader = DelayHeader & "<option value='overnight'>Overnight</option>"
                    DelayHeader = DelayHeader & "</optgroup>"
                    DelayHeader = DelayHeader & "</select>"
                    DelayHeader = DelayHeader & "</div>"
                ElseIf Type = "Check List S" Then
                ElseIf Type = "Service" Then
                ElseIf Type = "Image Menu" Then
                ElseIf Type = "Drop Down Menu" Then
                    DelayHeader = DelayHeader & "<div data-role='fieldcontain'>"
                    DelayHeader = DelayHeader & "<label for='text-12' class='select'>" + FieldName + "</label>"
                    DelayHeader = DelayHeader & "<select name='select-choice-min' id='select-choice-min' data-mini='true'>"
                    DelayHeader = DelayHeader & "<option value='standard'>Standard: 7 day</option>"
                    DelayHeader = DelayHeader & "<option value='rush'>Rush: 3 days</option>"
                    DelayHeader = DelayHeader & "<option value='express'>Express: next day</option>"
                    DelayHeader = DelayHeader & "</select>"
                    DelayHeader = DelayHeader & "</div>"
                ElseIf Type = "Text Box" And LoadFieldKey(Index - 1, 60808, "Multiline", -1) = True Then
                    DelayHeader = DelayHeader & "<div data-role='fieldcontain'>"
                    DelayHeader = DelayHeader & "<label for='textarea-12'>" + FieldName + ":</label>"
                    DelayHeader = DelayHeader & "<textarea cols='40' rows='8' name='textarea-12' id='textarea-12'></textarea>"
                    DelayHeader = DelayHeader & "</div>"
                ElseIf Type = "Text Box" Then
                    DelayHeader = DelayHeader & "<div data-role='fieldcontain'>"
                    ' Plain inputs get the id text-<Index>, where Index is the one-based field
                    ' position, so ids stay distinct between fields.
                    DelayHeader = DelayHeader & "<label for='text-" + CStr(Index) + "'>" + FieldName + "</label>"
                    DelayHeader = DelayHeader & "<input name='text-" + CStr(Index) + "' id='text-" + CStr(Index) + "' value='' type='text' placeholder='Username'>"
                    DelayHeader = DelayHeader & "</div>"
                ElseIf Type = "Date" Then
                ElseIf Type = "Label" Then
                    ' A label named "blank", in any letter case, becomes a line-break spacer
                    ' instead of a heading.
                    If UCase(FieldName) = "BLANK" Then
                        DelayHeader = DelayHeader + "<br>"
                    Else
                        DelayHeader = DelayHeader + "<h3>" + FieldName + "</h3>"
                    End If
                ElseIf Type = "End Group" Then
                    ' Closes the collapsible div opened by Start Group and lowers the open-group
                    ' count used by the cleanup loop below.
                    nGroupCount = nGroupCount - 1
                    DelayHeader = DelayHeader + "</div>"   'This closes the (label continue) div FROM THE Label . FormRow (div block-a|b)
                End If
            End If

            ' Set on every pass, including skipped and unrecognised types, so run detection always
            ' compares against the last field seen.
            CheckBoxHeader = Type

            ' Left side exhausted: close any fieldset and the left block, open the right block,
            ' reset the check-box run, and restart from the right column's highest Order. Setting
            ' RightSide True makes this happen once, and the loop ends the next time no field is
            ' found.
            If RightSide = False And Done = False Then
                If InFieldSet Then
                    DelayHeader = DelayHeader & "</fieldset>"
                    InFieldSet = False
                End If
                If PostFirstHeader = False Then
                    DelayHeader = DelayHeader & "</div>"                           'This closes the FormRow (div class descriptor )
                    DelayHeader = DelayHeader & "<div class='ui-block-b'>"         'This opens the FormRow (This div does not need to be closed)
                End If
                CheckBoxHeader = ""
                Done = True
                RightSide = True
                Min = 0 : Max = 0
                FindMinMaxOrder(Min, Max, RightSide, Count)
                RowColCount = Max
            End If

        Loop While Done = True

        If InFieldSet Then
            DelayHeader = DelayHeader & "</fieldset>"
            InFieldSet = False
        End If

        ' Groups with no matching End Group are closed here so the div nesting balances.
        For RowColID As Integer = 1 To nGroupCount        'Closes out unclosed group boxes
            DelayHeader = DelayHeader & "</div>"
        Next
        DelayHeader = DelayHeader & "</div>"            'This closes out the first group H1 to H2
        ' The form, body and html are closed only when a head was written.
        If IsForm = True Then
            DelayHeader = DelayHeader & "</div>"
            DelayHeader = DelayHeader & "</form>"
            DelayHeader = DelayHeader & "</body>"
            DelayHeader = DelayHeader & "</html>"
        End If
        Return DelayHeader
    End Function

    ''' <summary>
    ''' Scans the first Count fields linearly and returns the zero-based index of the first field
    ''' with this Order on this side. It returns -1000000 when none is found. When Orders are
    ''' duplicated, only the first such field is ever returned.
    ''' </summary>
    Public Function FindIndexFromOrder(Order As Integer, RightSide As Boolean, Count As Integer)
        On Error Resume Next
        For i1 = 0 To Count - 1
            If Val(LoadFieldKey(i1, 13869, "Order")) = Order And LoadFieldKey(i1, 25221, "RightSide") = RightSide Then
                Return i1
            End If
        Next
        Return -1000000
    End Function

    ''' <summary>
    ''' Searches from Order down to 0 for the next field on side IsRight that is not deleted (unless
    ''' IsVisible) and whose type is not listed in NotType. On success it sets Index to the
    ''' zero-based index plus one, lowers Order to one below the found Order, fills Name, Type and
    ''' Format, sets Value to a fixed text and returns True. On failure it returns False and leaves
    ''' Index and Order unchanged, but Type and Format may hold a rejected field's values.
    ''' </summary>
    Public Function FindNextSide(IsRight As Boolean, ByRef Index As Integer, ByRef Order As Integer, ByRef Name As String, ByRef Value As String,
                ByRef Type As String, IsVisible As Boolean, ByRef Format As String, Optional NotType As String = "")
        On Error Resume Next
        Dim FieldsFound As Boolean = False
        Dim NewIndex As Integer
        ' Index -1 addresses form-wide values, here the total field count.
        Dim nFoundID As Integer = Val(LoadFieldKey(-1, 21230, "glbField_Count"))
        Dim nFoundIDLast As Integer = -1000000

        For i1 = Order To 0 Step -1
            NewIndex = FindIndexFromOrder(i1, IsRight, nFoundID)
            If Not (NewIndex = -1000000) Then
                ' With IsVisible True, deleted fields pass; otherwise FieldDelete must read 0.
                If (Not (nFoundIDLast = NewIndex)) And (IsVisible Or ((Not IsVisible) And Val(LoadFieldKey(NewIndex, 29405, "FieldDelete")) = 0)) And LoadFieldKey(NewIndex, 25221, "RightSide") = IsRight Then
                    nFoundIDLast = NewIndex
                    Type = LoadFieldKey(NewIndex, 4725, "FieldType")
                    Format = LoadFieldKey(NewIndex, 60411, "Format")
                    ' NotType is matched by substring, so "Label,Date" excludes both types.
                    If Len(NotType) = 0 Or (InStr(NotType, Type) = 0) Then
                        Name = LoadFieldKey(NewIndex, 23645, "LabelName")
                        Value = "VALUE"
                        If i1 < 0 Then Return False
                        Index = NewIndex + 1
                        Order = i1 - 1
                        FieldsFound = True          'True if value is available
                        Exit For
                    End If
                End If
            End If
        Next
        Return FieldsFound
    End Function

    ''' <summary>
    ''' Tracks the lowest and highest Order on one side and counts that side's fields. With none on
    ''' that side, Min stays 1000000, Max stays -1000000 and CountSide stays 0, so the downward
    ''' search from Max does not run.
    ''' </summary>
    Public Sub FindMinMaxOrder(ByRef Min As Integer, ByRef Max As Integer, RightSide As Boolean, ByRef CountSide As Integer)
        On Error Resume Next
        Dim nLookingForColumn As Integer
        CountSide = 0
        Min = 1000000
        Max = -1000000
        Dim CountAll As Integer
        CountAll = Val(LoadFieldKey(-1, 21230, "glbField_Count"))
        For Index = 0 To CountAll - 1
            ' This comparison works because LoadFieldKey returns a Boolean for stored "True" or
            ' "False". Order is read with Val, so non-numeric text counts as 0.
            If LoadFieldKey(Index, 25221, "RightSide") = RightSide Then
                nLookingForColumn = Val(LoadFieldKey(Index, 13869, "Order"))
                Max = Math.Max(nLookingForColumn, Max)
                Min = Math.Min(nLookingForColumn, Min)
                CountSide = CountSide + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads one property of the field at Index from the form chosen by nFormCachIndex, addressed
    ''' by numeric key and name. Exact "True" or "False" text becomes a Boolean, and any other text
    ''' is returned as it is. If the lookup fails, tmp stays "" and that is what is returned.
    ''' </summary>
    Public Function LoadFieldKey(Index As Long, nKey As UInt16, Optional strKey As String = "", Optional nDLIndex As Integer = -1)
        On Error Resume Next
        Dim tmp As String = ""
        tmp = gListForm.Item(nFormCachIndex).fList.GetValue(Index, nKey, strKey, nDLIndex)
        If tmp = "True" Then        '  https://msdn.microsoft.com/en-us/library/system.boolean.parse(v=vs.110).aspx
            Return True
        ElseIf tmp = "False" Then
            Return False
        Else
            Return tmp
        End If
    End Function
    Public Sub RecieveAndValidate()
    End Sub
End Module
