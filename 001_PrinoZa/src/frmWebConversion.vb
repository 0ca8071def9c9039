''' <summary>
''' Reads a form definition made of key=value lines, turns its field entries into an HTML page and
''' shows that page in the WebBrowser1 control. On load the definition text is read from disk and
''' passed to ConvertFormToHTML. That method looks up every setting through getValue and sorts the
''' fields by side and by their Order value. It then appends a header file and one jQuery Mobile
''' fragment per visible field, writes the page to temp.html with saveTextFile and points the
''' browser at that file. getValue is the only parser: it builds a key from a field index, an
''' optional sub-index and a name, and returns the text after the first match. ConvertFormToHTML2
''' renders the same definition as a plain XHTML table in stored field order and hands it to the
''' browser's DocumentText instead of a file.
''' </summary>
Public Class frmWebConversion

    Private Sub frmWebConversion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nform As String

        ' The whole definition is kept as one string, and every later lookup rescans it from the
        ' start, so nothing is cached between fields.
        nform = loadTextFile("D:\PrinoZa\php\forms_\client.txt")


        ConvertFormToHTML(nform)

    End Sub

    Function loadTextFile(path As String)
        Dim fileReader As String

        ' ReadAllText throws if the file is missing, so a missing definition or header file stops
        ' rendering before any HTML is produced.
        fileReader = System.IO.File.ReadAllText(path)

        Return fileReader

    End Function

    Sub saveTextFile(path As String, data As String)

        ' CreateText creates the file or truncates an existing one and writes UTF-8, so each save
        ' fully replaces the previous page.
        Dim objWriter As System.IO.StreamWriter = System.IO.File.CreateText(path)
        objWriter.Write(data)
        ' Close flushes the buffered text, and the browser is pointed at the file only after this
        ' returns.
        objWriter.Close()

    End Sub

    ''' <summary>
    ''' Builds the lookup key from its arguments: index -1 gives "glb" &amp; key &amp; "=", a
    ''' sub-index of -1 gives "F3_Order=" for index 3, and sub-index 2 gives "F3_DL_2=". Str puts a
    ''' leading space before positive numbers, which Trim removes.
    ''' </summary>
    Function getValue(index As Integer, subindex As Integer, key As String, data As String)
        Dim vkey As String
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim pos3 As Integer
        Dim result As String

        If index = -1 Then
            vkey = "glb" & key & "="
        Else
            If subindex = -1 Then
                vkey = "F" & Trim(Str(index)) & "_" & key & "="
            Else
                vkey = "F" & Trim(Str(index)) & "_" & key & "_" & Trim(Str(subindex)) & "="
            End If
        End If

        ' Only the first occurrence of the key counts. Because the key always ends with "=",
        ' "F0_Default=" cannot match inside "F0_DefaultFieldValue=".
        pos1 = data.IndexOf(vkey)
        If pos1 >= 0 Then
            ' The key itself ends with "=", so this finds the "=" that closes the key, never one
            ' inside the value.
            pos2 = data.IndexOf("=", pos1)
            ' A value ends at the next line feed, or at the end of the text, and a carriage
            ' return before that line feed is not part of the value.
            pos3 = data.IndexOf(vbLf, pos2)
            If pos3 < 0 Then pos3 = data.Length
            If pos3 > pos2 + 1 AndAlso data(pos3 - 1) = ControlChars.Cr Then pos3 -= 1
            ' Mid is 1-based while the positions are 0-based. For "glbField_Count=5" followed by
            ' CR LF, pos2 is 14 and pos3 moves from 17 back to 16, so Mid(data, 16, 1) returns
            ' "5".
            result = Mid(data, pos2 + 2, pos3 - pos2 - 1)

        Else
            ' A missing key yields an empty string, which Val turns into 0 and which never equals
            ' "True".
            result = ""

        End If

        Return result
    End Function


    'Data type used for sorting the labels
    Structure SortOrder
        ''' <summary>
        ''' Order value read from the field's Order entry; fields are ranked by it within each side.
        ''' </summary>
        Dim order As Integer
        ''' <summary>
        ''' Position of the field in the definition, kept so that sorted entries can still look up
        ''' their own settings.
        ''' </summary>
        Dim index As Integer
        ''' <summary>
        ''' 0 for the left column, 1 when the field's RightSide entry is exactly "True".
        ''' </summary>
        Dim left_right As Integer
    End Structure

    ''' <summary>
    ''' Produces the jQuery Mobile page: it reads the globals, sorts the fields, emits markup per
    ''' field type, then saves and displays the result. The flags below switch between page modes:
    ''' IsChanges for a change page, PrintForm for a read-only summary and IsDefault for filling in
    ''' defaults. Display picks the page theme, and Table1 picks the two-column layout.
    ''' </summary>
    Sub ConvertFormToHTML(nform As String)
        Dim index As Integer
        Dim Table1 As Boolean = True
        Dim Display As Integer = 1
        Dim IsChanges As Boolean = False
        Dim PrintForm As Boolean = False
        Dim IsDefault As Boolean = False

        Dim form_header As String
        Dim controls As String
        Dim field_count As Integer
        Dim order() As SortOrder

        Dim labelname As String
        Dim fieldname As String
        Dim defaultvalue As String
        Dim fieldtype As String
        Dim multiline As String
        Dim fixedlist As String
        Dim fielddelete As String
        Dim summary As String
        Dim mandatory As String
        Dim fieldshow As String
        Dim fieldvalue As String
        Dim manind As String
        Dim dl_count As Integer
        Dim dl_item As String


        Dim temp As SortOrder


        form_header = loadTextFile("D:\PrinoZa\PrinoZa\JQuery_Mobile\demos\Header.txt")


        controls = ""

        Dim drop_down As Boolean

        'check some global parameters
        field_count = Val(getValue(-1, -1, "Field_Count", nform))
        ' Val of a missing count is 0, which leaves every loop empty. ReDim gives field_count + 1
        ' slots, and only the first field_count are filled.
        ReDim order(field_count)

        'Sort the fields according to the order
        For i As Integer = 0 To field_count - 1
            ' The original index is recorded here because the sorting passes below move entries
            ' around.
            order(i).index = i
            ' The Order text is converted implicitly to Integer for the numeric comparisons below.
            order(i).order = getValue(i, -1, "Order", nform)
            If getValue(i, -1, "RightSide", nform) = "True" Then
                order(i).left_right = 1
            Else
                order(i).left_right = 0
            End If
        Next

        'Arrange the label by left and right hand side
        For i As Integer = 0 To field_count - 1
            For j As Integer = 0 To field_count - 1
                ' Every ordered pair is compared, and a swap happens whenever entry i has the
                ' smaller side value. The pass ends with all left-side (0) entries ahead of the
                ' right-side (1) ones.
                If i <> j And order(i).left_right < order(j).left_right Then
                    'swap label
                    temp = order(i)
                    order(i) = order(j)
                    order(j) = temp
                End If
            Next
        Next

        'Arrange the label by order
        For i As Integer = 0 To field_count - 1
            For j As Integer = 0 To field_count - 1
                ' Only entries on the same side are swapped. The left and right blocks from the
                ' previous pass therefore keep their positions while their members are reordered
                ' by Order.
                If i <> j And order(i).left_right = order(j).left_right And order(i).order > order(j).order Then
                    'swap label
                    temp = order(i)
                    order(i) = order(j)
                    order(j) = temp
                End If
            Next
        Next

        ' The method itself closes body and html at the end, so the header text must supply the
        ' opening of the document.
        controls += form_header

        ' A change page gets theme b; otherwise Display 1 selects theme a and any other value
        ' selects theme c.
        If IsChanges Then
            controls += "<div data-role=""page"" data-theme=""b"" id=""mainPage"">"
        ElseIf Display = 1 Then
            controls += "<div data-role=""page"" data-theme=""a"" id=""mainPage"">"
        Else
            controls += "<div data-role=""page"" data-theme=""c"" id=""mainPage"">"
        End If
        controls += "<form>"

        Dim oldleftright As Integer = 0

        ' The table starts with a single cell; the loop opens a second cell when the side
        ' switches.
        If Table1 Then controls += "<table width=""100%"" border=""0""><tr><td>"

        'Output the Library items according to the sorted orders
        For j As Integer = 0 To field_count - 1
            index = order(j).index

            ' Since left entries come first, this fires at most once and puts all right-side
            ' fields in the second cell. If the first field is right-side, the left cell stays
            ' empty.
            If Table1 And order(j).left_right <> oldleftright Then controls += "</td><td>"


            oldleftright = order(j).left_right

            labelname = getValue(index, -1, "LabelName", nform)
            fieldname = getValue(index, -1, "FieldName", nform)

            ' The stored default is used only when the field marks Default as "True" and the page
            ' is in default mode; otherwise inputs start empty.
            If CStr(getValue(index, -1, "Default", nform)) = "True" And IsDefault Then
                defaultvalue = getValue(index, -1, "DefaultFieldValue", nform)
            Else
                defaultvalue = ""
            End If
            fieldtype = getValue(index, -1, "FieldType", nform)
            multiline = getValue(index, -1, "Multiline", nform)
            fixedlist = getValue(index, -1, "FixedList", nform)
            fieldshow = getValue(index, -1, "Search", nform)
            fielddelete = getValue(index, -1, "FieldDelete", nform)
            summary = getValue(index, -1, "Summary", nform)
            mandatory = getValue(index, -1, "Mandatory", nform)

            drop_down = False

            ' In print mode this value is shown as plain text in place of an input.
            fieldvalue = defaultvalue

            'check for mandatory field

            If mandatory = "True" And Not PrintForm And Not IsChanges Then
                ' The asterisk marks required fields only on normal entry pages, not on print or
                ' change pages.
                manind = "<em>* </em>"
            Else
                manind = ""
            End If


            ' And binds tighter than Or, so a field is emitted when three things hold. It must
            ' either be marked Search "True" or the page is not a change page. Its FieldDelete
            ' must be exactly "0". It must either be marked Summary "True" or the page is not a
            ' print page.
            If (fieldshow = "True" And IsChanges Or Not IsChanges) And fielddelete = "0" And (summary = "True" And PrintForm Or Not PrintForm) Then
                ' Start Group opens a collapsible fieldset that stays open until an End Group
                ' appears later in sorted order, so the markup only nests correctly when the two
                ' pair up.
                If fieldtype = "Start Group" Then
                    controls += "<fieldset data-role=""collapsible"">"
                    controls += "<h4>" & labelname & "</h4>"
                ElseIf fieldtype = "End Group" Then
                    'output end of group
                    controls += "</fieldset>"
                ElseIf fieldtype = "Label" Then
                    controls += "<h4>" & labelname & "</h4>"
                ElseIf fieldtype = "Service" Then
                    controls += "<input type=""button"" value=""Select Services"">"
                ElseIf fieldtype = "Check Box" Then 'Yes/No Checkbox
                    controls += "<label>"
                    controls += "<input type=""checkbox"" name=""checkbox-0"">" & labelname
                    controls += "</label>"
                ElseIf fieldtype = "Text Box" Then
                    'output textbox
                    controls += "<div data-role=""fieldcontain"">"
                    controls += "<label for=""text-1"">" & manind & labelname & ":</label>"

                    If Not PrintForm Then
                        ' Only the exact text "False" gives a single-line input; any other
                        ' Multiline value, including an empty one, gives a textarea.
                        If multiline = "False" Then
                            controls += "<input type=""text"" name=""text-1"" id=""" & fieldname & """ value=""" & defaultvalue & """  maxlength=""50"">"
                        Else
                            controls += "<textarea name=""textarea-1"" id=""" & fieldname & """ maxlength=""512""></textarea>"

                        End If
                    Else
                        controls += "<label for=""text-1"">" & fieldvalue & "</label>"

                    End If
                    controls += "</div>"

                ElseIf fieldtype = "Drop Down Menu" Then
                    'output drop down menu

                    controls += "<div data-role=""fieldcontain"">"
                    controls += "<label for=""select-choice-0"" class=""select"">" & manind & labelname & ":</label>"

                    If Not PrintForm Then
                        ' drop_down is reset to False for every field, so the filterable listview
                        ' branch is the one reached here.
                        If drop_down Then
                            controls += "<select name=""select-choice-0"" id=""" & fieldname & """ value=""" & defaultvalue & """>"

                        Else
                            controls += "<ul id=""contacts"" data-role=""listview"" data-filter=""true"" data-filter-reveal=""true"" >"
                        End If


                        ' Items are read as F<index>_DL_0 up to F<index>_DL_<count-1>; a missing
                        ' item gives an empty entry.
                        dl_count = Val(getValue(index, -1, "DL_Count", nform))
                        If drop_down Then
                            controls += "<option value=""""" & ">&nbsp;</option>"

                            For k As Integer = 0 To dl_count - 1
                                dl_item = getValue(index, k, "DL", nform)
                                controls += "<option value=""" & dl_item & """" & ">" & dl_item & "</option>"
                            Next

                            controls += "</select>"
                        Else
                            For k As Integer = 0 To dl_count - 1
                                dl_item = getValue(index, k, "DL", nform)
                                controls += "<li><a href=""#"">" & dl_item & "</a></li>"
                            Next

                            controls += "</ul>"
                        End If
                    Else
                        controls += "<label for=""select-choice-0"" class=""select"">" & fieldvalue & "</label>"
                    End If

                    controls += "</div>"

                ElseIf fieldtype = "Date" Then
                    controls += "<div data-role=""fieldcontain"">"
                    ' A change page asks for a date range, so the field gets two inputs whose ids
                    ' are the field name plus "_s" and "_e".
                    If Not IsChanges Then
                        controls += "<label for=""date-1"">" & manind & labelname & "</label>"
                        If Not PrintForm Then
                            controls += "<input type=""text"" data-role=""date"" value=""" & defaultvalue & """ id=""" & fieldname & """ style=""position: relative; z-index: 100000;"" >"
                        Else
                            controls += "<label for=""date-1"">" & fieldvalue & "</label>"
                        End If
                    Else
                        'Output a start and end date for a change field
                        controls += "<label for=""date-1"">" & labelname & " Start</label>"
                        controls += "<input type=""text"" data-role=""date"" value=""" & defaultvalue & """ id=""" & fieldname & "_s" & """ style=""position: relative; z-index: 100000;"" >"

                        controls += "<label for=""date-1"">" & labelname & " End</label>"
                        controls += "<input type=""text"" data-role=""date"" value=""" & defaultvalue & """ id=""" & fieldname & "_e" & """ style=""position: relative; z-index: 100000;"" >"
                    End If
                    controls += "</div>"
                End If
            End If

        Next

        If Table1 Then
            controls += "</td></tr></table>"
        End If


        controls += "</form>"
        controls += "</div>"


        controls += "</body>"
        controls += "</html>"


        ' The page is written first because the browser loads it from this file; each conversion
        ' overwrites the previous output.
        saveTextFile("D:\PrinoZa\PrinoZa\JQuery_Mobile\demos\temp.html", controls)
        ' String.Format has no placeholders here, so the URL is the literal path to the file just
        ' saved.
        WebBrowser1.Url = New Uri(String.Format("file:///D:/PrinoZa/PrinoZa/JQuery_Mobile/demos/temp.html"))
    End Sub


    ''' <summary>
    ''' Builds a standalone XHTML page with inline CSS and script, and renders it directly in the
    ''' browser without writing a file.
    ''' </summary>
    Function ConvertFormToHTML2(nform As String)

        Dim form_header As String
        Dim html As String
        Dim field_count As Integer

        Dim labelname As String
        Dim fieldname As String
        Dim defaultvalue As String
        Dim fieldtype As String

        ' Only the field count is read as a global here; no sorting or visibility settings are
        ' consulted.
        field_count = Val(getValue(-1, -1, "Field_Count", nform))


        html = ""

        html += "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">"
        html += "<html xmlns=""http://www.w3.org/1999/xhtml"">"
        html += "<head>"
        html += "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />"
        html += "<title>Form</title>"
        html += "</head>"
        html += "<style type=""text/css"">"
        html += "div.inputdata{"
        html += "border:thin solid gray;"
        html += "padding:0.1em;"
        html += "margin:0.1em;"
        html += "}"
        html += "div.inputdata label{"
        html += "float:left;"
        html += "margin-right:10px;"
        html += "padding:5px 0;"
        html += "color:gray;"
        html += "}"
        html += "div.inputdata span{"
        html += "display: block;"
        html += "overflow: hidden;"
        html += "}"
        html += "div.inputdata input{"
        html += "width:100%;"
        html += "padding-top:8px;"
        html += "border:none;"
        html += "background:none;"
        html += "}"
        html += ".clear {"
        html += "clear: both;"
        html += "}"
        html += "/*fix dropdown z-index problem. Credit to http://csstips.example/ */"
        html += ".select(-free)"
        html += "{"
        html += "position: absolute;"
        html += "z-index: 10; /*any value*/"
        html += "overflow: hidden; /*must have*/"
        html += "width: 247px; /*must have for any value*/ /*width of area +5*/"
        html += "padding:0.1em;"
        html += "margin:0.1em;"
        html += "}"
        html += ".select-free iframe"
        html += "{"
        html += "display: none; /*sorry for IE5*/"
        html += "display: /**/ block; /*sorry for IE5*/"
        html += "position: absolute; /*must have*/"
        html += "top: 0px; /*must have*/"
        html += "left: 0px; /*must have*/"
        html += "z-index: -1; /*must have*/"
        html += "filter: mask(); /*must have*/"
        html += "width: 3000px; /*must have for any big value*/"
        html += "height: 3000px /*must have for any big value*/;"
        html += "}"
        html += ".select(-free.bd)"
        html += "{"
        html += "padding: 11px;"
        html += "}"
        html += "</style>"
        html += "<script language=""javascript"" type=""text/javascript"">"
        html += "function DropDownTextToBox(objDropdown, strTextboxId) {"
        html += "document.getElementById(strTextboxId).value = objDropdown.options[objDropdown.selectedIndex].value;"
        html += "DropDownIndexClear(objDropdown.id);"
        html += "document.getElementById(strTextboxId).focus();"
        html += "}"
        html += "function DropDownIndexClear(strDropdownId) {"
        html += "if (document.getElementById(strDropdownId) != null) {"
        html += "document.getElementById(strDropdownId).selectedIndex = -1;"
        html += "}"
        html += "}"
        html += "</script>"
        html += "<body>"
        html += "<table width=""100%"" border=""0"">"

        html += "<tr>"
        html += "<td>"

        ' Fields are emitted in stored index order, and each one uses DefaultFieldValue regardless
        ' of its Default flag.
        For i As Integer = 0 To field_count - 1
            labelname = getValue(i, -1, "LabelName", nform)
            fieldname = getValue(i, -1, "FieldName", nform)
            defaultvalue = getValue(i, -1, "DefaultFieldValue", nform)
            fieldtype = getValue(i, -1, "FieldType", nform)

            html += "<div class=""inputdata"">"

            ' The label text serves as both the for attribute and the visible caption.
            html += "<label for=""" & labelname & """> " & labelname & ": </label>"

            If fieldtype = "Text Box" Then
                html += "<span><input type=""text"" name=""" & labelname & """ id=""AccessCode"" value=""" & defaultvalue & """  placeholder=""" & """ /></span>"
            ElseIf fieldtype = "Drop Down Menu" Then
                ' Conditional comments are read only by old Internet Explorer versions, which wrap
                ' the text box in the select-free container styled above.
                html += "<!--[if lte IE 6.5]><div class=""select-free"" id=""dd3""><div class=""bd"" ><![endif]-->"
                html += "<input name=""TextboxExample"" type=""text"" maxlength=""50"" id=""TextboxExample"" tabindex=""2"""
                html += "onchange=""DropDownIndexClear('DropDownExTextboxExample');"" style=""width: 242px;"
                html += "position: absolute; top: 0px; left: 0px; z-index: 2;"" />"
                html += "<!--[if lte IE 6.5]><iframe></iframe></div></div><![endif]-->"
                ' The select sits under the absolutely positioned text box; picking an option
                ' copies its value into the box through DropDownTextToBox.
                html += "<select name=""DropDownExTextboxExample"" id=""DropDownExTextboxExample"" tabindex=""1000"""
                html += "onchange=""DropDownTextToBox(this,'TextboxExample');"" style=""position: absolute;"">"
                ' The options are fixed text and are not read from the field's DL entries.
                html += "<option value=""Value for Item 1"" title=""Title for Item 1"">Item 1</option>"
                html += "<option value=""Value for Item 2"" title=""Title for Item 2"">Item 2</option>"
                html += "<option value=""Value for Item 3"" title=""Title for Item 3"">Item 3</option>"


                html += "</select>"
                html += "<script language=""javascript"" type=""text/javascript"">"
                html += "//Since the first <option> will be preselected the IndexClear function must fire once to clear that out."
                ' The first option starts out selected, so clearing the index once lets picking
                ' that same option later fire onchange.
                html += "DropDownIndexClear(""DropDownExTextboxExample"");"
                html += "</script>"
            End If


            html += "<div class=""clear""></div>"

            html += "</div>"
        Next i

        html += "</td>"
        html += "<td>&nbsp;</td>"
        html += "</tr>"
        html += "</table>"
        html += "</body>"
        html += "</html>"

        ' Assigning DocumentText renders the markup from memory, unlike ConvertFormToHTML, which
        ' goes through a saved file.
        WebBrowser1.DocumentText = html

        ' The page itself is the output, so the returned value is always an empty string.
        Return ""
    End Function


End Class
