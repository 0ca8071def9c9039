Partial Module mdlAutoReport


    ''' <summary>
    ''' Each call advances ColorCount2 and returns the colour for the new value, so successive calls
    ''' cycle through a fixed set of 16 colours. The counter wraps from 16 to 0, so a counter
    ''' starting at 0 gives case 1 on the first call and case 0 on the sixteenth.
    ''' </summary>
    Public Function GenerateRandomColor2(ByVal nColor As Color)

        On Error Resume Next
        ColorCount2 = ColorCount2 + 1
        If ColorCount2 = 16 Then ColorCount2 = 0

        Select Case ColorCount2

            Case 0
                GenerateRandomColor2 = Color.FromArgb(255, 48, 0, 255)
            Case 1
                GenerateRandomColor2 = Color.FromArgb(255, 255, 0, 0)
            Case 2
                GenerateRandomColor2 = Color.FromArgb(255, 22, 191, 0)
            Case 3
                GenerateRandomColor2 = Color.FromArgb(255, 171, 0, 227)
            Case 4
                GenerateRandomColor2 = Color.FromArgb(255, 227, 144, 0)
            Case 5
                GenerateRandomColor2 = Color.FromArgb(255, 0, 186, 255)
            Case 6
                GenerateRandomColor2 = Color.FromArgb(255, 255, 0, 240)
            Case 7
                GenerateRandomColor2 = Color.FromArgb(255, 152, 62, 62)
            Case 8
                GenerateRandomColor2 = Color.FromArgb(255, 62, 152, 77)
            Case 9
                GenerateRandomColor2 = Color.FromArgb(255, 75, 62, 152)
            Case 10
                GenerateRandomColor2 = Color.FromArgb(255, 152, 62, 149)
            Case 11
                GenerateRandomColor2 = Color.FromArgb(255, 0, 255, 0)
            Case 12
                GenerateRandomColor2 = Color.FromArgb(255, 0, 0, 255)
            Case 13
                GenerateRandomColor2 = Color.FromArgb(255, 255, 128, 0)
            Case 14
                GenerateRandomColor2 = Color.FromArgb(255, 128, 0, 255)
            ' With the wrap above, Case Else is reached only for a counter of 15, provided the
            ' counter started between 0 and 15.
            Case Else
                GenerateRandomColor2 = Color.FromArgb(255, 0, 255, 128)
        End Select

    End Function

    ''' <summary>
    ''' Works the same way as GenerateRandomColor2 but keeps its own counter, ColorCount, and cycles
    ''' through 25 colours, wrapping from 25 to 0. The two counters advance independently of each
    ''' other.
    ''' </summary>
    Public Function GenerateRandomColor(ByVal nColor As Color)

        On Error Resume Next
        ColorCount = ColorCount + 1
        If ColorCount = 25 Then ColorCount = 0

        Select Case ColorCount

            Case 0
                GenerateRandomColor = Color.FromArgb(255, 74, 221, 219)
            Case 1
                GenerateRandomColor = Color.FromArgb(255, 172, 230, 245)
            Case 2
                GenerateRandomColor = Color.FromArgb(255, 42, 76, 204)
            Case 3
                GenerateRandomColor = Color.FromArgb(255, 167, 143, 236)
            Case 4
                GenerateRandomColor = Color.FromArgb(255, 222, 4, 254)
            Case 5
                GenerateRandomColor = Color.FromArgb(255, 197, 169, 239)
            Case 6
                GenerateRandomColor = Color.FromArgb(255, 169, 230, 239)
            Case 7
                GenerateRandomColor = Color.FromArgb(255, 80, 173, 187)
            Case 8
                GenerateRandomColor = Color.FromArgb(255, 36, 177, 152)
            Case 9
                GenerateRandomColor = Color.FromArgb(255, 160, 220, 187)
            Case 10
                GenerateRandomColor = Color.FromArgb(255, 63, 144, 99)
            Case 11
                GenerateRandomColor = Color.FromArgb(255, 11, 193, 93)
            Case 12
                GenerateRandomColor = Color.FromArgb(255, 173, 234, 76)
            Case 13
                GenerateRandomColor = Color.FromArgb(255, 232, 234, 76)
            Case 14
                GenerateRandomColor = Color.FromArgb(255, 234, 136, 76)
            Case 15
                GenerateRandomColor = Color.FromArgb(255, 234, 76, 139)
            Case 16
                GenerateRandomColor = Color.FromArgb(255, 171, 84, 168)
            Case 17
                GenerateRandomColor = Color.FromArgb(255, 197, 167, 247)
            Case 18
                GenerateRandomColor = Color.FromArgb(255, 111, 24, 255)
            Case 19
                GenerateRandomColor = Color.FromArgb(255, 120, 173, 232)
            Case 20
                GenerateRandomColor = Color.FromArgb(255, 181, 242, 238)
            Case 21
                GenerateRandomColor = Color.FromArgb(255, 106, 199, 94)
            Case 22
                GenerateRandomColor = Color.FromArgb(255, 210, 19, 73)
            Case 23
                GenerateRandomColor = Color.FromArgb(255, 19, 181, 210)
            ' With the wrap at 25, Case Else serves a counter of 24.
            Case Else
                GenerateRandomColor = Color.FromArgb(255, 165, 201, 177)
        End Select

    End Function

    ''' <summary>
    ''' Compares ItemName with each row's first-column text without regard to letter case and stops
    ''' at the first match. indexFound is 0 both when row 0 matches and when nothing matches, so
    ''' callers must check the Boolean result. An empty list returns False.
    ''' </summary>
    Public Function FindInList(ByRef List As ListView, ByVal ItemName As String, ByRef indexFound As Integer) As Boolean
        indexFound = 0
        FindInList = False
        For a As Integer = 0 To List.Items.Count - 1
            If UCase(ItemName) = UCase(List.Items(a).Text) Then
                indexFound = a
                FindInList = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Merges rows whose first-column text matches without regard to case. Columns 1 to Count-2 are
    ''' summed numerically into the first such row, and the last column is renumbered 1, 2, ... in
    ''' order of first appearance. With three columns, rows (3,1,1), (3,1,1), (5,1,1) become
    ''' (3,2,1), (5,1,2).
    ''' </summary>
    Public Sub OptimiseList(ByRef List As ListView)
        Dim TempList As New ListView
        Dim FoundIndex As Integer
        Dim LastVal As Integer
        LastVal = 1

        For a As Integer = 0 To List.Items.Count - 1
            If FindInList(TempList, List.Items(a).Text, FoundIndex) = False Then
                TempList.Items.Add(List.Items(a).Text)
                ' With one column or none, only the text is kept and no numbering is added.
                If List.Columns.Count > 1 Then
                    For b As Integer = 1 To List.Columns.Count - 2
                        TempList.Items(TempList.Items.Count - 1).SubItems.Add(List.Items(a).SubItems(b).Text)
                    Next
                    TempList.Items(TempList.Items.Count - 1).SubItems.Add(JStrL(LastVal))
                    LastVal = LastVal + 1
                End If

            Else
                For b As Integer = 1 To List.Columns.Count - 2
                    ' Val turns non-numeric text into 0, so such cells add nothing to the total.
                    TempList.Items(FoundIndex).SubItems(b).Text = JStrL(Val(List.Items(a).SubItems(b).Text) + Val(TempList.Items(FoundIndex).SubItems(b).Text))
                Next
            End If
        Next
        ' Removing from the end keeps the remaining indices valid while rows are taken out.
        For a As Integer = List.Items.Count - 1 To 0 Step -1
            List.Items.RemoveAt(a)
        Next
        For a As Integer = 0 To TempList.Items.Count - 1
            ' Blank names are renamed only after merging, so a blank row and a row already named
            ' Blank stay separate and both show Blank.
            If Trim(TempList.Items(a).Text) = "" Then
                TempList.Items(a).Text = "Blank"
            End If
            List.Items.Add(TempList.Items(a).Text)
            For b As Integer = 1 To List.Columns.Count - 1
                List.Items(a).SubItems.Add(TempList.Items(a).SubItems(b).Text)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills List with a histogram of how many clients had each count in IDCode's table within the
    ''' report dates. The count is sessions when occurrences is True and distinct groups when it is
    ''' False. Each query row is one client's count. OptimiseList merges equal counts and sums the
    ''' client column, and the rows are then sorted by count and numbered.
    ''' </summary>
    Public Sub GetClientByOccurences(ByVal occurrences As Boolean, ByVal IDCode As String, ByRef List As ListView, Optional ByVal ExtraSQL As String = "")
        Dim lvitem As ListViewItem
        Dim sql As String
        Dim linker As String
        ' With related counts on, a client is reached through tlink_client when the row is shared,
        ' or directly when shared_id is '0'. Otherwise only the row's own client_id is used.
        linker = "((tlink_client.group_id=" & IDCode & ".shared_id AND tlink_client.client_id=tclientdetails.id) OR (" & IDCode & ".shared_id='0' AND tclientdetails.id=" & IDCode & ".client_id))"
        If gIncludeRelatedCount = False Then
            linker = "  (tclientdetails.id=" & IDCode & ".client_id)"
        End If
        Dim DateFilter As String
        Dim OutletFilter As String
        ' Both ends of the date range are inclusive.
        DateFilter = " AND (" & IDCode & ".date>='" & gReportStartDate & "' AND " & IDCode & ".date<='" & gReportEndDate & "')"
        OutletFilter = ""
        If Len(gOutletFilter) > 0 Then OutletFilter = " AND " & IDCode & "." & gOutletFilter

        If occurrences = True Then
            sql = "SELECT  COUNT(DISTINCT " & IDCode & ".id) as cnt FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & linker & DateFilter & ExtraSQL & OutletFilter & gFilterSQL & " GROUP BY tclientdetails.id"

        Else
            sql = "SELECT  COUNT(DISTINCT " & IDCode & ".group_id) as cnt FROM tclientdetails ," & IDCode & ",tlink_client WHERE " & linker & DateFilter & ExtraSQL & OutletFilter & gFilterSQL & " GROUP BY tclientdetails.id"

        End If
        SelQuery(sql, 0, 0, True)
        Dim SecondList As New ListView
        ' Clear removes the columns as well as the rows, so the columns are added again below.
        List.Clear()
        List.View = View.Details
        List.FullRowSelect = True
        List.GridLines = True

        SecondList.Clear()
        SecondList.View = View.Details
        SecondList.FullRowSelect = True
        SecondList.GridLines = True

        If occurrences = True Then
            List.Columns.Add("Session Repeats")
        Else
            List.Columns.Add("Case Repeats")
        End If
        List.Columns.Add("Number of Clients")
        List.Columns.Add("No.")
        SecondList.Columns.Add("Number of Clients")
        SecondList.Columns.Add("No.")

        Dim db As Long
        db = Now.Ticks
        Do While slsGetRow(0)
            lvitem = New ListViewItem
            ' Each row starts with 1 in both columns. After merging, the first of them holds the
            ' number of clients that share that count.
            lvitem.Text = InputGet("cnt", 0, False, 0)
            lvitem.SubItems.Add("1")
            lvitem.SubItems.Add("1")
            List.Items.Add(lvitem)
        Loop
        ' Writes the elapsed ticks of the fetch loop to the debug output.
        Debug.WriteLine(JStrL(Now.Ticks - db))
        OptimiseList(List)

        Dim maxnum As Integer
        maxnum = 0
        For a As Integer = 0 To List.Items.Count - 1
            maxnum = Math.Max(Val(List.Items(a).Text), maxnum)
        Next

        ' Counting from 0 up to the largest count and taking the row whose value equals each
        ' number sorts the rows in ascending order. Counts 2, 1, 2 give rows (1, 1 client, No. 1)
        ' and (2, 2 clients, No. 2).
        For a As Integer = 0 To maxnum
            For b As Integer = 0 To List.Items.Count - 1
                If a = Val(List.Items(b).Text) Then
                    SecondList.Items.Add(List.Items(b).Text)
                    SecondList.Items(SecondList.Items.Count - 1).SubItems.Add(List.Items(b).SubItems(1).Text)
                    SecondList.Items(SecondList.Items.Count - 1).SubItems.Add(JStrL(SecondList.Items.Count))
                    Exit For
                End If
            Next
        Next
        ' The sorted rows are copied back, and No. is renumbered from a+1.
        List.Items.Clear()
        For a As Integer = 0 To SecondList.Items.Count - 1

            List.Items.Add(SecondList.Items(a).Text)
            List.Items(List.Items.Count - 1).SubItems.Add(SecondList.Items(a).SubItems(1).Text)
            List.Items(List.Items.Count - 1).SubItems.Add(JStrL(a + 1))
        Next
    End Sub

End Module
