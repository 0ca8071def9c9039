Module mdlDSS_Patch2015
    ''' <summary>
    ''' Set to 1 by DSSPatch2015_3. ConvertDatabaseFields runs only while it is 1, then sets it back
    ''' to 0.
    ''' </summary>
    Public ConvertFields As Integer = 0
    ''' <summary>
    ''' One "item=value" setting for findPatch. item is the key without the "F&lt;n&gt;_" prefix,
    ''' e.g. "Mandatory".
    ''' </summary>
    Structure changeFormItem
        ''' <summary>
        ''' Matched in the text as "F&lt;n&gt;_" + item + "=", so it must be the whole key exactly
        ''' as stored, spelling and letter case included. Order, LabelName, DL_0 and the DSS_ keys
        ''' are all set through this one member, so nothing distinguishes layout keys from reporting
        ''' keys.
        ''' </summary>
        Public item As String
        ''' <summary>
        ''' Written between the "=" and the existing line break, or onto a new line after the
        ''' field's last line when the key is missing. An empty string leaves the key with nothing
        ''' after "=", which the BirthDate and Postcode edits use to blank DSS_RefFieldName.
        ''' </summary>
        Public value As String
    End Structure
    ''' <summary>
    ''' A field and the numeric Order ReOrderForm gives it. patchOrder reads only FieldIndex and
    ''' order.
    ''' </summary>
    Structure changeOrderItem
        ''' <summary>
        ''' ReOrderForm sets this only for the first entry of each column and reuses one structure
        ''' variable for all later entries, so those entries carry the earlier name along unchanged.
        ''' </summary>
        Public FieldName As String
        ''' <summary>
        ''' The n of the field's "F&lt;n&gt;_" prefix. isInList compares entries on this value
        ''' alone, so a field appears at most once as long as callers test isInList before adding,
        ''' as ReOrderForm does.
        ''' </summary>
        Public FieldIndex As Integer
        ''' <summary>
        ''' The numeric value written over the field's Order. ReOrderForm fills it by counting down
        ''' from the number of lines on that side of the form, so a last step of the walk can give
        ''' 0.
        ''' </summary>
        Public order As Integer
    End Structure
    ''' <summary>
    ''' Reads the number after "glbField_Count=". The text must contain that line; without it
    ''' IndexOf returns -1 and the next IndexOf throws.
    ''' </summary>
    Function getFieldCount(FormData As String)
        Dim pos1 As Integer = FormData.IndexOf("glbField_Count=")
        ' IndexOf is 0-based and Mid is 1-based. For "glbField_Count=12" plus a line break, "=" is
        ' at 14, so pos1 is 16, the 1-based position of "1"; pos2 is 18, and Mid returns "12".
        pos1 = FormData.IndexOf("=", pos1) + 2
        ' pos2 is the 1-based position of the line break after the number, so pos2 - pos1 is
        ' exactly the digit count. If the key sits on the last line with no break after it,
        ' IndexOf returns -1, pos2 becomes 0 and Mid is handed a negative length, which throws.
        Dim pos2 As Integer = FormData.IndexOf(vbNewLine, pos1) + 1
        ' Val stops at the first character that cannot be part of a number and gives 0 for an
        ' empty piece; with no declared return type the Double it returns comes back as Object.
        Return Val(Mid(FormData, pos1, pos2 - pos1))
    End Function
    ''' <summary>
    ''' Adds a field block to the form text, or swaps out the field's existing block, and returns
    ''' the new text. Every line of strPatch carries the placeholder prefix strInIndex, e.g.
    ''' "F1000_". The placeholder's number has no effect, because it is replaced by the field's real
    ''' prefix.
    ''' </summary>
    Function findFullPatch(FormData As String, fieldName As String, ByRef strPatch As String, strInIndex As String, tableName As String, Optional DontPatchDropList As Boolean = False)
        Dim pos2 As Integer
        Dim pos3 As Integer
        Dim fieldcount As Integer
        Dim fieldPrefix As String
        Dim posFName As Integer
        ' This is a plain substring match, so a fieldName that is the start of a longer field name
        ' also matches that longer field.
        posFName = FormData.IndexOf("FieldName=" + fieldName)
        Dim FieldExists As Boolean = False
        If posFName >= 0 Then
            FieldExists = True
        End If
        ' A new field takes the next free index. Example: glbField_Count=45 means indices 0 to 44
        ' are in use, so the count is stored as 46 and the new block gets prefix F45_.
        If Not FieldExists Then
            ' The count is parsed the same way getFieldCount does it, but inline, because posEnd,
            ' the position of the line break after the digits, is needed again for the splice two
            ' lines down.
            Dim pos1 As Integer = FormData.IndexOf("glbField_Count=")
            pos1 = FormData.IndexOf("=", pos1) + 2
            Dim posEnd As Integer = FormData.IndexOf(vbNewLine, pos1) + 1
            fieldcount = Val(Mid(FormData, pos1, posEnd - pos1))
            fieldcount = fieldcount + 1
            ' Splices the raised count in: Mid up to pos1 - 1 keeps "glbField_Count=", and Mid
            ' from posEnd begins at the old line break, so only the digits change. With
            ' "glbField_Count=45", pos1 is 16 and posEnd is 18, so the line becomes
            ' "glbField_Count=46" and the rest of the text is untouched.
            FormData = Mid(FormData, 1, pos1 - 1) + JStrL(fieldcount) + Mid(FormData, posEnd)
            ' From here on fieldcount is the index the new field takes, which is one below the
            ' stored count, not the count itself.
            fieldcount = fieldcount - 1
        Else
            ' An existing field keeps its index, so only its own lines change and no other field
            ' is renumbered.
            fieldcount = getIndexNumber(FormData, posFName)
        End If
        ' Built from the real index, e.g. index 45 gives "F45_". The patch text's placeholder is
        ' swapped for it further down, and for an existing field the same prefix is what locates
        ' the old block to replace.
        fieldPrefix = "F" + JStrL(fieldcount) + "_"
        ' With an empty strPatch no column is added. Callers pass empty text to cut a field's
        ' block, and only after findIndexInForm found the field, because for a missing field
        ' glbField_Count would still be raised.
        If strPatch.Length > 0 Then
            ' The column is added with no declared type, which SQLite accepts. An existing column
            ' and its data are left as they are.
            If ColumnNameExists(tableName, fieldName) = False Then
                ' The new column takes the form field's own name, so a form field and its table
                ' column share one identifier. tableName must therefore be the table that stores
                ' this form's rows, which is why callers pass the form code or "tclientdetails".
                ExeQuery("ALTER TABLE " & tableName & " ADD " & fieldName, 0)
            End If
        End If
        ' strPatch is ByRef, so the caller's text also comes back carrying the real prefix.
        strPatch = Replace(strPatch, strInIndex, fieldPrefix)
        If FieldExists = False Then
            ' pos2 and pos3 both point at the end of the text, which sends a new block after every
            ' existing field instead of into the middle of the form.
            pos2 = FormData.Length
            pos3 = pos2
        Else
            ' Everything from the first to the last occurrence of this prefix is replaced. A
            ' field's lines must therefore be contiguous, or the lines of any field between them
            ' are lost.
            pos2 = FormData.IndexOf("F" + JStrL(fieldcount) + "_")
            ' LastIndexOf finds the start of the field's last line, and the IndexOf below then
            ' finds the line break ending it, so pos3 ends up as the 0-based carriage return that
            ' closes the block.
            pos3 = FormData.LastIndexOf("F" + JStrL(fieldcount) + "_")
            pos3 = FormData.IndexOf(vbNewLine, pos3)
        End If
        If FieldExists = True Then
            ' Starting at pos3 + 3 skips the old block's final line break, since strPatch ends
            ' with its own.
            findFullPatch = Mid(FormData, 1, pos2 - 1) & vbNewLine & strPatch & Mid(FormData, pos3 + 3)
        Else
            ' A new field is appended after all the existing text.
            findFullPatch = Mid(FormData, 1, pos2 - 1) & vbNewLine & strPatch
        End If
    End Function
    ''' <summary>
    ''' Returns the field number of the line holding pos. The backward search finds the line break
    ''' before that line, and three places on is the first digit after "F". Example: "F12_Order=3"
    ''' gives 12. The line must follow a line break.
    ''' </summary>
    Function getIndexNumber(FormData As String, pos As Integer)
        Dim pos1 As Integer
        ' InStrRev counts from 1 while pos counts from 0, so the backward search starts one
        ' character before the match and returns the 1-based position of the carriage return in
        ' front of the line.
        pos1 = InStrRev(FormData, vbNewLine, pos)
        ' Val takes the digits and stops at the underscore after them; CInt then turns the Double
        ' that Val returns into an Integer for the callers that compare indexes.
        Return CInt(Val(Mid(FormData, pos1 + 3)))
    End Function
    ''' <summary>
    ''' Returns the text after "F&lt;Index&gt;_&lt;Item&gt;=" up to the line break, or "" when the
    ''' line is missing. The value must be followed by a line break.
    ''' </summary>
    Function getValue(FormData As String, Index As Integer, Item As String)
        ' The key carries "F", the number and "_", so field 1 never matches field 11's lines:
        ' "F11_" contains no "F1_". If a key appears twice on one field, the first line in the
        ' text is the one read.
        Dim intPos As Integer = FormData.IndexOf("F" + JStrL(Index) + "_" + Item + "=")
        If intPos >= 0 Then
            intPos = FormData.IndexOf("=", intPos)
            Dim intPos2 As Integer = FormData.IndexOf(vbNewLine, intPos)
            ' Mid starts one character past "=" in 1-based terms and takes everything up to the
            ' break. Example: in "F3_Order=12" plus a line break, "=" is at 8 and the break at 11,
            ' so Mid(FormData, 10, 2) returns "12".
            Return Mid(FormData, intPos + 2, intPos2 - intPos - 1)
        Else
            ' An empty string is what callers get for a missing key; Val turns it into 0 and
            ' strBool into False, so a missing Order sorts as 0 and a missing RightSide counts as
            ' the left column.
            Return ""
        End If
    End Function
    ''' <summary>
    ''' True when any placed entry has this field index. It is a plain linear scan, called on every
    ''' step of both column walks in ReOrderForm and inside both loops of findNextField, so its cost
    ''' grows with the number of fields already placed.
    ''' </summary>
    Function isInList(index As Integer, changeList As List(Of changeOrderItem))
        ' An empty list skips the loop and returns False, so nothing counts as placed before the
        ' first entry is added.
        For i = 0 To changeList.Count - 1
            If changeList.Item(i).FieldIndex = index Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Only the exact text "True" is true; "true", "1" and "" are false.
    ''' </summary>
    Function strBool(nBool As String)
        If nBool = "True" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the index of the field that comes after index in the given column. First it tries a
    ''' field whose Order is "&lt;name&gt;_+1". Failing that, it takes a field with a numeric Order
    ''' on the same side that is not yet in changeList, counting down from Order. The result is then
    ''' rewound to the first of any fields linked before it with "_-1".
    ''' </summary>
    Function findNextField(FormData As String, index As Integer, RigtSide As Boolean, Order As Integer, changeList As List(Of changeOrderItem))
        ' indexZ keeps the field the search started from, so the backward chain walk at the end
        ' stops if it ever arrives back at that field instead of circling.
        Dim indexZ As Integer = index
        Dim FieldName As String = getValue(FormData, index, "FieldName")
        Dim pos As Integer
        Dim nIndex As Object
        Dim nextField As Integer
        Dim Found As Boolean
        ' FindNeigbour returns index itself when no field links to it with "_+1".
        nIndex = FindNeigbour(FormData, index, FieldName, 1, Found)
        ' FindNeigbour handed back the same index, which means no field names this one with "_+1",
        ' so the next field has to be found by its numeric Order instead.
        If index = nIndex Then
            Do
                ' Both candidates are reset on every pass, so a value found at a higher Order is
                ' not reused when the current Order has no match.
                Dim IndexR As Integer = -1
                Dim IndexL As Integer = -1
                ' Only the first two fields with this numeric Order are looked at, one per side. A
                ' third field with the same value is never reached.
                pos = FormData.IndexOf("Order=" + JStrL(Order) + vbNewLine)
                If pos >= 0 Then
                    ' IndexR is simply the first match in text order; it is accepted below only if
                    ' its RightSide value matches the column being walked.
                    IndexR = getIndexNumber(FormData, pos)
                End If
                ' Searching again from three characters past the first hit finds the next line
                ' with the same Order value, whichever side that field is on.
                pos = FormData.IndexOf("Order=" + JStrL(Order) + vbNewLine, pos + 3)
                If pos >= 0 Then
                    IndexL = getIndexNumber(FormData, pos)
                End If
                ' No field holds this Order value, so index is left unchanged and the loop goes on
                ' to the next lower value.
                If IndexR = -1 And IndexL = -1 Then
                    pos = -1
                ElseIf IndexR <> -1 And strBool(getValue(FormData, IndexR, "RightSide")) = RigtSide Then
                    index = IndexR
                ElseIf IndexL <> -1 And strBool(getValue(FormData, IndexL, "RightSide")) = RigtSide Then
                    index = IndexL
                End If
                ' The scan stops at the first candidate not yet placed, or when Order reaches 0.
                ' If nothing matched, index stays as it was.
                Order = Order - 1
            Loop Until isInList(index, changeList) = False Or Order = 0
        Else
            ' A field whose Order is "<name>_+1" comes directly after this one, so it is chosen
            ' without looking at any numbers.
            index = nIndex
        End If
        ' The name is read again from the chosen index, because only FindNeigbour updates it ByRef
        ' and the numeric branch leaves it at the name of the field the search started from.
        FieldName = getValue(FormData, index, "FieldName")
        ' Walks the "_-1" chain from the candidate. A field whose Order is "<name>_-1" must come
        ' before it, so the earliest such field not yet placed is returned. The walk stops on
        ' returning to the start field, on a field already placed, or when no link is found.
        Do
            ' nextField trails index by one step, so when the walk stops it holds the last field
            ' reached before the stopping point.
            nextField = index
            index = FindNeigbour(FormData, index, FieldName, -1, Found)
        Loop Until index = indexZ Or isInList(index, changeList) = True Or Found = False
        ' Example: candidate C, and an unplaced field D whose Order is "<C>_-1". The first step
        ' moves to D; the second finds nothing before D, so the loop ends and D is returned. Had D
        ' already been placed, the loop would stop after the first step and C would come back.
        index = nextField
        Return index
    End Function
    ''' <summary>
    ''' Finds the field whose Order points at FieldName: "&lt;FieldName&gt;_+1" for Direction 1 (the
    ''' field just after it), otherwise "_-1" (the field just before it). On success it returns that
    ''' field's index and changes FieldName ByRef to its name, so repeated calls walk a chain.
    ''' Otherwise found is False and index comes back unchanged.
    ''' </summary>
    Function FindNeigbour(FormData As String, index As Integer, ByRef FieldName As String, Direction As Integer, ByRef found As Boolean)
        Dim pos As Integer
        Dim nIndex As Object
        Dim strDirection As String
        If Direction = 1 Then
            strDirection = "_+1"
        Else
            strDirection = "_-1"
        End If
        ' The search looks for "Order=" followed by the name and direction anywhere in the text,
        ' and the first hit wins; a second field pointing at the same name is never reached from
        ' here.
        pos = FormData.IndexOf("Order=" & FieldName & strDirection)
        ' Handing back the index unchanged with found False is the signal callers rely on:
        ' findNextField compares the result with index, and the backward walk in ReOrderForm ends
        ' once the index stops changing.
        If pos = -1 Then
            found = False
            Return index
        End If
        ' The field number comes from the line that holds the matching Order value, which is the
        ' neighbour's own Order line.
        nIndex = getIndexNumber(FormData, pos)
        ' A field that points at itself counts as not found, which ends a walk instead of
        ' repeating the same index.
        If nIndex <> index Then
            index = nIndex
            ' Moving FieldName on to the found field lets the next call look for the field after
            ' or before it, which is how both chain walks advance one link at a time.
            FieldName = getValue(FormData, nIndex, "FieldName")
            found = True
            Return index
        Else
            found = False
            Return index
        End If
    End Function

    ''' <summary>
    ''' Turns the layout into plain numeric Order values, counted down per column so that higher
    ''' numbers come first. Example: three left-hand fields get 3, 2 and 1. Relative "_+1" and "_-1"
    ''' orders are followed by findNextField to fix the sequence. Fields that are never reached keep
    ''' their old Order.
    ''' </summary>
    Function ReOrderForm(FormData As String)
        ' Highest numeric Order among the left-side lines. Every findNextField call for the left
        ' column receives it as the value to scan down from.
        Dim founded As Integer = 0
        ' Highest numeric Order among the right-side lines, used the same way for the right
        ' column.
        Dim founderR As Integer = 0
        ' Number of RightSide=False lines. It becomes the Order of the first left field and also
        ' sets how many steps the left walk takes.
        Dim countera As Integer = 0
        ' Number of RightSide=True lines, used the same way for the right column.
        Dim counterr As Integer = 0
        Dim fIndexR As Integer = 0
        ' Left field with the highest numeric Order. It starts at 0 and stays 0 when no left field
        ' has a positive number, so the walk then begins at field 0.
        Dim fIndexL As Integer = 0
        Dim pos2 As Integer = 0
        Dim fieldIndex As Integer
        Dim value As Integer
        Dim pos As Integer = 0
        Dim FieldName As String
        Dim Order As Integer
        Dim fData As String
        Dim Found As Boolean

        ' Counts every line with RightSide=False, deleted fields included, and finds the left
        ' field with the highest numeric Order. Val of a relative order such as "f_..._+1" is 0,
        ' so such a field is never picked here. If no left field has a positive number, fIndexL
        ' stays 0.
        Do While (pos >= 0)
            pos = FormData.IndexOf("RightSide=False", pos)
            If pos >= 0 Then
                fieldIndex = getIndexNumber(FormData, pos)
                ' Val reads the leading number of the Order value; an empty, missing or relative
                ' value yields 0 and can never beat founded, which also starts at 0.
                value = Val(getValue(FormData, fieldIndex, "Order"))
                If value > founded Then
                    founded = value
                    fIndexL = fieldIndex
                End If
                countera = countera + 1
                ' Steps one character on, so the next IndexOf finds the following line.
                pos = pos + 1
            End If
        Loop

        ' Resets the search start, so the right-side scan covers the whole text and not only what
        ' follows the last left-side hit.
        pos = 0
        ' Same count and top field, for the right-hand column.
        Do While (pos >= 0)
            pos = FormData.IndexOf("RightSide=True", pos)
            If pos >= 0 Then
                fieldIndex = getIndexNumber(FormData, pos)
                value = Val(getValue(FormData, fieldIndex, "Order"))
                If value > founderR Then
                    founderR = value
                    fIndexR = fieldIndex
                End If
                counterr = counterr + 1
                pos = pos + 1
            End If
        Loop
        Dim indexPrev As Integer
        ' The walk starts from the name of the top left field, and FindNeigbour moves this name
        ' back along any "_-1" links it finds.
        FieldName = getValue(FormData, fIndexL, "FieldName")
        ' Each step follows a "_-1" link, and FindNeigbour moves FieldName along with it. The loop
        ' ends once no further link is found and the index stops changing.
        Do
            indexPrev = fIndexL
            ' Each call returns the field named "<current>_-1", or the same index when there is
            ' none, which ends the loop. Example: top field A and field B whose Order is "<A>_-1"
            ' give one step to B; B has no such link, so the walk stops at B and B is numbered
            ' first.
            fIndexL = FindNeigbour(FormData, fIndexL, FieldName, -1, Found)
        Loop Until indexPrev = fIndexL
        ' Collects the new Order of every field placed in either column; findNextField and
        ' isInList read it to skip fields already placed, and patchOrder writes it out at the end.
        Dim changeList As New List(Of changeOrderItem)
        Dim ordItem As changeOrderItem
        ' Count starts at the left line count and is lowered once before each step of the walk
        ' below.
        Dim Count As Integer = countera
        Dim findex As String = ""
        ' The top field gets the column's count as its Order, and each following field gets one
        ' less.
        If countera > 0 Then
            ' This is the name left by the backward walk, i.e. the first field of the left column
            ' once any "_-1" links have been followed.
            ordItem.FieldName = FieldName
            ordItem.order = Count
            ordItem.FieldIndex = fIndexL
            changeList.Add(ordItem)
            findex = findex & FieldName & vbNewLine
            ' Count drops before each step, so with 3 left lines the top field gets 3 and the next
            ' two get 2 and 1. The third step then finds only placed fields and adds nothing,
            ' unless a field not yet placed turns up, which would get 0.
            For i = 0 To countera - 1
                Count = Count - 1
                ' founded is passed on every step, so each call scans down from the top Order and
                ' skips fields already in changeList. Example: left Orders 5, 4 and 3 with the
                ' field at 5 placed; the call returns the field at 4.
                fIndexL = findNextField(FormData, fIndexL, False, founded, changeList)
                FieldName = getValue(FormData, fIndexL, "FieldName")
                ' A field returned a second time is not added again, but Count still drops, so the
                ' numbers can have gaps.
                If isInList(fIndexL, changeList) = False Then
                    findex = findex & FieldName & vbNewLine
                    ordItem.FieldIndex = fIndexL
                    ordItem.order = Count
                    changeList.Add(ordItem)
                End If
            Next
        End If

        ' The right column is numbered on its own, again counting down from counterr.
        If counterr > 0 Then
            ' Only the text collector is reset; changeList keeps the left entries, which count as
            ' placed while the right column is walked.
            findex = ""
            Count = counterr
            ordItem.FieldName = FieldName
            ordItem.order = Count
            ' The right column starts from its highest numeric Order as found; no "_-1" walk is
            ' run first, as is done for the left column.
            ordItem.FieldIndex = fIndexR
            changeList.Add(ordItem)
            findex = findex & FieldName & vbNewLine
            For i = 0 To counterr - 1
                Count = Count - 1
                ' founderR plays the part founded has for the left column: every step rescans the
                ' right side from its top Order downward.
                fIndexR = findNextField(FormData, fIndexR, True, founderR, changeList)
                FieldName = getValue(FormData, fIndexR, "FieldName")
                If isInList(fIndexR, changeList) = False Then
                    findex = findex & FieldName & vbNewLine
                    ordItem.FieldIndex = fIndexR
                    ordItem.order = Count
                    changeList.Add(ordItem)
                End If
            Next
        End If
        ' Only fields in changeList get a new Order.
        FormData = patchOrder(FormData, changeList)
        Return FormData
    End Function
    ''' <summary>
    ''' Writes each item's numeric Order into its field. A current Order value is replaced; a field
    ''' with no Order line gets one added after its last line.
    ''' </summary>
    Function patchOrder(FormData As String, changeList As List(Of changeOrderItem))
        Dim fieldprefix As String
        Dim pos As Integer
        Dim pos2 As Integer
        Dim pos3 As Integer
        For Each item In changeList
            ' The field's prefix, e.g. FieldIndex 7 gives "F7_".
            fieldprefix = "F" + JStrL(item.FieldIndex) + "_"
            ' LastIndexOf finds the start of the field's last line; pos is used only when an Order
            ' line has to be added after it.
            pos = FormData.LastIndexOf(fieldprefix)
            ' This is the line break at the end of the field's last line; a new Order line goes
            ' right after it.
            pos = FormData.IndexOf(vbNewLine, pos)
            ' The prefix plus "Order=" finds this field's own Order line and no other field's,
            ' since the prefix includes the field number.
            pos2 = FormData.IndexOf(fieldprefix & "Order=")
            ' A field that already has an Order line gets the value replaced in place; the else
            ' branch appends a new line instead.
            If pos2 >= 0 Then
                pos2 = FormData.IndexOf("=", pos2)
                ' Example: in "F7_Order=f_abc_+1" plus a line break, "=" is at 8 and the break at
                ' 17. The splice keeps the first 9 characters, then the new number, then the text
                ' from the old break on, so the relative value is gone.
                pos3 = FormData.IndexOf(vbNewLine, pos2)
                ' Keeps everything up to and including "=", plus the old line break after the
                ' value.
                FormData = Mid(FormData, 1, pos2 + 1) + JStrL(item.order) + Mid(FormData, pos3 + 1)
            Else
                ' pos is the carriage return ending the field's last line. Mid up to pos + 2 keeps
                ' it together with the line feed, so the new Order line starts a line of its own,
                ' and the rest of the text resumes at pos + 3.
                FormData = Mid(FormData, 1, pos + 2) + fieldprefix + "Order=" + JStrL(item.order) + vbNewLine + Mid(FormData, pos + 3)
            End If
        Next
        Return FormData
    End Function
    ''' <summary>
    ''' Sets item=value lines on the field named fieldName. An existing line gets its value
    ''' replaced; a missing one is added after the field's last line. If the name is not in the
    ''' text, Found is False and the text comes back unchanged; most callers ignore Found. Values
    ''' must not contain a line break.
    ''' </summary>
    Function findPatch(FormData As String, fieldName As String, changeList As List(Of changeFormItem), ByRef Found As Boolean)
        ' Found starts True and is cleared only when the field name is not in the text at all.
        Found = True
        Dim pos2 As Integer
        ' A plain substring search, as in findFullPatch, so the first field whose name begins with
        ' fieldName is the one patched.
        Dim pos As Integer = FormData.IndexOf("FieldName=" & fieldName)
        Dim pos3 As Integer
        Dim pos4 As Integer
        Dim findex As String
        Dim nPos As Integer
        Dim nPos2 As Integer
        ' Without the name nothing is edited and the text comes back exactly as it was passed in.
        If pos = -1 Then
            Found = False
            findPatch = FormData
            Exit Function
        End If
        ' pos3 is the 1-based carriage return before the FieldName line, so the digits after "F"
        ' start three places on, as in getIndexNumber.
        pos3 = InStrRev(FormData, vbNewLine, pos)
        ' Val reads the digits after "F" and stops at the underscore, e.g. 12 from
        ' "F12_FieldName=...".
        pos4 = Val(Mid(FormData, pos3 + 3))

        ' The field's prefix, e.g. "F12_", used both to find existing keys and to begin any added
        ' lines.
        findex = "F" + JStrL(pos4) + "_"
        For Each item In changeList
            ' The field's end is looked up again for each item, because an added line moves it.
            pos2 = FormData.LastIndexOf("F" + JStrL(pos4) + "_")
            ' pos2 is the 0-based carriage return at the end of the field's last line; the
            ' added-line splice below relies on that line ending with a break.
            pos2 = FormData.IndexOf(vbNewLine, pos2)

            ' Anchoring on "F<n>_" plus the item plus "=" keeps "Mandatory" from matching
            ' "DSS_Mandatory" and "Default" from matching "DefaultValue".
            nPos = FormData.IndexOf(findex & item.item & "=")
            ' An existing key is edited in place and a missing one is appended after the field's
            ' last line, so item order in the list decides the order of added lines.
            If nPos >= 0 Then
                nPos = FormData.IndexOf("=", nPos)
                nPos2 = FormData.IndexOf(vbNewLine, nPos)
                ' Same splice as patchOrder: the text through "=", the new value, then the text
                ' from the old line break on.
                FormData = Mid(FormData, 1, nPos + 1) & item.value & Mid(FormData, nPos2 + 1)
            Else
                ' The new line goes right after the line break of the field's last line.
                FormData = Mid(FormData, 1, pos2 + 2) & findex & item.item & "=" & item.value & vbNewLine & Mid(FormData, pos2 + 3)
            End If
        Next
        Return FormData
    End Function
    ''' <summary>
    ''' Closes the gap left by a removed field block: glbField_Count drops by one and every later
    ''' prefix moves down one. Example: removing F44 from a 60-field form stores 59 and renames F45_
    ''' to F44_, and so on up to F59_ becoming F58_. The block must already be gone, or its lines
    ''' merge with the renamed F45 lines.
    ''' </summary>
    Function updateIndexes(FormData As String, index_find As Integer)
        Dim pos As Integer
        Dim pos2 As Integer
        Dim fcount As Integer
        ' Reads the stored count the same way getFieldCount does, keeping pos and pos2 for the
        ' splice that writes the lowered count back.
        pos = FormData.IndexOf("glbField_Count=")
        pos = FormData.IndexOf("=", pos) + 2
        pos2 = FormData.IndexOf(vbNewLine, pos) + 1
        fcount = Val(Mid(FormData, pos, pos2 - pos))
        fcount = fcount - 1
        ' The count line is rewritten before the renames; the loop below then runs up to the new
        ' count, which equals the highest index in use before the removal.
        FormData = Mid(FormData, 1, pos - 1) + JStrL(fcount) + Mid(FormData, pos2)
        ' The loop must run upward. Going downward, F59_ would become F58_ and then be moved again
        ' together with the real F58_ lines.
        For i = index_find + 1 To fcount
            ' Replace works on the whole text, so a value that happens to contain such a prefix is
            ' renumbered too.
            FormData = Replace(FormData, "F" + JStrL(i) + "_", "F" + JStrL(i - 1) + "_")
        Next
        Return FormData
    End Function

    ''' <summary>
    ''' Only id is kept from the stored form; its text is replaced by the file's contents before
    ''' saving.
    ''' </summary>
    Sub ManualPatchClientDetails()
        ' The id checked below comes from the GetClientDetails call; the form text that call
        ' returns is discarded and replaced by the file's contents.
        Dim id As Long
        Dim FormData As String = GetClientDetails(id)
        ' Opens a fixed local text file; File.OpenText throws if the file is missing, and nothing
        ' here catches that.
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText("D:\Code.txt")
        FormData = sr.ReadToEnd
        sr.Close()
        ' A value of -1 means no client details row was found, and then nothing is saved.
        If id <> -1 Then
            ' The save every routine here uses: clear pending tform inputs, add the text as the
            ' data column, then update the row with this id.
            InputClear("tform")
            InputAdd(FormData, "data", 2, True)
            InputUpdate(id, False, 0)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the whole line that starts at dFind with "dFind=Data". If dFind is missing, or no
    ''' line break follows it, the text is returned unchanged.
    ''' </summary>
    Function ReplaceGLB(FormData As String, dFind As String, Data As String)
        ' dFind is searched anywhere in the text, not only at a line start, so the first place it
        ' appears decides which line is replaced.
        Dim pos1 = FormData.IndexOf(dFind)
        If pos1 > -1 Then
            Dim pos2 = FormData.IndexOf(vbNewLine, pos1)
            If pos2 > -1 Then
                ' OldData runs from dFind up to the character before the line break. Example: with
                ' "glbX=1" at 0 and the break at 6, Mid(FormData, 1, 6) gives "glbX=1", and that
                ' text becomes "glbX=" followed by Data.
                Dim OldData As String = Mid(FormData, pos1 + 1, pos2 - pos1)
                ' Replace swaps every copy of the old line, not only the first.
                FormData = Replace(FormData, OldData, dFind & "=" & Data)
                Return FormData
            End If
        End If
        Return FormData
    End Function

    ''' <summary>
    ''' Below 2.506, fills in the reporting settings of the accommodation type field in client
    ''' details.
    ''' </summary>
    Sub PatchFormNew() 'Patch created 01/12/2015
        Dim fcount As Integer
        Dim id As Long
        Dim FormData As String
        Dim ChangeData As changeFormItem
        Dim changeListTmp As List(Of changeFormItem)
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Insert As String
        Dim Found As Boolean
        Dim Ok As Boolean

        ' VB's And does not short-circuit, so all three checks run.
        If gVersionDatabase < 2.506 And CheckTableExsists("tform", 0) And CheckTableExsists("tclientdetails", 0) Then
            changeListTmp = New List(Of changeFormItem)
            ' Client details is loaded by its table name through GetServiceForm, and id then
            ' decides whether there is a row to save to.
            FormData = GetServiceForm(id, "tclientdetails")
            changeListTmp.Clear()
            ' The six keys are applied in list order by findPatch: keys already on the field get
            ' the new values, and missing ones are added after its last line.
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "AccommodationType"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = "AccommodationType"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "FieldDelete"
            ChangeData.value = "0"
            ' FieldDelete=0 and Official=1 are written along with the DSS_ settings. Found is not
            ' checked afterwards, so the save runs even when the field is absent and the text is
            ' unchanged.
            changeListTmp.Add(ChangeData)
            'Start Accomodation Type
            FormData = findPatch(FormData, "f_cb03495ac9ecd", changeListTmp, Found)
            'Replace Form Data
            If id <> -1 Then
                ' Reached only when a form was found. Saves the patched text into that tform row,
                ' then reloads the form.
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
                ' ReloadForm runs only after the save, with the same table name that was used to
                ' load the form.
                ReloadForm("tclientdetails")
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when the named activity, or any activity if Activity is empty, lists the requirement
    ''' code. Activities without a requirement list are skipped.
    ''' </summary>
    Function CheckActivitySpecificRequirement(nRequirement As String, Optional Activity As String = "")
        Dim pOA As OutletActivity
        Dim pARq As ActivitySpecificRequirement
        ' Walks every loaded activity in list order; the first matching code returns True at once.
        For Each pOA In OutletActivityOrgList
            ' Or evaluates both comparisons, while AndAlso skips any activity whose requirement
            ' list is Nothing before the inner loop could touch it.
            If (Activity.Length = 0 Or Activity = pOA.ActivityName) AndAlso IsNothing(pOA.ActivitySpecificRequirements) = False Then
                For Each pARq In pOA.ActivitySpecificRequirements
                    If nRequirement = pARq.Code Then
                        Return True
                    End If
                Next
            End If
        Next
        ' False when no activity matches, including when OutletActivityOrgList is empty.
        Return False
    End Function
    ''' <summary>
    ''' Same test, keyed by activity ID instead of name.
    ''' </summary>
    Function CheckActivitySpecificRequirementByID(nRequirement As String, ActivityID As Long)
        Dim pOA As OutletActivity
        Dim pARq As ActivitySpecificRequirement
        For Each pOA In OutletActivityOrgList
            ' The ID must match exactly; unlike the name version, no empty or zero value matches
            ' every activity.
            If ActivityID = pOA.ID AndAlso IsNothing(pOA.ActivitySpecificRequirements) = False Then
                For Each pARq In pOA.ActivitySpecificRequirements
                    If nRequirement = pARq.Code Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The first activity with this name decides; an unknown name gives False.
    ''' </summary>
    Function CheckActivityIsAgdType(Activity As String)
        Dim pOA As OutletActivity
        For Each pOA In OutletActivityOrgList
            If Activity = pOA.ActivityName Then
                ' Returns whatever IsAgdType holds for the first activity with this name; any
                ' later activity with the same name is not looked at.
                Return pOA.IsAgdType
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' An empty Activity or ServiceType matches every activity or service type.
    ''' </summary>
    Function CheckServiceTypeSpecificRequirement(nRequirement As String, Optional Activity As String = "", Optional ServiceType As String = "")
        Dim pOA As OutletActivity
        Dim pST As ServiceType
        Dim pStsr As ServiceTypeSpecificRequirement
        For Each pOA In OutletActivityOrgList
            ' AndAlso skips activities without a ServiceList before the loop over their service
            ' types.
            If (Activity.Length = 0 Or Activity = pOA.ActivityName) AndAlso IsNothing(pOA.ServiceList) = False Then
                For Each pST In pOA.ServiceList
                    If ServiceType.Length = 0 Or ServiceType = pST.Name Then
                        For Each pStsr In pST.ServiceTypeSpecificRequirements
                            If nRequirement = pStsr.Code Then
                                Return True
                            End If
                        Next
                    End If
                Next
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds or re-enables the client and service form fields that the loaded outlet activities
    ''' require. A field that already exists is not inserted again; it is undeleted and made
    ''' mandatory.
    ''' </summary>
    Sub AddFieldsIfRequired()
        ' With no activities loaded nothing is read or saved.
        If OutletActivityOrgList.Count = 0 Then
            Exit Sub
        End If
        Dim fcount As Integer
        Dim id As Long
        Dim FormData As String
        Dim ChangeData As changeFormItem
        Dim changeListTmp As List(Of changeFormItem)
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Insert As String
        Dim Found As Boolean
        Dim Ok As Boolean
        Dim ReFormat As Boolean = False

        ' One change list is cleared and refilled before each edit, so no item carries over from
        ' the step before.
        changeListTmp = New List(Of changeFormItem)

        ' Ok gates the save below. It is set by the accommodation patch and by the insert
        ' branches, not by the branches that only edit an existing field.
        Ok = False
        ' Client details is read once here; the three client steps below all work on this one
        ' text, which is saved once after them.
        FormData = GetServiceForm(id, "tclientdetails")
        ' No activity name is passed, so the requirement counts when any loaded activity lists it.
        If CheckActivitySpecificRequirement("ACCOMMODATIONTYPE") = True Then
            ' Ok is set before findPatch runs, so the form is saved even when Found comes back
            ' False and the text is unchanged.
            Ok = True
            changeListTmp.Clear()
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "AccommodationType"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = "AccommodationType"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "FieldDelete"
            ChangeData.value = "0"
            changeListTmp.Add(ChangeData)
            'Start Accomodation Type
            FormData = findPatch(FormData, "f_cb03495ac9ecd", changeListTmp, Found)
        End If
        If CheckActivitySpecificRequirement("DVACARDSTATUS") = True Then
            ' With the field already present, the else branch runs instead of a second insert.
            If FormData.IndexOf("_FieldName=f_10c97b1e5d2582") = -1 Then
                Dim Insert2 As String
                Ok = True
                Insert2 = ""
                Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                Insert2 = Insert2 & "F1000_LabelName=DVA Card Status" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldName=f_10c97b1e5d2582" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldType=Drop Down Menu" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Format=Alphanumeric" & vbNewLine
                ' Placed directly after Household Composition; ReOrderForm then gives it a number.
                Insert2 = Insert2 & "F1000_Order=f_cd185af47c980_+1" & vbNewLine
                Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Mandatory=True" & vbNewLine
                Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                Insert2 = Insert2 & "F1000_FixedList=True" & vbNewLine
                Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_FieldName=DVACardStatus" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_RefFieldName=DVACardStatus" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                ' "F1000_" is a placeholder that findFullPatch swaps for the field's real prefix.
                FormData = findFullPatch(FormData, "f_10c97b1e5d2582", Insert2, "F1000_", "tclientdetails")
                ' Runs straight after the insert, so this field's relative Order is already a
                ' number before the next step adds another field naming the same anchor.
                FormData = ReOrderForm(FormData)
            Else
                ' Only the deleted flag and Mandatory change here; this edit reaches the database
                ' only if another step in this client-details part set Ok.
                changeListTmp.Clear()
                ChangeData.item = "FieldDelete"
                ChangeData.value = "0"
                changeListTmp.Add(ChangeData)
                ChangeData.item = "Mandatory"
                ChangeData.value = "True"
                changeListTmp.Add(ChangeData)
                FormData = findPatch(FormData, "f_10c97b1e5d2582", changeListTmp, Found)
            End If
        End If
        If CheckActivitySpecificRequirement("HASCARER") = True Then
            If FormData.IndexOf("_FieldName=f_10c97c677eb1dd") = -1 Then
                Dim Insert2 As String
                Ok = True
                Insert2 = ""
                Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                Insert2 = Insert2 & "F1000_LabelName=Has Carer" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldName=f_10c97c677eb1dd" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldType=Check Box" & vbNewLine
                Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Format=Decimal" & vbNewLine
                ' Uses the same anchor as the DVA card field. If that field was added above and
                ' reached by ReOrderForm, its Order is already a number, so this is the field
                ' FindNeigbour finds for the anchor and it lands straight after it.
                Insert2 = Insert2 & "F1000_Order=f_cd185af47c980_+1" & vbNewLine
                Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Mandatory=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                Insert2 = Insert2 & "F1000_FixedList=False" & vbNewLine
                Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_Mandatory=2" & vbNewLine
                Insert2 = Insert2 & "F1000_DSS_Data_Type=boolean" & vbNewLine
                FormData = findFullPatch(FormData, "f_10c97c677eb1dd", Insert2, "F1000_", "tclientdetails")
                FormData = ReOrderForm(FormData)
            Else
                changeListTmp.Clear()
                ChangeData.item = "FieldDelete"
                ChangeData.value = "0"
                changeListTmp.Add(ChangeData)
                ChangeData.item = "Mandatory"
                ChangeData.value = "True"
                changeListTmp.Add(ChangeData)
                FormData = findPatch(FormData, "f_10c97c677eb1dd", changeListTmp, Found)
            End If
        End If
        'Replace Form Data
        If id <> -1 And Ok = True Then
            InputClear("tform")
            InputAdd(FormData, "data", 2, True)
            InputUpdate(id, False, 0)
            ' Client details is reloaded only when it was saved.
            ReloadForm("tclientdetails")
        End If

        Dim OKFB As String = ""
        ' The form code is also the table name for any new column and the name given to
        ' ReloadForm, so one variable keeps all three in step.
        Dim FormIDCode As String
        ' Pass 0 patches cid_10370a6531f260 for any activity. Pass 1 patches cid_c4f8151a57020 and
        ' checks only the Emergency Relief activity. Ok starts False on each pass.
        For ix = 0 To 1
            Ok = False
            If ix = 1 Then
                ' Only the Emergency Relief activity counts for the second form, so its fields
                ' depend on that activity's service types alone.
                OKFB = "Financial Crisis and Material Aid - Emergency Relief"
                FormIDCode = "cid_c4f8151a57020"
                ' id is reloaded on each pass, so each pass saves to its own form's row and never
                ' to the other's.
                FormData = GetServiceForm(id, "cid_c4f8151a57020")
            Else
                OKFB = ""
                FormIDCode = "cid_10370a6531f260"
                FormData = GetServiceForm(id, "cid_10370a6531f260")
            End If
            ' An empty OKFB makes the check match every activity.
            If CheckServiceTypeSpecificRequirement("WORKSHOP", OKFB) = True Then
                ' The search includes "_FieldName=", so it matches the field's own FieldName line
                ' and not an Order value that merely names it, such as "f_10c97f4ef459a3_+1".
                If FormData.IndexOf("_FieldName=f_10c97f4ef459a3") = -1 Then
                    Dim Insert2 As String
                    Insert2 = ""
                    Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                    Insert2 = Insert2 & "F1000_LabelName=Money Business Community Education Workshop" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldName=f_10c97f4ef459a3" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldType=Drop Down Menu" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Format=Alphanumeric" & vbNewLine
                    ' Each pass anchors the new field on a field of its own form. If that anchor
                    ' is missing from the form, ReOrderForm never reaches the new field and its
                    ' Order stays relative.
                    If ix = 0 Then
                        Insert2 = Insert2 & "F1000_Order=f_10374a57a225bf_+1" & vbNewLine
                    Else
                        Insert2 = Insert2 & "F1000_Order=f_c4f7f91202620_+1" & vbNewLine
                    End If
                    Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Mandatory=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_FixedList=True" & vbNewLine
                    Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_FieldName=MoneyBusinessCommunityEducationWorkshop" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_RefFieldName=MoneyBusinessCommunityEducationWorkshop" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                    FormData = findFullPatch(FormData, "f_10c97f4ef459a3", Insert2, "F1000_", FormIDCode)
                    FormData = ReOrderForm(FormData)
                    Ok = True
                Else
                    changeListTmp.Clear()
                    ChangeData.item = "FieldDelete"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "Mandatory"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    FormData = findPatch(FormData, "f_10c97f4ef459a3", changeListTmp, Found)
                End If
            End If
            If CheckServiceTypeSpecificRequirement("ASSISTANCEMINUTES", OKFB) = True Then
                ' Inserted only on pass 1. On pass 0 a missing field falls to the else branch,
                ' where findPatch finds nothing and leaves the text as it is.
                If FormData.IndexOf("_FieldName=f_10374a57a225bf") = -1 And ix = 1 Then
                    Dim Insert2 As String
                    Ok = True
                    Insert2 = ""
                    Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                    Insert2 = Insert2 & "F1000_LabelName=Session Length (Minutes)" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldName=f_10374a57a225bf" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldType=Text Box" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Format=Decimal" & vbNewLine
                    If ix = 0 Then
                        Insert2 = Insert2 & "F1000_Order=f_10374a57a225bf_+1" & vbNewLine
                    Else
                        Insert2 = Insert2 & "F1000_Order=f_c4f7f91202620_+1" & vbNewLine
                    End If
                    Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Mandatory=True" & vbNewLine
                    Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_FixedList=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_FieldName=TimeMinutes" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                    ' The edit branch below writes the same DefaultFieldValue and DefaultValue
                    ' pair, so a new field and an existing one end with matching values.
                    Insert2 = Insert2 & "F1000_DefaultFieldValue=5" & vbNewLine
                    Insert2 = Insert2 & "F1000_DefaultValue=True" & vbNewLine
                    FormData = findFullPatch(FormData, "f_10374a57a225bf", Insert2, "F1000_", FormIDCode)
                    FormData = ReOrderForm(FormData)
                Else
                    changeListTmp.Clear()
                    ChangeData.item = "FieldDelete"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "Mandatory"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultFieldValue"
                    ChangeData.value = "5"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultValue"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    FormData = findPatch(FormData, "f_10374a57a225bf", changeListTmp, Found)
                End If
            End If
            If CheckServiceTypeSpecificRequirement("ASSISTANCEQUANTITY", OKFB) = True Then
                ' Inserted on either pass when missing, anchored the same way as the workshop
                ' field.
                If FormData.IndexOf("_FieldName=f_c4f7f1e2555a0") = -1 Then
                    Dim Insert2 As String
                    Ok = True
                    Insert2 = ""
                    Insert2 = Insert2 & "F1000_FType=Quantity Out" & vbNewLine
                    Insert2 = Insert2 & "F1000_LabelName=Quantity" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldName=f_c4f7f1e2555a0" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldType=Text Box" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Format=Decimal" & vbNewLine
                    If ix = 0 Then
                        Insert2 = Insert2 & "F1000_Order=f_10374a57a225bf_+1" & vbNewLine
                    Else
                        Insert2 = Insert2 & "F1000_Order=f_c4f7f91202620_+1" & vbNewLine
                    End If
                    Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Mandatory=True" & vbNewLine
                    Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_FixedList=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_FieldName=Quantity" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                    Insert2 = Insert2 & "F1000_DefaultFieldValue=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_DefaultValue=True" & vbNewLine
                    FormData = findFullPatch(FormData, "f_c4f7f1e2555a0", Insert2, "F1000_", FormIDCode)
                    FormData = ReOrderForm(FormData)
                Else
                    changeListTmp.Clear()
                    ChangeData.item = "FieldDelete"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "Mandatory"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultFieldValue"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultValue"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    FormData = findPatch(FormData, "f_c4f7f1e2555a0", changeListTmp, Found)
                End If
            End If
            If CheckServiceTypeSpecificRequirement("ASSISTANCECOSTAMOUNT", OKFB) = True Then
                ' Inserted only on pass 0, with the same fallback as above on pass 1.
                If FormData.IndexOf("_FieldName=f_c4f7f54882000") = -1 And ix = 0 Then
                    Dim Insert2 As String
                    Ok = True
                    Insert2 = ""
                    Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                    Insert2 = Insert2 & "F1000_LabelName=Amount" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldName=f_c4f7f54882000" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldType=Text Box" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Format=Decimal" & vbNewLine
                    If ix = 0 Then
                        Insert2 = Insert2 & "F1000_Order=f_10374a57a225bf_+1" & vbNewLine
                    Else
                        Insert2 = Insert2 & "F1000_Order=f_c4f7f91202620_+1" & vbNewLine
                    End If
                    Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Mandatory=True" & vbNewLine
                    Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_FixedList=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_FieldName=TotalCost" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                    Insert2 = Insert2 & "F1000_DefaultFieldValue=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_DefaultValue=True" & vbNewLine
                    FormData = findFullPatch(FormData, "f_c4f7f54882000", Insert2, "F1000_", FormIDCode)
                    FormData = ReOrderForm(FormData)
                Else
                    changeListTmp.Clear()
                    ChangeData.item = "FieldDelete"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "Mandatory"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultFieldValue"
                    ChangeData.value = "0"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DefaultValue"
                    ChangeData.value = "True"
                    changeListTmp.Add(ChangeData)
                    FormData = findPatch(FormData, "f_c4f7f54882000", changeListTmp, Found)
                    ' This is the only edit branch followed by ReOrderForm, so any relative Order
                    ' still in the form is turned into a number here as well.
                    FormData = ReOrderForm(FormData)
                End If
            End If
            If CheckServiceTypeSpecificRequirement("ASSISTANCEITEM", OKFB) = True Then
                ' There is no edit branch for this field: an existing one is left as it is, and Ok
                ' is not set by this step.
                If FormData.IndexOf("_FieldName=f_10c97f50b1c252") = -1 Then
                    Dim Insert2 As String
                    Insert2 = ""
                    Insert2 = Insert2 & "F1000_FType=None" & vbNewLine
                    Insert2 = Insert2 & "F1000_LabelName=Extra Item" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldName=f_10c97f50b1c252" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldType=Drop Down Menu" & vbNewLine
                    Insert2 = Insert2 & "F1000_FieldDelete=0" & vbNewLine
                    Insert2 = Insert2 & "F1000_RightSide=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Format=Alphanumeric" & vbNewLine
                    If ix = 0 Then
                        Insert2 = Insert2 & "F1000_Order=f_10374a57a225bf_+1" & vbNewLine
                    Else
                        Insert2 = Insert2 & "F1000_Order=f_c4f7f91202620_+1" & vbNewLine
                    End If
                    Insert2 = Insert2 & "F1000_Summary=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Mandatory=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Multiline=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Protect=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Unique=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_Search=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_FixedList=True" & vbNewLine
                    Insert2 = Insert2 & "F1000_Official=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_Default=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ListOnly=False" & vbNewLine
                    Insert2 = Insert2 & "F1000_ClientFilter=[1]" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_FieldName=ExtraItem" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_RefFieldName=ExtraItem" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Mandatory=1" & vbNewLine
                    Insert2 = Insert2 & "F1000_DSS_Data_Type=string" & vbNewLine
                    FormData = findFullPatch(FormData, "f_10c97f50b1c252", Insert2, "F1000_", FormIDCode)
                    FormData = ReOrderForm(FormData)
                    Ok = True
                End If
            End If
            'Replace Form Data
            If id <> -1 And Ok = True Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
                ' Reloads whichever form this pass saved, using the code chosen at the top of the
                ' pass.
                ReloadForm(FormIDCode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Below 2.4813, makes both Purpose fields of the referral form mandatory.
    ''' </summary>
    Sub PatchForms()
        Dim fcount As Integer
        Dim id As Long
        Dim FormData As String
        Dim ChangeData As changeFormItem
        Dim changeListTmp As List(Of changeFormItem)
        Dim posFindex As Integer
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Found As Boolean
        Dim Insert As String

        ' Only the version decides; the form is loaded without first checking that its table
        ' exists, and id guards the save.
        If gVersionDatabase < 2.4813 Then
            changeListTmp = New List(Of changeFormItem)
            ' The referral form; its id decides below whether the text is saved at all.
            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")

            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)

            ' One change list serves both fields.
            FormData = findPatch(FormData, "f_c55af534e2306", changeListTmp, Found)
            ' The second call works on the text the first one returned, so both Mandatory edits
            ' end up in one save.
            FormData = findPatch(FormData, "f_c55b016343da6", changeListTmp, Found)

            'Replace Form Data
            If id <> -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the Disability group to client details below version 2.514, only for the database whose
    ''' idrs value matches.
    ''' </summary>
    Sub DSS_TalmerenPatch()
        Dim id As Long
        Dim Insert As String
        Dim fData As String
        ' And evaluates both table checks even when the first one fails.
        If CheckTableExsists("tform", 0) = True And CheckTableExsists("tclientdetails", 0) = True Then
            If InputSelectID("trwd", 1, 0, 0) = True Then
                ' This overwrites the shared gVersionDatabase, which later patches also compare
                ' against.
                gVersionDatabase = InputGet("ver", 2, False, 0)
                ' The stored idrs must equal one fixed value, so this patch applies to a single
                ' database; both reads come from the trwd row just selected.
                If InputGet("idrs", 2, False, 0) = "JSBKFNLE065299" And gVersionDatabase < 2.514 Then
                    ' id comes from this call and guards the save further down.
                    fData = GetClientDetails(id)
                    Insert = ""
                    ' With the group start already present the block is skipped, so a second run
                    ' changes nothing.
                    If fData.IndexOf("FieldName=f_caf751c54a8b6") = -1 Then
                        Insert = ""
                        Insert = Insert & "F44_FType=None" & vbNewLine
                        Insert = Insert & "F44_LabelName=Disability" & vbNewLine
                        Insert = Insert & "F44_FieldName=f_caf751c54a8b6" & vbNewLine
                        Insert = Insert & "F44_FieldType=Start Group" & vbNewLine
                        Insert = Insert & "F44_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F44_RightSide=True" & vbNewLine
                        Insert = Insert & "F44_Format=Decimal" & vbNewLine
                        Insert = Insert & "F44_DefaultFieldValue=" & vbNewLine
                        ' The group start follows f_c5459af701a70, and each later block names the
                        ' one before it with "_+1", so the chain reads group start, four check
                        ' boxes, end group.
                        Insert = Insert & "F44_Order=f_c5459af701a70_+1" & vbNewLine
                        Insert = Insert & "F44_Summary=False" & vbNewLine
                        Insert = Insert & "F44_Mandatory=False" & vbNewLine
                        Insert = Insert & "F44_Multiline=False" & vbNewLine
                        Insert = Insert & "F44_Protect=False" & vbNewLine
                        Insert = Insert & "F44_Unique=False" & vbNewLine
                        Insert = Insert & "F44_Search=False" & vbNewLine
                        Insert = Insert & "F44_FixedList=False" & vbNewLine
                        Insert = Insert & "F44_DefaultValue=False" & vbNewLine
                        Insert = Insert & "F44_Official=1" & vbNewLine
                        Insert = Insert & "F44_Default=False" & vbNewLine
                        Insert = Insert & "F44_ListOnly=False" & vbNewLine
                        Insert = Insert & "F44_ClientFilter=[1]" & vbNewLine
                        Insert = Insert & "F44_DSS_FieldName=HasDisabilities" & vbNewLine
                        Insert = Insert & "F44_DSS_DefFieldName=" & vbNewLine
                        Insert = Insert & "F44_DSS_Mandatory=2" & vbNewLine
                        Insert = Insert & "F44_DSS_Data_Type=boolean" & vbNewLine
                        ' The F44_ and F46_ prefixes are placeholders as well; the real index
                        ' comes from findFullPatch.
                        fData = findFullPatch(fData, "f_caf751c54a8b6", Insert, "F44_", "tclientdetails")
                        Insert = ""
                        Insert = Insert & "F1000_FType=None" & vbNewLine
                        Insert = Insert & "F1000_LabelName=Intellectual learning" & vbNewLine
                        Insert = Insert & "F1000_FieldName=f_fec55ef6929c7" & vbNewLine
                        Insert = Insert & "F1000_FieldType=Check Box" & vbNewLine
                        Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F1000_RightSide=True" & vbNewLine
                        Insert = Insert & "F1000_Format=Decimal" & vbNewLine
                        Insert = Insert & "F1000_Order=f_caf751c54a8b6_+1" & vbNewLine
                        Insert = Insert & "F1000_Summary=False" & vbNewLine
                        Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                        Insert = Insert & "F1000_Multiline=False" & vbNewLine
                        Insert = Insert & "F1000_Protect=False" & vbNewLine
                        Insert = Insert & "F1000_Unique=False" & vbNewLine
                        Insert = Insert & "F1000_Search=False" & vbNewLine
                        Insert = Insert & "F1000_FixedList=False" & vbNewLine
                        Insert = Insert & "F1000_Official=1" & vbNewLine
                        Insert = Insert & "F1000_Default=False" & vbNewLine
                        Insert = Insert & "F1000_ListOnly=False" & vbNewLine
                        Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                        Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                        Insert = Insert & "F1000_DSS_Data_Type=boolean" & vbNewLine
                        ' The check boxes use "F1000_" and the group lines "F44_" or "F46_"; each
                        ' is replaced by the field's real prefix, so every new field takes the
                        ' next index at the end of the form.
                        fData = findFullPatch(fData, "f_fec55ef6929c7", Insert, "F1000_", "tclientdetails")
                        Insert = ""
                        Insert = Insert & "F1000_FType=None" & vbNewLine
                        Insert = Insert & "F1000_LabelName=Psychiatric" & vbNewLine
                        Insert = Insert & "F1000_FieldName=f_fec55eeba70a8" & vbNewLine
                        Insert = Insert & "F1000_FieldType=Check Box" & vbNewLine
                        Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F1000_RightSide=True" & vbNewLine
                        Insert = Insert & "F1000_Format=Decimal" & vbNewLine
                        Insert = Insert & "F1000_Order=f_fec55ef6929c7_+1" & vbNewLine
                        Insert = Insert & "F1000_Summary=False" & vbNewLine
                        Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                        Insert = Insert & "F1000_Multiline=False" & vbNewLine
                        Insert = Insert & "F1000_Protect=False" & vbNewLine
                        Insert = Insert & "F1000_Unique=False" & vbNewLine
                        Insert = Insert & "F1000_Search=False" & vbNewLine
                        Insert = Insert & "F1000_FixedList=False" & vbNewLine
                        Insert = Insert & "F1000_Official=1" & vbNewLine
                        Insert = Insert & "F1000_Default=False" & vbNewLine
                        Insert = Insert & "F1000_ListOnly=False" & vbNewLine
                        Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                        Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                        Insert = Insert & "F1000_DSS_Data_Type=boolean" & vbNewLine
                        fData = findFullPatch(fData, "f_fec55eeba70a8", Insert, "F1000_", "tclientdetails")
                        Insert = ""
                        Insert = Insert & "F1000_FType=None" & vbNewLine
                        Insert = Insert & "F1000_LabelName=Sensory/speech" & vbNewLine
                        Insert = Insert & "F1000_FieldName=f_fec55edd7fc97" & vbNewLine
                        Insert = Insert & "F1000_FieldType=Check Box" & vbNewLine
                        Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F1000_RightSide=True" & vbNewLine
                        Insert = Insert & "F1000_Format=Decimal" & vbNewLine
                        Insert = Insert & "F1000_Order=f_fec55eeba70a8_+1" & vbNewLine
                        Insert = Insert & "F1000_Summary=False" & vbNewLine
                        Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                        Insert = Insert & "F1000_Multiline=False" & vbNewLine
                        Insert = Insert & "F1000_Protect=False" & vbNewLine
                        Insert = Insert & "F1000_Unique=False" & vbNewLine
                        Insert = Insert & "F1000_Search=False" & vbNewLine
                        Insert = Insert & "F1000_FixedList=False" & vbNewLine
                        Insert = Insert & "F1000_Official=1" & vbNewLine
                        Insert = Insert & "F1000_Default=False" & vbNewLine
                        Insert = Insert & "F1000_ListOnly=False" & vbNewLine
                        Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                        Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                        Insert = Insert & "F1000_DSS_Data_Type=boolean" & vbNewLine
                        fData = findFullPatch(fData, "f_fec55edd7fc97", Insert, "F1000_", "tclientdetails")
                        Insert = ""
                        Insert = Insert & "F1000_FType=None" & vbNewLine
                        Insert = Insert & "F1000_LabelName=Physical" & vbNewLine
                        Insert = Insert & "F1000_FieldName=f_fec55ec5b1b04" & vbNewLine
                        Insert = Insert & "F1000_FieldType=Check Box" & vbNewLine
                        Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F1000_RightSide=True" & vbNewLine
                        Insert = Insert & "F1000_Format=Decimal" & vbNewLine
                        Insert = Insert & "F1000_Order=f_fec55edd7fc97_+1" & vbNewLine
                        Insert = Insert & "F1000_Summary=False" & vbNewLine
                        Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                        Insert = Insert & "F1000_Multiline=False" & vbNewLine
                        Insert = Insert & "F1000_Protect=False" & vbNewLine
                        Insert = Insert & "F1000_Unique=False" & vbNewLine
                        Insert = Insert & "F1000_Search=False" & vbNewLine
                        Insert = Insert & "F1000_FixedList=False" & vbNewLine
                        Insert = Insert & "F1000_Official=1" & vbNewLine
                        Insert = Insert & "F1000_Default=False" & vbNewLine
                        Insert = Insert & "F1000_ListOnly=False" & vbNewLine
                        Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                        Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                        Insert = Insert & "F1000_DSS_Data_Type=boolean" & vbNewLine
                        fData = findFullPatch(fData, "f_fec55ec5b1b04", Insert, "F1000_", "tclientdetails")
                        Insert = ""
                        Insert = Insert & "F46_FType=None" & vbNewLine
                        Insert = Insert & "F46_LabelName=End Disability" & vbNewLine
                        Insert = Insert & "F46_FieldName=f_caf75344a67ac" & vbNewLine
                        Insert = Insert & "F46_FieldType=End Group" & vbNewLine
                        Insert = Insert & "F46_FieldDelete=0" & vbNewLine
                        Insert = Insert & "F46_RightSide=True" & vbNewLine
                        Insert = Insert & "F46_Format=Alphanumeric" & vbNewLine
                        Insert = Insert & "F46_DefaultFieldValue=" & vbNewLine
                        Insert = Insert & "F46_Order=f_fec55ec5b1b04_+1" & vbNewLine
                        Insert = Insert & "F46_Summary=False" & vbNewLine
                        Insert = Insert & "F46_Mandatory=False" & vbNewLine
                        Insert = Insert & "F46_Multiline=False" & vbNewLine
                        Insert = Insert & "F46_Protect=False" & vbNewLine
                        Insert = Insert & "F46_Unique=False" & vbNewLine
                        Insert = Insert & "F46_Search=False" & vbNewLine
                        Insert = Insert & "F46_FixedList=False" & vbNewLine
                        Insert = Insert & "F46_Official=1" & vbNewLine
                        Insert = Insert & "F46_Default=False" & vbNewLine
                        Insert = Insert & "F46_ListOnly=False" & vbNewLine
                        Insert = Insert & "F46_ClientFilter=[1]" & vbNewLine
                        fData = findFullPatch(fData, "f_caf75344a67ac", Insert, "F46_", "tclientdetails")
                        ' Runs after all six blocks are in, so the "_+1" chain can be followed end
                        ' to end.
                        fData = ReOrderForm(fData)
                    End If
                    ' The form is saved even when the group already existed, in which case the
                    ' same text goes back unchanged.
                    If id <> -1 Then
                        InputClear("tform")
                        InputAdd(fData, "data", 2, True)
                        InputUpdate(id, False, 0)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes access levels with an id above 5 that no employee uses; ids up to 5 are always kept.
    ''' </summary>
    Sub fixDuplicateAccesLevels()
        If CheckTableExsists("temployee", 0) = True And CheckTableExsists("tal", 0) = True Then
            Dim pFa As FixAccessLevel
            Dim FaList As New List(Of FixAccessLevel)
            ' All rows are read into FaList first. The count and delete queries run only after
            ' this select is fully read.
            SelQuery("SELECT * FROM tal", 0, 0, True)
            ' Every row of tal is read into FaList before any count or delete query runs.
            While (slsGetRow(0))
                pFa = New FixAccessLevel
                ' id_code and id go through Val, so a stored value that is not a number becomes 0.
                pFa.id_code = Val(InputGet("id_code", 2, False, 0))
                pFa.id = Val(InputGet("id", 0, False, 0))
                pFa.AccessLevelName = InputGet("name", 2, False, 0)
                FaList.Add(pFa)
            End While
            ' Each row is checked separately, so one count query on temployee runs per access
            ' level above 5.
            For i = 0 To FaList.Count - 1
                If FaList.Item(i).id > 5 Then
                    ' accesslevel is compared with the id_code encrypted the same way
                    ' (InputEncrypt, argument 2).
                    If GetTotal("temployee WHERE accesslevel='" + InputEncrypt(JStrL(FaList.Item(i).id_code), 2, False) + "'", 0, 0, True) = 0 Then
                        ' Only a row with id above 5 whose id_code no employee uses reaches this
                        ' delete, which targets the row by its id.
                        ExeQuery("DELETE FROM tal WHERE id='" + JStrL(FaList.Item(i).id) + "'", 0)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' One tal row. id_code is what employees reference; id is the row key used for the delete.
    ''' </summary>
    Class FixAccessLevel
        Public id_code As Integer
        Public id As Long
        Public AccessLevelName As String
        Public Marked As Integer
    End Class
    ''' <summary>
    ''' Below 2.74, updates the assessment form: renames the employment category and adds the
    ''' Training, Social cohesion and Assessed By fields.
    ''' </summary>
    Sub Patch2022()
        ' Reads the stored version, so the checks below do not depend on another patch having set
        ' it.
        If CheckTableExsists("trwd", 0) = True Then
            If InputSelectID("trwd", 1, 0, 0) = True Then
                gVersionDatabase = InputGet("ver", 2, False, 0)
                ' Closes the trwd select before any form is loaded.
                InputCloseSelect(0)
            End If
        End If
        Dim fData As String
        Dim Insert As String
        Dim OK As Boolean
        Dim id As Long

        ' A version of 0 skips both blocks.
        If gVersionDatabase > 0 And gVersionDatabase < 2.74 Then
            ' id comes from this call and decides where the text is saved.
            fData = GetServiceForm(id, "cid_fef0c13e05568")
            ' Empty text means no form was found. With the field already present the block is
            ' skipped, so a second run changes nothing.
            If fData.Length > 0 And fData.IndexOf("f_17bad0d612e7ba") = -1 Then
                ' Replaces text anywhere in the form, in labels and list items alike.
                fData = fData.Replace("Employment, education & training", "Employment")
                ' Replaced everywhere in the text, in list entries and any other line that holds
                ' the code.
                fData = fData.Replace("EDUCEMPL", "EMPLOYMENT")
                Insert = ""
                ' VisibleIf pairs a field name and a value joined by "|"; in the block it is just
                ' the first line, handled like every other F1000_ line.
                Insert = Insert & "F1000_VisibleIf=f_fee35147866d0|Circumstances" & vbNewLine
                Insert = Insert & "F1000_FType=None" & vbNewLine
                Insert = Insert & "F1000_LabelName=Training" & vbNewLine
                Insert = Insert & "F1000_FieldName=f_17bad0d612e7ba" & vbNewLine
                Insert = Insert & "F1000_FieldType=Drop Down Menu" & vbNewLine
                Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                Insert = Insert & "F1000_RightSide=False" & vbNewLine
                Insert = Insert & "F1000_DefaultFieldValue=" & vbNewLine
                Insert = Insert & "F1000_Format=Alphanumeric" & vbNewLine
                ' "_-1" puts the field directly before the named field, and "_+1" directly after
                ' it.
                Insert = Insert & "F1000_Order=f_fee360ad299b0_-1" & vbNewLine
                Insert = Insert & "F1000_Summary=False" & vbNewLine
                Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                Insert = Insert & "F1000_Multiline=False" & vbNewLine
                Insert = Insert & "F1000_MultilineSize=110" & vbNewLine
                Insert = Insert & "F1000_Protect=False" & vbNewLine
                Insert = Insert & "F1000_Unique=False" & vbNewLine
                Insert = Insert & "F1000_Search=False" & vbNewLine
                Insert = Insert & "F1000_FixedList=True" & vbNewLine
                Insert = Insert & "F1000_DefaultValue=False" & vbNewLine
                Insert = Insert & "F1000_Official=1" & vbNewLine
                Insert = Insert & "F1000_Default=False" & vbNewLine
                Insert = Insert & "F1000_ListOnly=True" & vbNewLine
                Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                Insert = Insert & "F1000_DSS_RefFieldName=TRAINING" & vbNewLine
                Insert = Insert & "F1000_DSS_RefFieldType=1" & vbNewLine
                Insert = Insert & "F1000_DSS_FieldName=ScoreCode" & vbNewLine
                Insert = Insert & "F1000_DSS_Data_Type=String" & vbNewLine
                Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                fData = findFullPatch(fData, "f_17bad0d612e7ba", Insert, "F1000_", "cid_fef0c13e05568")
                ' ReOrderForm runs after each insert, so Training already has a number before
                ' Social cohesion is added.
                fData = ReOrderForm(fData)
                Insert = ""
                Insert = Insert & "F1000_VisibleIf=f_fee35147866d0|Group/Community" & vbNewLine
                Insert = Insert & "F1000_FType=None" & vbNewLine
                Insert = Insert & "F1000_LabelName=Social cohesion" & vbNewLine
                Insert = Insert & "F1000_FieldName=f_17bad0d612e70a" & vbNewLine
                Insert = Insert & "F1000_FieldType=Drop Down Menu" & vbNewLine
                Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                Insert = Insert & "F1000_RightSide=False" & vbNewLine
                Insert = Insert & "F1000_DefaultFieldValue=" & vbNewLine
                Insert = Insert & "F1000_Format=Alphanumeric" & vbNewLine
                Insert = Insert & "F1000_Order=f_fee3916fabbc0_-1" & vbNewLine
                Insert = Insert & "F1000_Summary=False" & vbNewLine
                Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                Insert = Insert & "F1000_Multiline=False" & vbNewLine
                Insert = Insert & "F1000_MultilineSize=110" & vbNewLine
                Insert = Insert & "F1000_Protect=False" & vbNewLine
                Insert = Insert & "F1000_Unique=False" & vbNewLine
                Insert = Insert & "F1000_Search=False" & vbNewLine
                Insert = Insert & "F1000_FixedList=True" & vbNewLine
                Insert = Insert & "F1000_DefaultValue=False" & vbNewLine
                Insert = Insert & "F1000_Official=1" & vbNewLine
                Insert = Insert & "F1000_Default=False" & vbNewLine
                Insert = Insert & "F1000_ListOnly=True" & vbNewLine
                Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                Insert = Insert & "F1000_DSS_RefFieldName=COHESION" & vbNewLine
                Insert = Insert & "F1000_DSS_RefFieldType=1" & vbNewLine
                Insert = Insert & "F1000_DSS_FieldName=ScoreCode" & vbNewLine
                Insert = Insert & "F1000_DSS_Data_Type=String" & vbNewLine
                Insert = Insert & "F1000_DSS_Mandatory=2" & vbNewLine
                fData = findFullPatch(fData, "f_17bad0d612e70a", Insert, "F1000_", "cid_fef0c13e05568")
                fData = ReOrderForm(fData)
                If id <> -1 Then
                    InputClear("tform")
                    InputAdd(fData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
            End If
        End If
        ' Guarded by its own field, so it runs even when the block above was skipped.
        If gVersionDatabase > 0 And gVersionDatabase < 2.74 Then
            ' The form is loaded again, so this block starts from the saved text, including the
            ' first block's changes whenever that block saved them.
            fData = GetServiceForm(id, "cid_fef0c13e05568")
            If fData.Length > 0 And fData.IndexOf("f_17bad0d612e7a9") = -1 Then
                Insert = ""
                Insert = Insert & "F1000_FType=None" & vbNewLine
                Insert = Insert & "F1000_LabelName=Assessed By" & vbNewLine
                Insert = Insert & "F1000_FieldName=f_17bad0d612e7a9" & vbNewLine
                Insert = Insert & "F1000_FieldType=Drop Down Menu" & vbNewLine
                Insert = Insert & "F1000_FieldDelete=0" & vbNewLine
                Insert = Insert & "F1000_RightSide=False" & vbNewLine
                Insert = Insert & "F1000_DefaultFieldValue=" & vbNewLine
                Insert = Insert & "F1000_Format=Alphanumeric" & vbNewLine
                Insert = Insert & "F1000_Order=f_fee34de42808b_-1" & vbNewLine
                Insert = Insert & "F1000_Summary=False" & vbNewLine
                Insert = Insert & "F1000_Mandatory=False" & vbNewLine
                Insert = Insert & "F1000_Multiline=False" & vbNewLine
                Insert = Insert & "F1000_MultilineSize=110" & vbNewLine
                Insert = Insert & "F1000_Protect=False" & vbNewLine
                Insert = Insert & "F1000_Unique=False" & vbNewLine
                Insert = Insert & "F1000_Search=False" & vbNewLine
                Insert = Insert & "F1000_FixedList=True" & vbNewLine
                Insert = Insert & "F1000_DefaultValue=False" & vbNewLine
                Insert = Insert & "F1000_Official=1" & vbNewLine
                Insert = Insert & "F1000_Default=False" & vbNewLine
                Insert = Insert & "F1000_ListOnly=True" & vbNewLine
                Insert = Insert & "F1000_ClientFilter=[1]" & vbNewLine
                Insert = Insert & "F1000_DSS_RefFieldName=AssessedBy" & vbNewLine
                Insert = Insert & "F1000_DSS_Data_Type=String" & vbNewLine
                Insert = Insert & "F1000_DSS_Mandatory=0" & vbNewLine
                fData = findFullPatch(fData, "f_17bad0d612e7a9", Insert, "F1000_", "cid_fef0c13e05568")
                fData = ReOrderForm(fData)
                If id <> -1 Then
                    InputClear("tform")
                    InputAdd(fData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Below 2.603, gives every row of a duplicated session_id in cid_c4f8151a57020 a new id,
    ''' except the first row. Below 2.6, adds NT to the state lists.
    ''' </summary>
    Sub Patch2018()
        If gVersionDatabase > 0 And gVersionDatabase < 2.603 Then
            Dim lista As New List(Of String)
            ' GROUP BY with HAVING COUNT > 1 returns each duplicated session_id once.
            SelQuery("SELECT session_id FROM cid_c4f8151a57020 GROUP BY session_id HAVING COUNT(session_id) > 1", 0, 0, True)
            While (slsGetRow(0))
                lista.Add(InputGet("session_id", 0, False, 0))
            End While
            Dim listb As New List(Of String)
            Dim listc As New List(Of String)
            For Each item In lista
                ' Rows of one session are added together, so listb and listc hold each group as
                ' one run.
                SelQuery("SELECT id,session_id FROM cid_c4f8151a57020 WHERE session_id='" & item.Replace("'", "''") & "'", 0, 0, True)
                While (slsGetRow(0))
                    ' listb and listc stay aligned: entry i of each comes from the same row, which
                    ' the loop below relies on.
                    listb.Add(InputGet("session_id", 0, False, 0))
                    listc.Add(InputGet("id", 0, False, 0))
                End While
            Next
            Dim NewSessionID As Long
            ' Starts empty, so the first row of the first run is never taken as a repeat.
            Dim xsessionid As String = ""
            ' Only rows after the first of a run get a new id. Example: session 12 on rows 4, 7
            ' and 9 leaves row 4 with 12 and gives rows 7 and 9 new ids. The query has no ORDER
            ' BY, so which row keeps the id depends on return order.
            For i = 0 To listc.Count - 1
                If xsessionid = listb.Item(i) Then
                    ' Each repeated row gets its own new session id, so a group of three ends with
                    ' three different ids.
                    NewSessionID = GetNewSessionID()
                    ' The row is matched on its own id, so only that row changes.
                    ExeQuery("UPDATE cid_c4f8151a57020 SET session_id='" + JStrL(NewSessionID) + "' WHERE id='" + listc.Item(i).Replace("'", "''") + "'", 0)
                End If
                ' Set after the test, so it always holds the previous row's session id when the
                ' next row is checked.
                xsessionid = listb.Item(i)
            Next
        End If

        Dim fData As String
        Dim Insert As String
        Dim OK As Boolean
        Dim id As Long

        If gVersionDatabase > 0 And gVersionDatabase < 2.6 Then
            ' id from this call guards the save at the end of the block.
            fData = GetClientDetails(id)
            Dim changeListTmp As New List(Of changeFormItem)
            Dim ChangeData As changeFormItem
            ' The check looks at the whole form text, so once any field has DL_7=NT, neither field
            ' is patched.
            If fData.IndexOf("DL_7=NT") = -1 Then
                changeListTmp.Clear()
                ChangeData.item = "DL_Count"
                ' Eight list entries, DL_0 to DL_7, with NT as the last.
                ChangeData.value = "8"
                changeListTmp.Add(ChangeData)
                ChangeData.item = "DL_7"
                ChangeData.value = "NT"
                changeListTmp.Add(ChangeData)
                ' Sets DL_Count and DL_7 on the first state field; a field lacking DL_7 gets the
                ' line added after its last line.
                fData = findPatch(fData, "f_c4f591d3057a9", changeListTmp, OK)
                ' The second field is patched only when its name appears somewhere in the text.
                If fData.IndexOf("f_c56abd214e67d") >= 0 Then
                    changeListTmp.Clear()
                    ChangeData.item = "DL_Count"
                    ChangeData.value = "8"
                    changeListTmp.Add(ChangeData)
                    ChangeData.item = "DL_7"
                    ChangeData.value = "NT"
                    changeListTmp.Add(ChangeData)
                    fData = findPatch(fData, "f_c56abd214e67d", changeListTmp, OK)
                End If
                'Replace Form Data
                If id <> -1 Then
                    InputClear("tform")
                    InputAdd(fData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Below 2.55, cleans access levels and reinstalls forms. Below 2.552, resets glbFTGeneric on
    ''' another form.
    ''' </summary>
    Sub OASISPatch2016()
        If CheckTableExsists("trwd", 0) = True Then
            If InputSelectID("trwd", 1, 0, 0) = True Then
                gVersionDatabase = InputGet("ver", 2, False, 0)
                InputCloseSelect(0)
            End If
        End If

        If gVersionDatabase > 0 And gVersionDatabase < 2.55 Then
            ' Runs first, and checks for temployee and tal itself.
            fixDuplicateAccesLevels()
            ' The state is read only when torganisation exists and its row is found; otherwise
            ' gState keeps its earlier value for the test below.
            If CheckTableExsists("torganisation", 0) = True Then
                If InputSelectID("torganisation", 1, 0, 0) = True Then
                    ' gState is read here, ahead of the state test below, replacing any earlier
                    ' value.
                    gState = InputGet("state", 2, False, 0)
                End If
            End If
            ' Closes the select whether or not the organisation row was read.
            InputCloseSelect(0)
            ' "QLD" is compared as stored, but the full name is compared in upper case.
            If gState = "QLD" Or UCase(gState) = "QUEENSLAND" Then
                If Not CheckTableExsists("cid_1193ef367d37c1", 0) Then
                    ' ImportForm runs only while table cid_1193ef367d37c1 is absent, so a later
                    ' run does not import again.
                    ImportForm("", "A67048", "", False)
                End If
            End If
            ' With fewer than five rows, the form's tform row, service links, data rows and table
            ' are all removed, then the form is imported again. Those rows are lost.
            If GetTotal("cid_c55cee3839d56", 0, 0, True) < 5 Then
                ' The code is compared in its InputEncrypt form, argument 2, as in the other tform
                ' queries here.
                ExeQuery("DELETE FROM tform WHERE idcode='" + InputEncrypt("cid_c55cee3839d56", 2, False) + "'", 0)
                ExeQuery("DELETE FROM tgservice WHERE form_idcode='" + InputEncrypt("cid_c55cee3839d56", 2, False) + "'", 0)
                ExeQuery("DELETE FROM cid_c55cee3839d56", 0)
                ExeQuery("Drop Table If Exists cid_c55cee3839d56", 0)
                ImportForm("", "A78340", "", False)
            End If
        End If

        Dim pos As Integer
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Insert As String
        Dim FormData As String
        Dim fcount As Integer
        Dim id As Long

        ' Only when table cid_c55cee3839d56 is absent.
        If gVersionDatabase > 0 And gVersionDatabase < 2.552 Then
            If CheckTableExsists("cid_c55cee3839d56", 0) = False Then
                If CheckTableExsists("cid_11a5ee8c0d9ff7", 0) Then
                    FormData = GetServiceForm(id, "cid_11a5ee8c0d9ff7")
                    ' Every copy is replaced; any other glbFTGeneric value is left as it is.
                    FormData = Replace(FormData, "glbFTGeneric=-1", "glbFTGeneric=0")
                    If id <> -1 Then
                        InputClear("tform")
                        InputAdd(FormData, "data", 2, True)
                        InputUpdate(id, False, 0)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the reporting form changes by database version. Returns True when there is no trwd
    ''' table, and otherwise True only when the last block runs.
    ''' </summary>
    Function DSSPatch2015_3()
        Dim fcount As Integer
        Dim id As Long
        Dim FormData As String
        Dim id2 As Long
        Dim FormData2 As String
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Insert As String
        Dim Found As Boolean
        Dim Ok As Boolean
        Dim NewTalmerenPatch As Boolean = False
        Dim hasConvertedFields As Boolean = False
        ' Read before any patch runs, because the 2.42 block below adds dss_outlet_name. The
        ' column marks that the conversion finished on an earlier run. While it is missing, the
        ' "Or Not hasConvertedFields" blocks run again whatever the version.
        If CheckTableExsists("toutlet", 0) = True Then
            hasConvertedFields = ColumnNameExists("toutlet", "dss_outlet_name")
        End If
        If CheckTableExsists("trwd", 0) = False Then
            Return True
        End If
        If InputSelectID("trwd", 1, 0, 0) = True Then
            gVersionDatabase = InputGet("ver", 2, False, 0)
            InputCloseSelect(0)
        End If

        ' Every block compares against the version read once above, and it is not raised between
        ' blocks. An old database therefore runs every block in file order, and each block loads
        ' the form again instead of reusing earlier text.
        If gVersionDatabase < 2.46 Then
            'Make Changes 2.45
            'Corekce glbAgeBrackets minor changes (From 0 - 1 to 0 to 1 )
            FormData = GetClientDetails(id)
            ' ClientFieldCount must match the number of CF entries: 25 here, CF0 to CF24, each
            ' ended by ";;".
            Dim strServiceFields = "ClientFieldCount=25;;"
            strServiceFields = strServiceFields & "CF0=f_c4f782901bf10;;CF1=f_c4f58c79dc989;;CF2=f_c4f590e37f1e9;;CF3=f_c54567555b640;;"
            strServiceFields = strServiceFields & "CF4=f_c5456d54c35b0;;CF5=f_cb03495ac9ecd;;CF6=f_c545998c333c0;;CF7=f_c5456de8f9400;;"
            strServiceFields = strServiceFields & "CF8=f_c5456e973f820;;CF9=f_c54570fd25b60;;CF10=f_c545973a8e940;;CF11=f_c54693fecf140;;"
            strServiceFields = strServiceFields & "CF12=f_c5459af701a70;;CF13=f_caf751c54a8b6;;CF14=f_cd031c87d1b7a;;CF15=f_cd031d0e52d6d;;"
            strServiceFields = strServiceFields & "CF16=f_cd185af47c980;;CF17=f_fec55ef6929c7;;CF18=f_fec55eeba70a8;;CF19=f_fec55edd7fc97;;"
            strServiceFields = strServiceFields & "CF20=f_fec55ec5b1b04;;CF21=f_fe94518c0a1d9;;CF22=f_fed2e0cde115c;;CF23=f_fe94593ae7af4;;"
            strServiceFields = strServiceFields & "CF24=f_fe9459d65a70f;;"
            Dim strAgeBrackets = "(0 to 1)(2 to 4)(5 to 12)(13 to 19)(20 to 39)(40 to 64)(65+)"
            ' strAgeBrackets holds the same text. Client details gets only the age brackets; the
            ' four service forms also get glbClientFields.
            FormData = ReplaceGLB(FormData, "glbAgeBrackets", "(0 to 1)(2 to 4)(5 to 12)(13 to 19)(20 to 39)(40 to 64)(65+)")
            ' Each of the five forms is saved right after its own change, and id is reloaded for
            ' each form, so each save goes to the row just loaded.
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            ' ReplaceGLB leaves a form without the key unchanged, so a missing setting is not
            ' added here.
            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")
            FormData = ReplaceGLB(FormData, "glbAgeBrackets", strAgeBrackets)
            FormData = ReplaceGLB(FormData, "glbClientFields", strServiceFields)
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            FormData = GetServiceForm(id, "cid_fef0c13e05568")
            FormData = ReplaceGLB(FormData, "glbAgeBrackets", strAgeBrackets)
            FormData = ReplaceGLB(FormData, "glbClientFields", strServiceFields)
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            FormData = GetServiceForm(id, "cid_10370a6531f260")
            FormData = ReplaceGLB(FormData, "glbAgeBrackets", strAgeBrackets)
            FormData = ReplaceGLB(FormData, "glbClientFields", strServiceFields)
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            FormData = GetServiceForm(id, "cid_c4f8151a57020")
            FormData = ReplaceGLB(FormData, "glbAgeBrackets", strAgeBrackets)
            FormData = ReplaceGLB(FormData, "glbClientFields", strServiceFields)
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
        End If
        ' Below 2.35, client details must exist. Without it False is returned and no later block
        ' runs.
        If gVersionDatabase < 2.35 Then
            'Make changes

            If CheckTableExsists("tclientdetails", 0) = False Then
                Return False
            End If

            ' Flags ConvertDatabaseFields to map old stored values onto the new fields.
            ConvertFields = 1

            If CheckTableExsists("cid_fef0c13e05568", 0) = False Then
                ' ImportForm runs only when the assessment form's table is absent.
                ImportForm("", "A51780", "", False)
            End If
            ' Read before the client form patches, because gState becomes the StateCode default
            ' below.
            If InputSelectID("torganisation", 1, 0, 0) = True Then
                ' These globals are set only when the organisation row is found; otherwise their
                ' earlier values stay.
                gOrgName = InputGet("organisation_name", 2, False, 0)
                gCountry = InputGet("country", 2, False, 0)
                gState = InputGet("state", 2, False, 0)
                gState = FixState(gState)
                gPostcode = InputGet("postcode", 2, False, 0)
                gSuburb = InputGet("suburb", 2, False, 0)
            End If
            'Client Details Form Patch
            FormData = GetClientDetails(id)
            Dim pText As String
            Dim changeListTmp As New List(Of changeFormItem)
            Dim ChangeData As changeFormItem
            Dim HasWeekly As Boolean = False
            ' Checked before the form changes, because it decides whether the Income Details end
            ' group follows this field or Income Amount.
            If FormData.IndexOf("f_cd031db674da1") >= 0 Then
                HasWeekly = True
            End If
            'Start New DSS Patch
            'Start GenderCode
            changeListTmp.Clear()
            ' DL_Count=1 with DL_0=Female leaves one list entry. Any DL_1 and later lines stay in
            ' the text, but they lie past the new count.
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = "Gender"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "GenderCode"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "Female"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "Female"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f782901bf10", changeListTmp, Found)
            'End Of GenderCode
            '
            'Start of Date Of Birth
            changeListTmp.Clear()
            ' An empty value writes "DSS_RefFieldName=" with nothing after it, or adds such a line
            ' when the field has none.
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = ""
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "date"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "BirthDate"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58c79dc989", changeListTmp, Found)
            'End Of Date Of Birth
            '
            'Start Firstname
            changeListTmp.Clear()
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = ""
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "GivenName"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58ac347409", changeListTmp, Found)
            'End Of Firstname
            '
            'Start Surname
            changeListTmp.Clear()
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = ""
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "FamilyName"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58b67f8629", changeListTmp, Found)
            'End Of Surname
            'Start Language
            changeListTmp.Clear()
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = "Language"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "LanguageSpokenAtHomeCode"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "English"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "English"
            changeListTmp.Add(ChangeData)
            ' Language follows the Gender pattern: one list entry, English, which is also set as
            ' the default.
            FormData = findPatch(FormData, "f_c5456d54c35b0", changeListTmp, Found)
            'End Of Language
            '
            'Start Indigenous Status 
            changeListTmp.Clear()
            ChangeData.item = "LabelName"
            ChangeData.value = "Indigenous Status"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = "AboriginalOrTorresStraitIslanderOrigin"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "AboriginalOrTorresStraitIslanderOriginCode"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "No"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "No"
            changeListTmp.Add(ChangeData)
            ' One list entry, No, which is also the default; ConvertDatabaseFields maps stored
            ' Anglo and CALD values onto No.
            FormData = findPatch(FormData, "f_c54567555b640", changeListTmp, Found)
            'End Indigenous Status
            '
            'Start Anual Gross Income
            changeListTmp.Clear()
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "1.00"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ' Only Official and a 1.00 default are set on this field; its reporting keys are left
            ' as they are.
            FormData = findPatch(FormData, "f_c4f58e80c8589", changeListTmp, Found)
            'End Anual Gross Income
            '
            'Start State code
            changeListTmp.Clear()
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "StateCode"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultFieldValue"
            ' This is the organisation's state after FixState.
            ChangeData.value = gState
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f591d3057a9", changeListTmp, Found)
            'End state code
            '
            'Postcode
            changeListTmp.Clear()
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = ""
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "Postcode"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f591195a3a9", changeListTmp, Found)
            'Suburb
            changeListTmp.Clear()
            ChangeData.item = "DSS_RefFieldName"
            ChangeData.value = ""
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_FieldName"
            ChangeData.value = "Suburb"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Data_Type"
            ChangeData.value = "string"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DSS_Mandatory"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Official"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "Mandatory"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f590e37f1e9", changeListTmp, Found)
            'Start Income Type
            changeListTmp.Clear()
            ' Order is an ordinary key to findPatch, so a relative value can be written this way
            ' and turned into a number later by ReOrderForm.
            ChangeData.item = "Order"
            ChangeData.value = "f_cd031d0e52d6d_+1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "LabelName"
            ChangeData.value = "Household Annual Gross Income"
            changeListTmp.Add(ChangeData)
            ' The field is relabelled and moved after Income Amount with a relative Order.
            FormData = findPatch(FormData, "f_cd031db674da1", changeListTmp, Found)
            'Start Of Postcode Filter
            changeListTmp.Clear()
            ChangeData.item = "ClientFilter"
            ' ClientFilter takes bracketed codes such as [1], [2] or [1][2][3]; the field's whole
            ' old value is replaced.
            ChangeData.value = "[2]"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58de0d9f69", changeListTmp, Found)
            'Start Of Suburb Filter
            changeListTmp.Clear()
            ChangeData.item = "ClientFilter"
            ChangeData.value = "[2]"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58d6b78289", changeListTmp, Found)
            'Start Preferred Fist name
            changeListTmp.Clear()
            ChangeData.item = "ClientFilter"
            ChangeData.value = "[1][2][3]"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58dfd908c9", changeListTmp, Found)
            'Order Of Household Anual Gross Income
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ' These two Orders chain f_c4f58edecea89 after f_c4f58e80c8589, and f_c4f58fb876629
            ' after that.
            ChangeData.value = "f_c4f58e80c8589_+1"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58edecea89", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "f_c4f58edecea89_+1"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f58fb876629", changeListTmp, Found)

            'Patch Income Type Items 'Start
            Dim InsertItem As String = ""
            ' The old field leaves the form only. Its column stays, and ConvertDatabaseFields maps
            ' its values onto the four check boxes added below. Cutting the block and then calling
            ' updateIndexes keeps the field numbers contiguous.
            Dim pindex As Integer = findIndexInForm(FormData, "f_caf7529212720")
            If pindex >= 0 Then
                ' With empty text findFullPatch only cuts the block and leaves glbField_Count as
                ' it was; updateIndexes then lowers the count and renumbers the later fields.
                FormData = findFullPatch(FormData, "f_caf7529212720", InsertItem, "F44_", "tclientdetails")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            InsertItem = InsertItem & "F44_FType=None" & vbNewLine
            InsertItem = InsertItem & "F44_LabelName=Disability" & vbNewLine
            InsertItem = InsertItem & "F44_FieldName=f_caf751c54a8b6" & vbNewLine
            InsertItem = InsertItem & "F44_FieldType=Start Group" & vbNewLine
            InsertItem = InsertItem & "F44_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F44_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F44_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F44_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F44_Order=f_c5459af701a70_+1" & vbNewLine
            InsertItem = InsertItem & "F44_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F44_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F44_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F44_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F44_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F44_Search=False" & vbNewLine
            InsertItem = InsertItem & "F44_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F44_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F44_Official=1" & vbNewLine
            InsertItem = InsertItem & "F44_Default=False" & vbNewLine
            InsertItem = InsertItem & "F44_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F44_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F44_DSS_FieldName=HasDisabilities" & vbNewLine
            InsertItem = InsertItem & "F44_DSS_DefFieldName=" & vbNewLine
            InsertItem = InsertItem & "F44_DSS_Mandatory=2" & vbNewLine
            InsertItem = InsertItem & "F44_DSS_Data_Type=boolean" & vbNewLine
            ' Each Order names an earlier field with "_+1": group start, the four check boxes,
            ' then the end group. ReOrderForm turns the chain into numbers at the end, so all
            ' blocks must be in the text before that call.
            FormData = findFullPatch(FormData, "f_caf751c54a8b6", InsertItem, "F44_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Intellectual learning" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fec55ef6929c7" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F1000_Order=f_caf751c54a8b6_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=2" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fec55ef6929c7", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Psychiatric" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fec55eeba70a8" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F1000_Order=f_fec55ef6929c7_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=2" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fec55eeba70a8", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Sensory/speech" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fec55edd7fc97" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F1000_Order=f_fec55eeba70a8_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=2" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fec55edd7fc97", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Physical" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fec55ec5b1b04" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F1000_Order=f_fec55edd7fc97_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=2" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fec55ec5b1b04", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F46_FType=None" & vbNewLine
            InsertItem = InsertItem & "F46_LabelName=End Disability" & vbNewLine
            InsertItem = InsertItem & "F46_FieldName=f_caf75344a67ac" & vbNewLine
            InsertItem = InsertItem & "F46_FieldType=End Group" & vbNewLine
            InsertItem = InsertItem & "F46_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F46_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F46_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F46_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F46_Order=f_fec55ec5b1b04_+1" & vbNewLine
            InsertItem = InsertItem & "F46_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F46_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F46_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F46_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F46_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F46_Search=False" & vbNewLine
            InsertItem = InsertItem & "F46_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F46_Official=1" & vbNewLine
            InsertItem = InsertItem & "F46_Default=False" & vbNewLine
            InsertItem = InsertItem & "F46_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F46_ClientFilter=[1]" & vbNewLine
            ' End Disability follows Physical and closes the group; Income Details later names
            ' this field as its anchor.
            FormData = findFullPatch(FormData, "f_caf75344a67ac", InsertItem, "F46_", "tclientdetails")
            'Patch Income Type Items 'End

            'Start New Patch
            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Consent To Provide Details(DSS)" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fe9447149871d" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            ' The first consent field follows f_c4f58dfd908c9, given filter [1][2][3] above, and
            ' the second consent field then follows it.
            InsertItem = InsertItem & "F1000_Order=f_c4f58dfd908c9_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_FieldName=ConsentToProvideDetails" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe9447149871d", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Consent For Future Contacts(DSS)" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fe944d9e6b131" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F1000_Order=f_fe9447149871d_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_FieldName=ConsentedForFutureContacts" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe944d9e6b131", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Using Psuedonym" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fe944f46b1af7" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            ' Follows the field patched as FamilyName above.
            InsertItem = InsertItem & "F1000_Order=f_c4f58b67f8629_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_FieldName=IsUsingPsuedonym" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe944f46b1af7", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Birth Date Is Estimate" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fe945056fe432" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Check Box" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Decimal" & vbNewLine
            ' Follows the field patched as BirthDate above.
            InsertItem = InsertItem & "F1000_Order=f_c4f58c79dc989_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_FieldName=IsBirthDateAnEstimate" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=boolean" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe945056fe432", InsertItem, "F1000_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1000_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1000_LabelName=Country Of Birth" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldName=f_fe94518c0a1d9" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F1000_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1000_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Format=Alphanumeric" & vbNewLine
            ' Follows the field relabelled Indigenous Status above.
            InsertItem = InsertItem & "F1000_Order=f_c54567555b640_+1" & vbNewLine
            InsertItem = InsertItem & "F1000_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Mandatory=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1000_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1000_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F1000_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1000_Default=False" & vbNewLine
            InsertItem = InsertItem & "F1000_ListOnly=True" & vbNewLine
            InsertItem = InsertItem & "F1000_ClientFilter=[1]" & vbNewLine
            ' One list entry, Australia, which is also the default value.
            InsertItem = InsertItem & "F1000_DL_Count=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DL_0=Australia" & vbNewLine
            InsertItem = InsertItem & "F1000_DefaultFieldValue=Australia" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_RefFieldName=Country" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_FieldName=CountryOfBirthCode" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F1000_DSS_Mandatory=1" & vbNewLine
            InsertItem = InsertItem & "F1000_DefaultValue=True" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe94518c0a1d9", InsertItem, "F1000_", "tclientdetails")

            'start house hold comp
            InsertItem = ""
            InsertItem = InsertItem & "F55_FType=None" & vbNewLine
            InsertItem = InsertItem & "F55_LabelName=Household Composition" & vbNewLine
            InsertItem = InsertItem & "F55_FieldName=f_cd185af47c980" & vbNewLine
            InsertItem = InsertItem & "F55_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F55_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F55_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F55_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F55_DefaultFieldValue=" & vbNewLine
            ' Household Composition follows the second consent field.
            InsertItem = InsertItem & "F55_Order=f_fe944d9e6b131_+1" & vbNewLine
            InsertItem = InsertItem & "F55_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F55_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F55_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F55_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F55_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F55_Search=False" & vbNewLine
            InsertItem = InsertItem & "F55_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F55_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F55_Official=1" & vbNewLine
            InsertItem = InsertItem & "F55_Default=False" & vbNewLine
            InsertItem = InsertItem & "F55_ListOnly=True" & vbNewLine
            InsertItem = InsertItem & "F55_ClientFilter=[1]" & vbNewLine
            ' DL_Count=0 gives an empty list.
            InsertItem = InsertItem & "F55_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F55_DSS_RefFieldName=HouseholdComposition" & vbNewLine
            InsertItem = InsertItem & "F55_DSS_FieldName=HouseholdCompositionCode" & vbNewLine
            InsertItem = InsertItem & "F55_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F55_DSS_Mandatory=1" & vbNewLine
            ' "F55_" is a placeholder like "F1000_"; the real index replaces it.
            FormData = findFullPatch(FormData, "f_cd185af47c980", InsertItem, "F55_", "tclientdetails")

            'Start Income Details 
            InsertItem = ""
            ' FType is written with no value here, while the other blocks write None.
            InsertItem = InsertItem & "F50_FType=" & vbNewLine
            InsertItem = InsertItem & "F50_LabelName=Income Details" & vbNewLine
            InsertItem = InsertItem & "F50_FieldName=f_cd031b2241b85" & vbNewLine
            InsertItem = InsertItem & "F50_FieldType=Start Group" & vbNewLine
            InsertItem = InsertItem & "F50_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F50_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F50_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F50_DefaultFieldValue=" & vbNewLine
            ' Income Details follows End Disability. The chain runs start, source, frequency,
            ' amount, then the end group.
            InsertItem = InsertItem & "F50_Order=f_caf75344a67ac_+1" & vbNewLine
            InsertItem = InsertItem & "F50_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F50_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F50_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F50_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F50_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F50_Search=False" & vbNewLine
            InsertItem = InsertItem & "F50_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F50_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F50_Official=1" & vbNewLine
            InsertItem = InsertItem & "F50_Default=False" & vbNewLine
            InsertItem = InsertItem & "F50_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F50_ClientFilter=[1]" & vbNewLine
            ' Income Details starts a new right-side group after End Disability.
            FormData = findFullPatch(FormData, "f_cd031b2241b85", InsertItem, "F50_", "tclientdetails")


            InsertItem = ""
            InsertItem = InsertItem & "F51_FType=None" & vbNewLine
            InsertItem = InsertItem & "F51_LabelName=Source of Income" & vbNewLine
            InsertItem = InsertItem & "F51_FieldName=f_cd031c87d1b7a" & vbNewLine
            InsertItem = InsertItem & "F51_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F51_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F51_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F51_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F51_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F51_Order=f_cd031b2241b85_+1" & vbNewLine
            InsertItem = InsertItem & "F51_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F51_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F51_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F51_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F51_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F51_Search=False" & vbNewLine
            InsertItem = InsertItem & "F51_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F51_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F51_Official=1" & vbNewLine
            InsertItem = InsertItem & "F51_Default=False" & vbNewLine
            InsertItem = InsertItem & "F51_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F51_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F51_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_RefFieldName=MainSourceOfIncome" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_FieldName=MainSourceOfIncomeCode" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_cd031c87d1b7a", InsertItem, "F51_", "tclientdetails")

            InsertItem = ""
            ' "F51_" is used as the placeholder again; each call swaps it for the field's own
            ' prefix, so the reuse does not clash.
            InsertItem = InsertItem & "F51_FType=None" & vbNewLine
            InsertItem = InsertItem & "F51_LabelName=Income Amount" & vbNewLine
            InsertItem = InsertItem & "F51_FieldName=f_cd031d0e52d6d" & vbNewLine
            InsertItem = InsertItem & "F51_FieldType=Text Box" & vbNewLine
            InsertItem = InsertItem & "F51_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F51_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F51_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F51_DefaultFieldValue=" & vbNewLine
            ' Amount follows Income Frequency even though it is added first. The order of adding
            ' does not matter, only that all fields are present when ReOrderForm runs.
            InsertItem = InsertItem & "F51_Order=f_fed2e0cde115c_+1" & vbNewLine
            InsertItem = InsertItem & "F51_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F51_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F51_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F51_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F51_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F51_Search=False" & vbNewLine
            InsertItem = InsertItem & "F51_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F51_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F51_Official=1" & vbNewLine
            InsertItem = InsertItem & "F51_Default=False" & vbNewLine
            InsertItem = InsertItem & "F51_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F51_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F51_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_FieldName=IncomeAmount" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F51_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_cd031d0e52d6d", InsertItem, "F51_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F53_FType=None" & vbNewLine
            InsertItem = InsertItem & "F53_LabelName=Income Frequency" & vbNewLine
            InsertItem = InsertItem & "F53_FieldName=f_fed2e0cde115c" & vbNewLine
            InsertItem = InsertItem & "F53_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F53_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F53_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F53_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F53_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F53_Order=f_cd031c87d1b7a_+1" & vbNewLine
            InsertItem = InsertItem & "F53_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F53_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F53_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F53_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F53_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F53_Search=False" & vbNewLine
            InsertItem = InsertItem & "F53_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F53_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F53_Official=1" & vbNewLine
            InsertItem = InsertItem & "F53_Default=False" & vbNewLine
            InsertItem = InsertItem & "F53_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F53_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F53_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F53_DSS_RefFieldName=IncomeFrequency" & vbNewLine
            InsertItem = InsertItem & "F53_DSS_FieldName=IncomeFrequencyCode" & vbNewLine
            InsertItem = InsertItem & "F53_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F53_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_fed2e0cde115c", InsertItem, "F53_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F54_FType=None" & vbNewLine
            InsertItem = InsertItem & "F54_LabelName=End Group" & vbNewLine
            InsertItem = InsertItem & "F54_FieldName=f_cd0321c46b2cd" & vbNewLine
            InsertItem = InsertItem & "F54_FieldType=End Group" & vbNewLine
            InsertItem = InsertItem & "F54_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F54_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F54_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F54_DefaultFieldValue=" & vbNewLine
            ' The weekly field was moved after Income Amount above, so the end group follows it
            ' when it exists.
            If HasWeekly Then
                InsertItem = InsertItem & "F54_Order=f_cd031db674da1_+1" & vbNewLine
            Else
                InsertItem = InsertItem & "F54_Order=f_cd031d0e52d6d_+1" & vbNewLine
            End If
            InsertItem = InsertItem & "F54_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F54_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F54_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F54_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F54_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F54_Search=False" & vbNewLine
            InsertItem = InsertItem & "F54_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F54_Official=1" & vbNewLine
            InsertItem = InsertItem & "F54_Default=False" & vbNewLine
            InsertItem = InsertItem & "F54_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F54_ClientFilter=[1]" & vbNewLine
            ' This end group closes Income Details, and Migration Details names it as its anchor.
            FormData = findFullPatch(FormData, "f_cd0321c46b2cd", InsertItem, "F54_", "tclientdetails")
            'End Income Details

            'Start Migration Details
            InsertItem = ""
            InsertItem = InsertItem & "F44_FType=None" & vbNewLine
            InsertItem = InsertItem & "F44_LabelName=Migration Details" & vbNewLine
            InsertItem = InsertItem & "F44_FieldName=f_fed2e0ed41c56" & vbNewLine
            InsertItem = InsertItem & "F44_FieldType=Start Group" & vbNewLine
            InsertItem = InsertItem & "F44_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F44_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F44_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F44_DefaultFieldValue=" & vbNewLine
            ' Migration Details follows the Income Details end group.
            InsertItem = InsertItem & "F44_Order=f_cd0321c46b2cd_+1" & vbNewLine
            InsertItem = InsertItem & "F44_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F44_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F44_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F44_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F44_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F44_Search=False" & vbNewLine
            InsertItem = InsertItem & "F44_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F44_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F44_Official=1" & vbNewLine
            InsertItem = InsertItem & "F44_Default=False" & vbNewLine
            InsertItem = InsertItem & "F44_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F44_ClientFilter=[1]" & vbNewLine
            FormData = findFullPatch(FormData, "f_fed2e0ed41c56", InsertItem, "F44_", "tclientdetails")

            InsertItem = ""
            ' "F8_" and "F1_" are placeholders like the others; the real number comes from
            ' findFullPatch.
            InsertItem = InsertItem & "F8_FType=None" & vbNewLine
            InsertItem = InsertItem & "F8_LabelName=First Arrival Date" & vbNewLine
            InsertItem = InsertItem & "F8_FieldName=f_fe94565c0c21b" & vbNewLine
            InsertItem = InsertItem & "F8_FieldType=Date" & vbNewLine
            InsertItem = InsertItem & "F8_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F8_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F8_Format=Date" & vbNewLine
            InsertItem = InsertItem & "F8_Order=f_fed2e0ed41c56_+1" & vbNewLine
            InsertItem = InsertItem & "F8_Summary=True" & vbNewLine
            InsertItem = InsertItem & "F8_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F8_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F8_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F8_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F8_Search=True" & vbNewLine
            InsertItem = InsertItem & "F8_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F8_Official=1" & vbNewLine
            InsertItem = InsertItem & "F8_Default=True" & vbNewLine
            InsertItem = InsertItem & "F8_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F8_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F8_DSS_Data_Type=date" & vbNewLine
            InsertItem = InsertItem & "F8_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe94565c0c21b", InsertItem, "F8_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1_LabelName=Migration Visa Category" & vbNewLine
            InsertItem = InsertItem & "F1_FieldName=f_fe94593ae7af4" & vbNewLine
            InsertItem = InsertItem & "F1_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F1_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1_Format=Name" & vbNewLine
            InsertItem = InsertItem & "F1_Order=f_fe94565c0c21b_+1" & vbNewLine
            InsertItem = InsertItem & "F1_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F1_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1_Default=True" & vbNewLine
            InsertItem = InsertItem & "F1_ListOnly=True" & vbNewLine
            InsertItem = InsertItem & "F1_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_RefFieldName=MigrationVisaCategory" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_FieldName=MigrationVisaCategoryCode" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe94593ae7af4", InsertItem, "F1_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F1_FType=None" & vbNewLine
            InsertItem = InsertItem & "F1_LabelName=Ancestry" & vbNewLine
            InsertItem = InsertItem & "F1_FieldName=f_fe9459d65a70f" & vbNewLine
            InsertItem = InsertItem & "F1_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F1_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F1_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F1_Format=Name" & vbNewLine
            InsertItem = InsertItem & "F1_Order=f_fe94593ae7af4_+1" & vbNewLine
            InsertItem = InsertItem & "F1_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F1_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F1_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F1_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F1_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F1_Search=False" & vbNewLine
            InsertItem = InsertItem & "F1_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F1_Official=1" & vbNewLine
            InsertItem = InsertItem & "F1_Default=True" & vbNewLine
            InsertItem = InsertItem & "F1_ListOnly=True" & vbNewLine
            InsertItem = InsertItem & "F1_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F1_DL_Count=0" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_RefFieldName=Ancestry" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_FieldName=AncestryCode" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F1_DSS_Mandatory=2" & vbNewLine
            FormData = findFullPatch(FormData, "f_fe9459d65a70f", InsertItem, "F1_", "tclientdetails")

            InsertItem = ""
            InsertItem = InsertItem & "F46_FType=None" & vbNewLine
            InsertItem = InsertItem & "F46_LabelName=End Migration" & vbNewLine
            InsertItem = InsertItem & "F46_FieldName=f_fed2e0ffe48d3" & vbNewLine
            InsertItem = InsertItem & "F46_FieldType=End Group" & vbNewLine
            InsertItem = InsertItem & "F46_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F46_RightSide=True" & vbNewLine
            InsertItem = InsertItem & "F46_Format=Alphanumeric" & vbNewLine
            InsertItem = InsertItem & "F46_DefaultFieldValue=" & vbNewLine
            ' End Migration follows Ancestry and closes the group.
            InsertItem = InsertItem & "F46_Order=f_fe9459d65a70f_+1" & vbNewLine
            InsertItem = InsertItem & "F46_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F46_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F46_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F46_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F46_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F46_Search=False" & vbNewLine
            InsertItem = InsertItem & "F46_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F46_Official=1" & vbNewLine
            InsertItem = InsertItem & "F46_Default=False" & vbNewLine
            InsertItem = InsertItem & "F46_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F46_ClientFilter=[1]" & vbNewLine
            FormData = findFullPatch(FormData, "f_fed2e0ffe48d3", InsertItem, "F46_", "tclientdetails")


            'Order Step
            FormData = ReOrderForm(FormData)
            'Migration And Income patch replacement end
            'REplace Client Details Form
            If Not id = -1 Then
                ' The text saved here already has numeric Order values from ReOrderForm.
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            'Basic Assessment Form
            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")
            changeListTmp.Clear()
            ' Higher Order values come first, so 100 down to 90 fixes the sequence of the referral
            ' form.
            ChangeData.item = "Order"
            ChangeData.value = "100"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55aefa8149a6", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "99"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af42b1f856", changeListTmp, Found)
            'Insert Purpose
            InsertItem = ""
            InsertItem = InsertItem & "F2_FType=None" & vbNewLine
            InsertItem = InsertItem & "F2_LabelName=Purpose" & vbNewLine
            InsertItem = InsertItem & "F2_FieldName=f_c55af534e2306" & vbNewLine
            InsertItem = InsertItem & "F2_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F2_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F2_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F2_Format=Name" & vbNewLine
            ' "F2_" through "F5_" here carry plain numbers, 98 and below, so these inserts need no
            ' anchor field in the form.
            InsertItem = InsertItem & "F2_Order=98" & vbNewLine
            InsertItem = InsertItem & "F2_Summary=True" & vbNewLine
            InsertItem = InsertItem & "F2_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F2_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F2_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F2_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F2_Search=True" & vbNewLine
            InsertItem = InsertItem & "F2_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F2_Official=1" & vbNewLine
            InsertItem = InsertItem & "F2_Default=False" & vbNewLine
            InsertItem = InsertItem & "F2_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F2_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F2_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F2_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_RefFieldName=ReferralPurpose" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_FieldName=PurposeCode" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_Mandatory=1" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55af534e2306", InsertItem, "F2_", "cid_c55b06c5c83e6")
            'Remove Internal Service
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ' Order 97 puts this field after the Purpose field at 98.
            ChangeData.value = "97"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af8d3bb236", changeListTmp, Found)
            'Insert Internal Service
            InsertItem = ""
            InsertItem = InsertItem & "F4_FType=None" & vbNewLine
            InsertItem = InsertItem & "F4_LabelName=To Internal Service" & vbNewLine
            InsertItem = InsertItem & "F4_FieldName=f_c55b00488ece6" & vbNewLine
            InsertItem = InsertItem & "F4_FieldType=Start Group" & vbNewLine
            InsertItem = InsertItem & "F4_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F4_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F4_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F4_Order=96" & vbNewLine
            InsertItem = InsertItem & "F4_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F4_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F4_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F4_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F4_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F4_Search=False" & vbNewLine
            InsertItem = InsertItem & "F4_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F4_Official=1" & vbNewLine
            InsertItem = InsertItem & "F4_Default=False" & vbNewLine
            InsertItem = InsertItem & "F4_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F4_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F4_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F4_DefaultValue=False" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55b00488ece6", InsertItem, "F4_", "cid_c55b06c5c83e6")
            'Insert Purpose
            InsertItem = ""
            InsertItem = InsertItem & "F5_FType=None" & vbNewLine
            InsertItem = InsertItem & "F5_LabelName=Purpose" & vbNewLine
            InsertItem = InsertItem & "F5_FieldName=f_c55b016343da6" & vbNewLine
            InsertItem = InsertItem & "F5_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F5_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F5_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F5_Format=Name" & vbNewLine
            InsertItem = InsertItem & "F5_Order=95" & vbNewLine
            InsertItem = InsertItem & "F5_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F5_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F5_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F5_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F5_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F5_Search=False" & vbNewLine
            InsertItem = InsertItem & "F5_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F5_Official=1" & vbNewLine
            InsertItem = InsertItem & "F5_Default=False" & vbNewLine
            InsertItem = InsertItem & "F5_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F5_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F5_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_RefFieldName=ReferralPurpose" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_FieldName=PurposeCode" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_Mandatory=1" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55b016343da6", InsertItem, "F5_", "cid_c55b06c5c83e6")
            'Shift Up ALl Items
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "94"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b0404373e6", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "93"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b2b6e48cf", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "92"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b7e827738", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "91"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b87dd5e93", changeListTmp, Found)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "90"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b05a2ce7f6", changeListTmp, Found)
            'Add Refferral Fields As Required
            InsertItem = ""
            ' Each removal renumbers the later fields, so each index is looked up again. The text
            ' is empty, so findFullPatch only cuts the block and adds no column; "F8_" has no
            ' effect.
            pindex = findIndexInForm(FormData, "f_cd0368876463c")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0368876463c", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd0369d378939")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0369d378939", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd036c71a0aea")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd036c71a0aea", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_c9fe31e250499")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_c9fe31e250499", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd0374380cde9")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0374380cde9", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            ' ReOrderForm runs after the removals and renumbers the 100 to 90 values into a
            ' count-down from the left line count, following their sequence.
            FormData = ReOrderForm(FormData)
            '
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
            ' Added with no declared type and only when missing, so a second run adds nothing.
            If ColumnNameExists("tgservice", "num_u_clients") = False Then
                ExeQuery("ALTER TABLE tgservice ADD num_u_clients", 0)
            End If
            ' Also called at the end of the 2.4 block, so a database below 2.35 reaches it twice
            ' in one run.
            LaunchWebsite("dss_update.html")
            'End New Patch
        End If
        ' Repeats the referral form changes while the marker column is missing. findFullPatch
        ' replaces an existing block, so the inserts still leave one copy of each field.
        If gVersionDatabase < 2.36 Or Not hasConvertedFields Then
            Dim id3 As Long
            Dim Found2 As Boolean
            ' Flags the conversion again whenever this block runs, including runs where only the
            ' marker column is missing.
            ConvertFields = 1
            ' id3 is a separate id for this block's loads and saves.
            FormData = GetClientDetails(id3)
            Dim changeListTmp As New List(Of changeFormItem)
            changeListTmp.Clear()
            Dim ChangeData As changeFormItem
            ' Format=Alphanumeric goes on f_fed2e0cde115c, the field added as Income Frequency.
            ChangeData.item = "Format"
            ChangeData.value = "Alphanumeric"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_fed2e0cde115c", changeListTmp, Found2)
            'Replace Form Data
            If Not id3 = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id3, False, 0)
            End If
            'Change Purpose Format From name to Alphanumeric
            FormData = GetServiceForm(id3, "cid_fef0c13e05568")
            changeListTmp.Clear()
            ChangeData.item = "Format"
            ChangeData.value = "Alphanumeric"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_fee35147866d0", changeListTmp, Found2)
            'Replace Form Data
            If Not id3 = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id3, False, 0)
            End If

            FormData = GetServiceForm(id3, "cid_c55b06c5c83e6")
            'Move Service To Start Of Form
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "100"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55aefa8149a6", changeListTmp, Found2)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "99"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af42b1f856", changeListTmp, Found2)
            'Insert Purpose
            Dim InsertItem As String = ""
            InsertItem = InsertItem & "F2_FType=None" & vbNewLine
            InsertItem = InsertItem & "F2_LabelName=Purpose" & vbNewLine
            InsertItem = InsertItem & "F2_FieldName=f_c55af534e2306" & vbNewLine
            InsertItem = InsertItem & "F2_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F2_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F2_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F2_Format=Name" & vbNewLine
            InsertItem = InsertItem & "F2_Order=98" & vbNewLine
            InsertItem = InsertItem & "F2_Summary=True" & vbNewLine
            InsertItem = InsertItem & "F2_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F2_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F2_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F2_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F2_Search=True" & vbNewLine
            InsertItem = InsertItem & "F2_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F2_Official=1" & vbNewLine
            InsertItem = InsertItem & "F2_Default=False" & vbNewLine
            InsertItem = InsertItem & "F2_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F2_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F2_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F2_DefaultValue=False" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_RefFieldName=ReferralPurpose" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_FieldName=PurposeCode" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F2_DSS_Mandatory=1" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55af534e2306", InsertItem, "F2_", "cid_c55b06c5c83e6")
            'Remove Internal Service
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "97"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af8d3bb236", changeListTmp, Found2)
            'Insert Internal Service
            InsertItem = ""
            InsertItem = InsertItem & "F4_FType=None" & vbNewLine
            InsertItem = InsertItem & "F4_LabelName=To Internal Service" & vbNewLine
            InsertItem = InsertItem & "F4_FieldName=f_c55b00488ece6" & vbNewLine
            InsertItem = InsertItem & "F4_FieldType=Start Group" & vbNewLine
            InsertItem = InsertItem & "F4_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F4_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F4_Format=Decimal" & vbNewLine
            InsertItem = InsertItem & "F4_Order=96" & vbNewLine
            InsertItem = InsertItem & "F4_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F4_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F4_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F4_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F4_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F4_Search=False" & vbNewLine
            InsertItem = InsertItem & "F4_FixedList=False" & vbNewLine
            InsertItem = InsertItem & "F4_Official=1" & vbNewLine
            InsertItem = InsertItem & "F4_Default=False" & vbNewLine
            InsertItem = InsertItem & "F4_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F4_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F4_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F4_DefaultValue=False" & vbNewLine
            ' This copy of the To Internal Service block carries four DSS_ lines that the 2.35
            ' copy lacks; findFullPatch swaps the whole block, so this later copy is the one that
            ' stays.
            InsertItem = InsertItem & "F4_DSS_RefFieldName=ReferralPurpose" & vbNewLine
            InsertItem = InsertItem & "F4_DSS_FieldName=PurposeCode" & vbNewLine
            InsertItem = InsertItem & "F4_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F4_DSS_Mandatory=1" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55b00488ece6", InsertItem, "F4_", "cid_c55b06c5c83e6")
            'Insert Purpose
            InsertItem = ""
            InsertItem = InsertItem & "F5_FType=None" & vbNewLine
            InsertItem = InsertItem & "F5_LabelName=Purpose" & vbNewLine
            InsertItem = InsertItem & "F5_FieldName=f_c55b016343da6" & vbNewLine
            InsertItem = InsertItem & "F5_FieldType=Drop Down Menu" & vbNewLine
            InsertItem = InsertItem & "F5_FieldDelete=0" & vbNewLine
            InsertItem = InsertItem & "F5_RightSide=False" & vbNewLine
            InsertItem = InsertItem & "F5_Format=Name" & vbNewLine
            InsertItem = InsertItem & "F5_Order=95" & vbNewLine
            InsertItem = InsertItem & "F5_Summary=False" & vbNewLine
            InsertItem = InsertItem & "F5_Mandatory=False" & vbNewLine
            InsertItem = InsertItem & "F5_Multiline=False" & vbNewLine
            InsertItem = InsertItem & "F5_Protect=False" & vbNewLine
            InsertItem = InsertItem & "F5_Unique=False" & vbNewLine
            InsertItem = InsertItem & "F5_Search=False" & vbNewLine
            InsertItem = InsertItem & "F5_FixedList=True" & vbNewLine
            InsertItem = InsertItem & "F5_Official=1" & vbNewLine
            InsertItem = InsertItem & "F5_Default=False" & vbNewLine
            InsertItem = InsertItem & "F5_ListOnly=False" & vbNewLine
            InsertItem = InsertItem & "F5_ClientFilter=[1]" & vbNewLine
            InsertItem = InsertItem & "F5_DefaultFieldValue=" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_RefFieldName=ReferralPurpose" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_FieldName=PurposeCode" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_Data_Type=string" & vbNewLine
            InsertItem = InsertItem & "F5_DSS_Mandatory=1" & vbNewLine
            FormData = findFullPatch(FormData, "f_c55b016343da6", InsertItem, "F5_", "cid_c55b06c5c83e6")
            'Shift Up ALl Items
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "94"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b0404373e6", changeListTmp, Found2)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "93"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b2b6e48cf", changeListTmp, Found2)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "92"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b7e827738", changeListTmp, Found2)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "91"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_cd69b87dd5e93", changeListTmp, Found2)
            changeListTmp.Clear()
            ChangeData.item = "Order"
            ChangeData.value = "90"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b05a2ce7f6", changeListTmp, Found2)
            'Add Refferral Fields As Required
            InsertItem = ""
            Dim pindex As Integer = findIndexInForm(FormData, "f_cd0368876463c")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0368876463c", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd0369d378939")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0369d378939", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd036c71a0aea")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd036c71a0aea", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_c9fe31e250499")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_c9fe31e250499", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If

            InsertItem = ""
            pindex = findIndexInForm(FormData, "f_cd0374380cde9")
            If pindex >= 0 Then
                FormData = findFullPatch(FormData, "f_cd0374380cde9", InsertItem, "F8_", "cid_c55b06c5c83e6")
                FormData = updateIndexes(FormData, pindex)
            End If
            ' Renumbers the 100 to 90 values again after this block's inserts and removals.
            FormData = ReOrderForm(FormData)
            '
            If Not id3 = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id3, False, 0)
            End If
            'End Form Fix Referrales
        End If

        ' Reapplies the same defaults the 2.35 block set.
        If gVersionDatabase < 2.39 Or Not hasConvertedFields Then
            Dim id5 As Long
            Dim Found5 As Boolean
            FormData = GetClientDetails(id5)
            Dim changeListTmp As New List(Of changeFormItem)
            changeListTmp.Clear()
            Dim ChangeData As changeFormItem
            ChangeData.item = "Mandatory"
            ChangeData.value = "False"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_fe9447149871d", changeListTmp, Found5)
            changeListTmp.Clear()
            ChangeData.item = "Mandatory"
            ChangeData.value = "False"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_fe944d9e6b131", changeListTmp, Found5)
            changeListTmp.Clear()
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "Female"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "Female"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c4f782901bf10", changeListTmp, Found5)
            changeListTmp.Clear()
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "English"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "English"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c5456d54c35b0", changeListTmp, Found5)
            changeListTmp.Clear()
            ChangeData.item = "DefaultFieldValue"
            ChangeData.value = "No"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DefaultValue"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_Count"
            ChangeData.value = "1"
            changeListTmp.Add(ChangeData)
            ChangeData.item = "DL_0"
            ChangeData.value = "No"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c54567555b640", changeListTmp, Found5)
            ' Saved only when a form was found and the text is not empty.
            If Not id5 = -1 And Len(FormData) > 0 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id5, False, 0)
            End If
        End If
        ' Both receive the marker state read at the start, not the column added below, and they
        ' check the version themselves.
        FixReferralForm(hasConvertedFields)
        MainFormPatch(hasConvertedFields)
        ' DropColumns inside rebuilds the whole client table each time this block runs, even when
        ' none of the listed columns is left.
        If gVersionDatabase < 2.42 Or Not hasConvertedFields Then
            ' Rebuilds tclientdetails without these columns. Their values are not moved to any
            ' other table here.
            DropColumns("tclientdetails", "f_c55af534e2306,f_c55b00488ece6,f_c55b016343da6,f_c4f594079d9c9,f_c56abd96faead,f_c4f58f30c8029,f_c4f58f8900f89,f_c4f58fdbded69,f_c56ab4e23bd5d,f_c56ab911F49fd,f_c56abd214e67d,f_c56abdc97a29d")
            ' The three referral columns are added to the referral table empty.
            If ColumnNameExists("cid_c55b06c5c83e6", "f_c55af534e2306") = False Then
                ExeQuery("ALTER TABLE cid_c55b06c5c83e6 ADD f_c55af534e2306", 0)
            End If
            If ColumnNameExists("cid_c55b06c5c83e6", "f_c55b00488ece6") = False Then
                ExeQuery("ALTER TABLE cid_c55b06c5c83e6 ADD f_c55b00488ece6", 0)
            End If
            If ColumnNameExists("cid_c55b06c5c83e6", "f_c55b016343da6") = False Then
                ExeQuery("ALTER TABLE cid_c55b06c5c83e6 ADD f_c55b016343da6", 0)
            End If
            ' Added last in this block, so hasConvertedFields is True on the next run.
            If ColumnNameExists("toutlet", "dss_outlet_name") = False Then
                ExeQuery("ALTER TABLE toutlet ADD dss_outlet_name", 0)
            End If
        End If
        ' Only this block sets the return value to True.
        If gVersionDatabase < 2.4 Or Not hasConvertedFields Then
            Dim id5 As Long
            Dim Found5 As Boolean
            FormData = GetClientDetails(id5)
            Dim changeListTmp As New List(Of changeFormItem)
            changeListTmp.Clear()
            Dim ChangeData As changeFormItem
            ChangeData.item = "Mandatory"
            ChangeData.value = "False"
            changeListTmp.Add(ChangeData)
            ' The same consent Mandatory edits as the 2.39 block.
            FormData = findPatch(FormData, "f_fe9447149871d", changeListTmp, Found5)
            changeListTmp.Clear()
            ChangeData.item = "Mandatory"
            ChangeData.value = "False"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_fe944d9e6b131", changeListTmp, Found5)

            If Not id5 = -1 And Len(FormData) > 0 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id5, False, 0)
            End If
            LaunchWebsite("dss_update.html")
            NewTalmerenPatch = True
        Else
            NewTalmerenPatch = False
        End If

        Return NewTalmerenPatch
    End Function
    ''' <summary>
    ''' Removes columns by rebuilding the table: the kept columns are copied into t1_backup, the old
    ''' table is renamed to tempTable, and the copy is renamed into place, all in one transaction.
    ''' StrDropColumn is a comma-separated list of names.
    ''' </summary>
    Sub DropColumns(IDCode As String, StrDropColumn As String)
        Dim tmpFields As String = ""
        Dim strSelect As String = ""
        Dim SQLCommand As String = ""
        Dim tmpFieldName As String
        Dim countColumns As Long
        Dim SQLFields As String = ""
        Dim tmpStrInsert = ""
        Dim reqFields As String = ""
        ' These columns are declared in the new table even when the source lacks them; they stay
        ' empty then.
        If IDCode = "tclientdetails" Then
            reqFields = ",slk,sad,data_source,client_type INTEGER"
        Else
            reqFields = ",group_id INTEGER,client_id INTEGER,shared_id INTEGER"
        End If

        SelQuery("SELECT * FROM " & IDCode, 0, 0, True)
        ' Reads the number of columns of the select just run.
        countColumns = SQLitening.slGetColumnCount(0)
        ' These are fixed typed columns. Kept columns not named here are added after them with no
        ' declared type.
        Dim strInsert = "id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,emp_id INTEGER,outlet_id INTEGER" & reqFields
        ' Columns are numbered from 1 in this loop.
        For i = 1 To countColumns
            ' Name of column i of that select.
            strSelect = slsGetColumnName(i, 0)
            ' This is a substring test on the comma list, so any column whose name occurs inside
            ' that text is dropped too.
            If InStr(StrDropColumn, strSelect) = 0 Then
                ' Columns already in the fixed list are not declared twice but are still copied.
                If InStr(strInsert, strSelect) = 0 Then
                    ' Example: columns id, date, f_a and f_b with "f_b" dropped. f_a is added to
                    ' the declaration, while id and date are already in the fixed list and are
                    ' only copied.
                    tmpFields = tmpFields & "," & strSelect
                End If
                If i > 1 Then
                    tmpStrInsert = tmpStrInsert & ","
                End If
                ' tmpStrInsert lists the kept columns in source order and serves as both the
                ' insert list and the select list, so each value lands in the column of the same
                ' name.
                tmpStrInsert = tmpStrInsert & strSelect
            End If
        Next
        ' The select is closed before the rebuild starts.
        InputCloseSelect(0)
        ' Clears any tempTable left by an earlier run, since the rename below needs the name free.
        ExeQuery("Drop Table If Exists tempTable", 0)
        ' Row count before the copy, compared with the count after it.
        Dim xPos4 As Long = GetTotal(IDCode, 0, 0, True)
        SQLCommand = "BEGIN TRANSACTION;"
        ' t1_backup declares the fixed columns first, then each kept column not already named.
        SQLCommand = SQLCommand & "CREATE TABLE t1_backup(" & strInsert & tmpFields & ");"
        SQLCommand = SQLCommand & "INSERT INTO t1_backup(" & tmpStrInsert & ") SELECT " & tmpStrInsert & " FROM " & IDCode & ";"
        ' The original survives as tempTable until the counts are compared.
        SQLCommand = SQLCommand & "ALTER TABLE " & IDCode & " RENAME TO tempTable;"
        SQLCommand = SQLCommand & "ALTER TABLE t1_backup RENAME TO " & IDCode & " ;"
        SQLCommand = SQLCommand & "COMMIT;"

        ' All six statements go in one ExeQuery call.
        ExeQuery(SQLCommand, 0)
        ' Counted on the new table, which now has the name IDCode.
        Dim xPos5 As Long = GetTotal(IDCode, 0, 0, True)
        ' On a count mismatch the new table is dropped and the original, kept as tempTable, is
        ' renamed back.
        If Not xPos4 = xPos5 Then
            ' The rebuilt table is dropped first, so the original can take its name back.
            ExeQuery("DROP TABLE " & IDCode, 0)
            ExeQuery("ALTER TABLE tempTable RENAME TO " & IDCode & " ;", 0)
            MsgBox("Error Deleting Fields")
            Exit Sub
        End If
        ' Reached only when the counts match; the original copy is removed.
        ExeQuery("DROP TABLE tempTable", 0)
        ' VACUUM rebuilds the file so the space of the dropped table is released.
        ExeQuery("VACUUM", 0)
    End Sub
    ''' <summary>
    ''' Adds the activity header lines and the "[DSS]" names to the Emergency Relief, referral and
    ''' assessment forms.
    ''' </summary>
    Sub MainFormPatch(IsDSSOuletName As Boolean)
        Dim id As Long
        Dim FormData As String
        ' Both blocks below can run in one call; this one runs for databases below 2.517.
        If gVersionDatabase < 2.517 Then
            ' The form whose glbFormName is set to Emergency Relief is loaded first.
            FormData = GetServiceForm(id, "cid_c4f8151a57020")
            ' The renamed text is stored only together with the header below. A form that already
            ' has glbActivityVisible therefore never gets a second "[DSS]".
            FormData = Replace(FormData, "glbFormName=Emergency Relief", "glbFormName=Emergency Relief [DSS]")
            ' glbActivityVisible marks a form that already has the header.
            If FormData.IndexOf("glbActivityVisible") < 0 Then
                'Insert Activity Code
                Dim insert As String = ""
                insert = insert & "glbActivityVisible=False" & vbNewLine
                insert = insert & "glbActivityID=7" & vbNewLine
                insert = insert & "glbServiceVisible=False" & vbNewLine
                insert = insert & "glbServiceID=-1" & vbNewLine
                ' The header goes in front of the existing lines.
                FormData = insert & FormData
                If Not id = -1 Then
                    InputClear("tform")
                    InputAdd(FormData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
                ' The list name in tform.formname is stored separately from the text, through
                ' InputEncrypt, so it is updated on its own.
                ExeQuery("UPDATE tform SET formname='" + InputEncrypt("Emergency Relief [DSS]", 2, False) + "' WHERE idcode='" + InputEncrypt("cid_c4f8151a57020", 2, False) + "'", 0)
            End If
            ' The referral form only gets the header here; its name is changed in the block below.
            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")
            If FormData.IndexOf("glbActivityVisible") < 0 Then
                'Insert Activity Code
                Dim insert As String = ""
                insert = insert & "glbActivityVisible=True" & vbNewLine
                insert = insert & "glbActivityID=0" & vbNewLine
                insert = insert & "glbServiceVisible=False" & vbNewLine
                ' glbServiceID is 0 here, while the lower block writes 2 for this form; whichever
                ' block adds the header first decides.
                insert = insert & "glbServiceID=0" & vbNewLine
                FormData = insert & FormData
                If Not id = -1 Then
                    InputClear("tform")
                    InputAdd(FormData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
            End If
        End If

        ' For a database below 2.42, the block above has already given the Emergency Relief and
        ' referral forms their header, so both are skipped here. The assessment form is handled
        ' only here.
        If gVersionDatabase < 2.42 Or Not IsDSSOuletName Then
            'Service Form Update
            'Emergency Relief Service
            FormData = GetServiceForm(id, "cid_c4f8151a57020")
            ' The same Emergency Relief step as above, for databases that reach this block through
            ' the 2.42 test or the missing marker.
            FormData = Replace(FormData, "glbFormName=Emergency Relief", "glbFormName=Emergency Relief [DSS]")
            If FormData.IndexOf("glbActivityVisible") < 0 Then
                'Insert Activity Code
                Dim insert As String = ""
                insert = insert & "glbActivityVisible=False" & vbNewLine
                insert = insert & "glbActivityID=7" & vbNewLine
                insert = insert & "glbServiceVisible=False" & vbNewLine
                insert = insert & "glbServiceID=-1" & vbNewLine
                FormData = insert & FormData
                If Not id = -1 Then
                    InputClear("tform")
                    InputAdd(FormData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
                ExeQuery("UPDATE tform SET formname='" + InputEncrypt("Emergency Relief [DSS]", 2, False) + "' WHERE idcode='" + InputEncrypt("cid_c4f8151a57020", 2, False) + "'", 0)
            End If

            'Referral
            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")
            FormData = Replace(FormData, "glbFormName=Referral", "glbFormName=Referral [DSS]")
            If FormData.IndexOf("glbActivityVisible") < 0 Then
                Dim insert As String = ""
                insert = insert & "glbActivityVisible=True" & vbNewLine
                insert = insert & "glbActivityID=0" & vbNewLine
                insert = insert & "glbServiceVisible=False" & vbNewLine
                insert = insert & "glbServiceID=2" & vbNewLine
                FormData = insert & FormData
                If Not id = -1 Then
                    InputClear("tform")
                    InputAdd(FormData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
                ' The list name is updated only when the header was just added.
                ExeQuery("UPDATE tform SET formname='" + InputEncrypt("Referral [DSS]", 2, False) + "' WHERE idcode='" + InputEncrypt("cid_c55b06c5c83e6", 2, False) + "'", 0)
            End If

            'Client Assesment Service
            FormData = GetServiceForm(id, "cid_fef0c13e05568")
            ' The assessment form's name changes from Client/Session Assessment; an assessment
            ' form that already has glbActivityVisible keeps its old glbFormName.
            FormData = Replace(FormData, "glbFormName=Client/Session Assessment", "glbFormName=Client Assessment Score [DSS]")
            If FormData.IndexOf("glbActivityVisible") < 0 Then
                Dim insert As String = ""
                insert = insert & "glbActivityVisible=True" & vbNewLine
                insert = insert & "glbActivityID=0" & vbNewLine
                insert = insert & "glbServiceVisible=False" & vbNewLine
                insert = insert & "glbServiceID=1" & vbNewLine
                FormData = insert & FormData
                If Not id = -1 Then
                    InputClear("tform")
                    InputAdd(FormData, "data", 2, True)
                    InputUpdate(id, False, 0)
                End If
                ExeQuery("UPDATE tform SET formname='" + InputEncrypt("Client Assessment Score [DSS]", 2, False) + "' WHERE idcode='" + InputEncrypt("cid_fef0c13e05568", 2, False) + "'", 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets Summary flags on client details and the referral form and switches glbFTGeneric on the
    ''' assessment form, saving each form right after its change.
    ''' </summary>
    Sub FixReferralForm(IsDSSOuletName As Boolean)
        'fix referralform
        If gVersionDatabase < 2.42 Or Not IsDSSOuletName Then
            Dim id As Long
            Dim FormData As String
            Dim changeListTmp As List(Of changeFormItem)
            Dim ChangeData As changeFormItem
            Dim Ok As Boolean
            changeListTmp = New List(Of changeFormItem)

            ' Client details is loaded here by table name through GetServiceForm rather than
            ' GetClientDetails.
            FormData = GetServiceForm(id, "tclientdetails")
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "False"
            changeListTmp.Add(ChangeData)
            ' f_fe94565c0c21b is the First Arrival Date field that DSSPatch2015_3 adds with
            ' Summary=True; this turns that flag off.
            FormData = findPatch(FormData, "f_fe94565c0c21b", changeListTmp, Ok)
            'Replace Form Data
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If

            'Fix Managment And Admin Case Study Page
            FormData = GetServiceForm(id, "cid_fef0c13e05568")
            ' Sets glbFTGeneric to -1 on the assessment form; OASISPatch2016 sets another form's
            ' value to 0.
            FormData = Replace(FormData, "glbFTGeneric=0", "glbFTGeneric=-1")
            'Replace Form Data
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If

            FormData = GetServiceForm(id, "cid_c55b06c5c83e6")
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            ' The five referral fields, including the Purpose and internal service fields added by
            ' DSSPatch2015_3, get Summary=True.
            FormData = findPatch(FormData, "f_c55aefa8149a6", changeListTmp, Ok)
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af42b1f856", changeListTmp, Ok)
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55af534e2306", changeListTmp, Ok)
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b00488ece6", changeListTmp, Ok)
            changeListTmp.Clear()
            ChangeData.item = "Summary"
            ChangeData.value = "True"
            changeListTmp.Add(ChangeData)
            FormData = findPatch(FormData, "f_c55b016343da6", changeListTmp, Ok)
            If Not id = -1 Then
                InputClear("tform")
                InputAdd(FormData, "data", 2, True)
                InputUpdate(id, False, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts stored client values once: disability text into four check boxes, old indigenous
    ''' codes into new ones, and income bands into weekly amounts.
    ''' </summary>
    Sub ConvertDatabaseFields()
        'Separate Cancer And Emotional Disturbance in the Tables
        If ConvertFields = 1 And gEmployeeID > 0 Then
            ' Runs only after DSSPatch2015_3 has set ConvertFields, and only when gEmployeeID is
            ' above 0.
            ShowWaitMessage("Updating, Please wait...", True, "")
            ' All five columns must exist, or no disability value is mapped.
            If ColumnNameExists("tclientdetails", "f_caf7529212720") = True And ColumnNameExists("tclientdetails", "f_fec55ef6929c7") = True And ColumnNameExists("tclientdetails", "f_fec55eeba70a8") = True And ColumnNameExists("tclientdetails", "f_fec55edd7fc97") = True And ColumnNameExists("tclientdetails", "f_fec55ec5b1b04") = True Then
                ' Stored values are compared in their InputEncrypt form (argument 1), while the
                ' check box value '1.00' is written as plain text. The old text stays in
                ' f_caf7529212720.
                ExeQuery("UPDATE tclientdetails SET f_fec55ef6929c7='1.00' WHERE f_caf7529212720='" + InputEncrypt("Autism", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Developmental delay", 1, False) + "'  OR f_caf7529212720='" + InputEncrypt("Intellectual disability", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Specific learning disability", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Traumatic brain injury", 1, False) + "'", 0)
                ' The four value lists share no entries, so each old value ticks exactly one box,
                ' and a value in none of them ticks nothing.
                ExeQuery("UPDATE tclientdetails SET f_fec55eeba70a8='1.00' WHERE f_caf7529212720='" + InputEncrypt("Emotional disturbance", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Psychiatric", 1, False) + "'", 0)
                ExeQuery("UPDATE tclientdetails SET f_fec55edd7fc97='1.00' WHERE f_caf7529212720='" + InputEncrypt("Deaf - blindness", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Deafness", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Hearing impairment", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Speech or language impairment", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Visual impairment, including blindness", 1, False) + "'", 0)
                ExeQuery("UPDATE tclientdetails SET f_fec55ec5b1b04='1.00' WHERE f_caf7529212720='" + InputEncrypt("Multiple disabilities", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Orthopedic impairment", 1, False) + "' OR f_caf7529212720='" + InputEncrypt("Other health impairment", 1, False) + "'", 0)
            End If
            ' Runs only when the indigenous status column exists.
            If ColumnNameExists("tclientdetails", "f_c54567555b640") = True Then
                ' Anglo and CALD become No; ATSI becomes the full name.
                ExeQuery("UPDATE tclientdetails SET f_c54567555b640='" + InputEncrypt("No", 1, False) + "' WHERE f_c54567555b640='" + InputEncrypt("Anglo", 1, False) + "' OR f_c54567555b640='" + InputEncrypt("CALD", 1, False) + "'", 0)
                ExeQuery("UPDATE tclientdetails SET f_c54567555b640='" + InputEncrypt("Aboriginal and Torres Strait Islander", 1, False) + "' WHERE f_c54567555b640='" + InputEncrypt("ATSI", 1, False) + "'", 0)
            End If
            ' The amount column is overwritten in place, so a row converted once no longer matches
            ' any band text on a later run.
            If ColumnNameExists("tclientdetails", "f_cd031d0e52d6d") = True And ColumnNameExists("tclientdetails", "f_fed2e0cde115c") = True Then
                ' Each band is matched both encrypted and as plain text. The amount is written
                ' plain and the frequency encrypted as Weekly. Amounts are about the band's top
                ' divided by 52: 20,000 / 52 = 384.6, stored as 384.00.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='384.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "' WHERE f_cd031d0e52d6d='" + InputEncrypt("$0 to $20,000", 1, False) + "' OR f_cd031d0e52d6d='$0 to $20,000'", 0)
                ' 40,000 / 52 = 769.2 is stored here as 770.00, and 60,000 / 52 = 1153.8 is stored
                ' as 1154.00, so this first set is not cut down the way the second set is.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='770.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$20,001 to $40,000", 1, False) + "' OR f_cd031d0e52d6d='$20,001 to $40,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1154.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$40,001 to $60,000", 1, False) + "' OR f_cd031d0e52d6d='$40,001 to $60,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1538.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$60,001 to $80,000", 1, False) + "' OR f_cd031d0e52d6d='$60,001 to $80,000'", 0)
                ' An open-ended top band gets the same amount as the band below it, here 1538.00;
                ' "More than $ 100,000" likewise gets 1923.00.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1538.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$80,001 and over", 1, False) + "' OR f_cd031d0e52d6d='$80,001 and over'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='0.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("No income", 1, False) + "' OR f_cd031d0e52d6d='No income'", 0)
                ' "Not stated" empties the amount and leaves the frequency as it was.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='' WHERE f_cd031d0e52d6d='" + InputEncrypt("Not stated", 1, False) + "' OR f_cd031d0e52d6d='Not stated'", 0)
                ' The second set of band texts has a space after "$"; 10,000 / 52 = 192.3 gives
                ' 192.00.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='192.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("Less than $ 10,000", 1, False) + "' OR f_cd031d0e52d6d='Less than $ 10,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='384.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 10,000 - $ 20,000", 1, False) + "' OR f_cd031d0e52d6d='$ 10,000 - $ 20,000'", 0)
                ' 30,000 / 52 = 576.9, stored as 576.00. This second set of bands is cut down
                ' rather than rounded.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='576.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 20,001 - $ 30,000", 1, False) + "' OR f_cd031d0e52d6d='$ 20,001 - $ 30,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='769.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 30,001 - $ 40,000", 1, False) + "' OR f_cd031d0e52d6d='$ 30,001 - $ 40,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='961.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 40,001 - $ 50,000", 1, False) + "' OR f_cd031d0e52d6d='$ 40,001 - $ 50,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1153.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 50,001 - $ 60,000", 1, False) + "' OR f_cd031d0e52d6d='$ 50,001 - $ 60,000'", 0)
                ' 70,000 / 52 = 1346.2 gives 1346.00.
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1346.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 60,001 - $ 70,000", 1, False) + "' OR f_cd031d0e52d6d='$ 60,001 - $ 70,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1538.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 70,001 - $ 80,000", 1, False) + "' OR f_cd031d0e52d6d='$ 70,001 - $ 80,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1730.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 80,001 - $ 90,000", 1, False) + "' OR f_cd031d0e52d6d='$ 80,001 - $ 90,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1923.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("$ 90,001 - $ 100,000", 1, False) + "' OR f_cd031d0e52d6d='$ 90,001 - $ 100,000'", 0)
                ExeQuery("UPDATE tclientdetails SET f_cd031d0e52d6d='1923.00',f_fed2e0cde115c='" + InputEncrypt("Weekly", 1, False) + "'  WHERE f_cd031d0e52d6d='" + InputEncrypt("More than $ 100,000", 1, False) + "' OR f_cd031d0e52d6d='More than $ 100,000'", 0)
            End If
            ' Cleared so the conversion does not repeat until DSSPatch2015_3 flags it again.
            ConvertFields = 0
            ' Called with False after the updates, pairing the call with True at the start.
            ShowWaitMessage("", False, "")
        End If
    End Sub
End Module
