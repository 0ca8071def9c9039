' Corrects the address lines held in gAddressCheck against three match-result files, and writes
' test client XML built from those same lines. It also keeps activity lists, combo boxes and an
' activity XML file in step with OutletActivityList. Address lines are identified by position:
' GenerateClientLIstSuburbTest writes each position as a six-digit ClientId, and FixAddress reads
' six characters from column 10 of each result line back as that position, parsing up to three
' suggestions per line with GetAddressSugestion. gAddressCheck must be filled before either method
' runs, and OutletActivityOrgList and gDSSOutletName must be filled before FoundActivity or a
' filtered OutletActivitiesDropDown. GetRandomString and GetRandomDate supply the made-up names
' and birth dates for the test clients.
Partial Module mdlGlobal
#Region "Activities, service Types"
    ''' <summary>
    ''' Read by FoundActivity together with gDSSOutletName: an activity passes only if some entry
    ''' here has the same ActivityName and an OutletName contained in gDSSOutletName. Both lists are
    ''' read directly, so both must be assigned before that call.
    ''' </summary>
    Public OutletActivityOrgList As List(Of OutletActivity)
    Public gDSSOutletName As List(Of String)
#End Region
#Region "SA1"
    ''' <summary>
    ''' Address lines separated by carriage returns. A line's zero-based position in the split is
    ''' its identity: it is the ClientId in the generated XML and the index into C in FixAddress.
    ''' FixAddress reads this text but never writes it back.
    ''' </summary>
    Public gAddressCheck As String
    ''' <summary>
    ''' Reads three result files in a fixed sequence, skipping the first line of each. Every other
    ''' line is matched to an address line by the number in columns 10 to 15, and the address is
    ''' sorted into corrected, already correct or unmatched. Output goes to three text files only
    ''' after all three files are read; any exception stops the run with a message box, and nothing
    ''' is saved.
    ''' </summary>
    Public Sub FixAddress()
        Try
            ' Split on carriage return only, so with CRLF text every element after the first keeps
            ' a leading line feed. C is edited in place and becomes the corrected list.
            Dim C() As String = gAddressCheck.Split(New Char() {vbCr})

            Dim FalsePositive As String = ""
            Dim sr As IO.StreamReader
            sr = IO.File.OpenText("D:\SuburbTest0to5000.xml.csv")
            Dim fulltext As String = sr.ReadToEnd()
            sr.Close()
            Dim feedlines() As String = fulltext.Split(New Char() {vbCr})
            Dim i As Integer
            Dim errList As String = ""
            ' Holds up to three suggestions per result line, and is enlarged as each further
            ' result file is read.
            Dim baseAddress(3 * feedlines.Length) As String
            ' Count of filled baseAddress slots and the next free index. It carries across all
            ' three files, so the later ReDim Preserve calls keep earlier entries.
            Dim iAdd As Integer = 0

            ' Drops the last quoted field of each line and closes the tuple. For example, ('3000',
            ' 'Green Hill', 'VIC', 'x'), becomes ('3000', 'Green Hill', 'VIC'),, the same shape
            ' written for suggestions, so the later substring checks can match the two. Lines with
            ' no quote-comma pair are left unchanged.
            For i1 As Integer = 0 To C.Length - 1
                Dim index_c As Integer = C(i1).LastIndexOf("',")
                If index_c > -1 Then
                    C(i1) = Mid(C(i1), 1, index_c) & "'),"
                End If
            Next

            For Each feedline As String In feedlines
                ' i is zero only for the first line of the file, so that line is never parsed as a
                ' result.
                If i > 0 Then
                    ' Val gives 0 for non-numeric text, so such a line is checked against C(0). A
                    ' number past the last address line raises an exception that ends the whole
                    ' run.
                    Dim index As Integer = Val(Mid(feedline, 10, 6))
                    ' An address emptied by an earlier result line is not processed again, so the
                    ' first result line for a given index decides its outcome.
                    If Len(C(index)) > 0 Then
                        Dim ExState As String = GetStateInLine(C(index), 0, Len(C(index)))
                        Dim ExSuburb As String = GetSuburbInLine(C(index), 0, Len(C(index)))
                        Dim ExPostCode As String = GetPostCodeInLine(C(index), 0, Len(C(index)))

                        Dim SuggestState As String = ""
                        Dim SuggestSuburb As String = ""
                        Dim SuggestPostCode As String = ""

                        Dim SuggestState1 As String = ""
                        Dim SuggestSuburb1 As String = ""
                        Dim SuggestPostCode1 As String = ""

                        Dim SuggestState2 As String = ""
                        Dim SuggestSuburb2 As String = ""
                        Dim SuggestPostCode2 As String = ""

                        ' Slot 0 is the closest match; slots 1 and 2 are the alternatives after
                        ' the first and second semicolon. A slot with nothing to parse comes back
                        ' as three empty strings.
                        GetAddressSugestion(feedline, SuggestSuburb, SuggestState, SuggestPostCode, 0)
                        GetAddressSugestion(feedline, SuggestSuburb1, SuggestState1, SuggestPostCode1, 1)
                        GetAddressSugestion(feedline, SuggestSuburb2, SuggestState2, SuggestPostCode2, 2)


                        Dim flExit As Boolean = False
                        ' An exact match, with the suburb compared ignoring case, means the
                        ' address was already right: it is logged as a false positive, removed
                        ' from C, and no suggestion is stored. And binds tighter than Or, and the
                        ' last clause is ExState = SuggestState alone, so the ElseIf holds
                        ' whenever the states agree. In that case the line is replaced with the
                        ' closest suggestion; for example, same state but postcode 3000 against a
                        ' suggested 3001 gives the suggested tuple. Any other case logs the
                        ' address with its result line and removes it.
                        If ExState = SuggestState And UCase(ExSuburb) = UCase(SuggestSuburb) And ExPostCode = SuggestPostCode Then
                            FalsePositive = FalsePositive & C(index) & vbCrLf
                            C(index) = ""
                            flExit = True
                        ElseIf ExPostCode = SuggestPostCode And ExState = SuggestState Or _
                            UCase(ExSuburb) = SuggestSuburb And ExState = SuggestState Or _
                            ExState = SuggestState Then
                            C(index) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                        Else
                            errList = errList & C(index) & feedline & vbCrLf
                            C(index) = ""
                        End If
                        ' Both the replaced and the unmatched cases also store every complete
                        ' suggestion, up to three per result line. That is why baseAddress holds
                        ' three entries per line.
                        If flExit = False Then
                            'Add "New" correct Address
                            If SuggestSuburb.Length > 0 And SuggestPostCode.Length > 0 And SuggestState.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb1.Length > 0 And SuggestPostCode1.Length > 0 And SuggestState1.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode1 & "', '" & SuggestSuburb1 & "', '" & SuggestState1 & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb2.Length > 0 And SuggestPostCode2.Length > 0 And SuggestState2.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode2 & "', '" & SuggestSuburb2 & "', '" & SuggestState2 & "'),"
                                iAdd = iAdd + 1
                            End If
                        End If
                    End If
                End If
                i = i + 1
            Next

            ' Second result file, handled exactly as the first. ReDim Preserve keeps the iAdd
            ' entries already stored and adds room for three more per new line, and i is reset so
            ' this file's first line is skipped too.
            sr = IO.File.OpenText("D:\SuburbTest5001to10000.xml.csv")
            fulltext = sr.ReadToEnd()
            sr.Close()
            feedlines = fulltext.Split(New Char() {vbCr})
            ReDim Preserve baseAddress(iAdd + 3 * feedlines.Length)
            i = 0

            ' Edits to C carry over from the first file, so an address settled there is skipped
            ' here.
            For Each feedline As String In feedlines
                If i > 0 Then
                    Dim index As Integer = Val(Mid(feedline, 10, 6))
                    If Len(C(index)) > 0 Then
                        Dim ExState As String = GetStateInLine(C(index), 0, Len(C(index)))
                        Dim ExSuburb As String = GetSuburbInLine(C(index), 0, Len(C(index)))
                        Dim ExPostCode As String = GetPostCodeInLine(C(index), 0, Len(C(index)))

                        Dim SuggestState As String = ""
                        Dim SuggestSuburb As String = ""
                        Dim SuggestPostCode As String = ""

                        Dim SuggestState1 As String = ""
                        Dim SuggestSuburb1 As String = ""
                        Dim SuggestPostCode1 As String = ""

                        Dim SuggestState2 As String = ""
                        Dim SuggestSuburb2 As String = ""
                        Dim SuggestPostCode2 As String = ""

                        GetAddressSugestion(feedline, SuggestSuburb, SuggestState, SuggestPostCode, 0)
                        GetAddressSugestion(feedline, SuggestSuburb1, SuggestState1, SuggestPostCode1, 1)
                        GetAddressSugestion(feedline, SuggestSuburb2, SuggestState2, SuggestPostCode2, 2)


                        Dim flExit As Boolean = False
                        If ExState = SuggestState And UCase(ExSuburb) = UCase(SuggestSuburb) And ExPostCode = SuggestPostCode Then
                            FalsePositive = FalsePositive & C(index) & vbCrLf
                            C(index) = ""
                            flExit = True
                        ElseIf ExPostCode = SuggestPostCode And ExState = SuggestState Or _
                            UCase(ExSuburb) = SuggestSuburb And ExState = SuggestState Or _
                            ExState = SuggestState Then
                            C(index) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                        Else
                            errList = errList & C(index) & feedline & vbCrLf
                            C(index) = ""
                        End If
                        If flExit = False Then
                            'Add "New" correct Address
                            If SuggestSuburb.Length > 0 And SuggestPostCode.Length > 0 And SuggestState.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb1.Length > 0 And SuggestPostCode1.Length > 0 And SuggestState1.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode1 & "', '" & SuggestSuburb1 & "', '" & SuggestState1 & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb2.Length > 0 And SuggestPostCode2.Length > 0 And SuggestState2.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode2 & "', '" & SuggestSuburb2 & "', '" & SuggestState2 & "'),"
                                iAdd = iAdd + 1
                            End If
                        End If
                    End If
                End If
                i = i + 1
            Next

            ' Third and last result file, handled the same way. Entries cleared in C by the
            ' earlier files are skipped.
            sr = IO.File.OpenText("D:\SuburbTest10001to17000.xml.csv")
            fulltext = sr.ReadToEnd()
            sr.Close()
            feedlines = fulltext.Split(New Char() {vbCr})
            ReDim Preserve baseAddress(iAdd + 3 * feedlines.Length)
            i = 0

            For Each feedline As String In feedlines
                If i > 0 Then
                    Dim index As Integer = Val(Mid(feedline, 10, 6))
                    If Len(C(index)) > 0 Then
                        Dim ExState As String = GetStateInLine(C(index), 0, Len(C(index)))
                        Dim ExSuburb As String = GetSuburbInLine(C(index), 0, Len(C(index)))
                        Dim ExPostCode As String = GetPostCodeInLine(C(index), 0, Len(C(index)))

                        Dim SuggestState As String = ""
                        Dim SuggestSuburb As String = ""
                        Dim SuggestPostCode As String = ""

                        Dim SuggestState1 As String = ""
                        Dim SuggestSuburb1 As String = ""
                        Dim SuggestPostCode1 As String = ""

                        Dim SuggestState2 As String = ""
                        Dim SuggestSuburb2 As String = ""
                        Dim SuggestPostCode2 As String = ""

                        GetAddressSugestion(feedline, SuggestSuburb, SuggestState, SuggestPostCode, 0)
                        GetAddressSugestion(feedline, SuggestSuburb1, SuggestState1, SuggestPostCode1, 1)
                        GetAddressSugestion(feedline, SuggestSuburb2, SuggestState2, SuggestPostCode2, 2)

                        Dim flExit As Boolean = False
                        If ExState = SuggestState And UCase(ExSuburb) = UCase(SuggestSuburb) And ExPostCode = SuggestPostCode Then
                            FalsePositive = FalsePositive & C(index) & vbCrLf
                            C(index) = ""
                            flExit = True
                        ElseIf ExPostCode = SuggestPostCode And ExState = SuggestState Or _
                            UCase(ExSuburb) = SuggestSuburb And ExState = SuggestState Or _
                            ExState = SuggestState Then
                            C(index) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                        Else
                            errList = errList & C(index) & feedline & vbCrLf
                            C(index) = ""
                        End If

                        If flExit = False Then
                            'Add "New" correct Address
                            If SuggestSuburb.Length > 0 And SuggestPostCode.Length > 0 And SuggestState.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode & "', '" & SuggestSuburb & "', '" & SuggestState & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb1.Length > 0 And SuggestPostCode1.Length > 0 And SuggestState1.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode1 & "', '" & SuggestSuburb1 & "', '" & SuggestState1 & "'),"
                                iAdd = iAdd + 1
                            End If

                            If SuggestSuburb2.Length > 0 And SuggestPostCode2.Length > 0 And SuggestState2.Length > 0 Then
                                baseAddress(iAdd) = "('" & SuggestPostCode2 & "', '" & SuggestSuburb2 & "', '" & SuggestState2 & "'),"
                                iAdd = iAdd + 1
                            End If
                        End If
                    End If
                End If
                i = i + 1
            Next
            ' Builds the corrected list from the remaining C lines first, then the stored
            ' suggestions, skipping any text the output already contains. The check is a substring
            ' search, so a line that appears inside an earlier one is also left out.
            Dim sLine As String = ""
            For Each line As String In C
                If Len(line) > 0 Then
                    If sLine.IndexOf(line) = -1 Then
                        sLine = sLine & line & vbCrLf
                    End If
                End If
            Next

            For i1 As Integer = 0 To iAdd - 1
                If sLine.IndexOf(baseAddress(i1)) = -1 Then
                    sLine = sLine & baseAddress(i1) & vbCrLf
                End If
            Next
            ' Writes the corrected list, the already correct addresses, and the unmatched
            ' addresses with their result lines, in that order, through saveTextFile.
            saveTextFile("D:\AddressFix.txt", sLine)
            saveTextFile("D:\AddressFalsePositive.txt", FalsePositive)
            saveTextFile("D:\AddressMissing.txt", errList)
        Catch ex As Exception
            ' Any failure lands here, such as an index outside C or a result line too short to
            ' parse, and none of the three files is written.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Parses one suggestion from a result line into the three ByRef outputs. start chooses the
    ''' part of the line to read: 0 for the text after the closest-match marker, 1 after the first
    ''' semicolon, 2 after the second. A start outside 0 to 2 leaves index at 0, so parsing begins
    ''' at the start of the line.
    ''' </summary>
    Public Sub GetAddressSugestion(ByVal Data As String, ByRef Suburb As String, ByRef State As String, ByRef Postcode As String, ByVal start As Integer)
        Try
            Dim index As Integer
            If start = 0 Then
                ' Mid is one-based, so index + 26 starts right after the 25-character marker. If
                ' the marker is absent, index stays -1 and all outputs stay empty.
                index = Data.IndexOf("Closest matched address: ")
                If index > -1 Then
                    Data = Mid(Data, index + 26)
                    index = 0
                End If
            ElseIf start = 1 Then
                ' index + 2 skips the semicolon and the one character after it.
                index = Data.IndexOf(";")
                If index > -1 Then
                    Data = Mid(Data, index + 2)
                    index = 0
                End If
            ElseIf start = 2 Then
                index = Data.IndexOf(";")
                ' A second semicolon after the first is required. If either is missing, index is
                ' -1 and nothing is parsed.
                If index > 0 Then
                    index = Data.IndexOf(";", index + 1)
                    If index > -1 Then
                        Data = Mid(Data, index + 2)
                        index = 0
                    End If
                End If
            End If

            ' Outputs are cleared only here. If parsing throws after this point, the caller gets
            ' whichever fields were already set, after a message box.
            Suburb = ""
            State = ""
            Postcode = ""
            If index > -1 Then
                ' The suggestion must end in a semicolon. Before it come four postcode characters,
                ' one space and the state, then a space and the suburb. For GREEN HILL VIC 3000;
                ' index_e is 19 and Mid(Data, 16, 4) gives 3000. The last space at or before
                ' position 13 is at 10, so the state is the three characters from 11 (VIC), and
                ' the suburb is the first ten characters, GREEN HILL.
                Dim index_e As Integer = Data.IndexOf(";", index + 1)
                If index_e > -1 Then
                    Postcode = Mid(Data, index_e - 3, 4)
                    Dim index_ss As Integer = Data.LastIndexOf(" ", index_e - 6)
                    State = Mid(Data, index_ss + 2, index_e - 6 - index_ss)
                    Suburb = Trim(Mid(Data, 1, index_ss))
                    ' Lower-cases the suburb, then upper-cases the first character of each word,
                    ' counting apostrophes and hyphens as word characters. GREEN HILL becomes
                    ' Green Hill, and a name with an apostrophe keeps only its first letter
                    ' capital.
                    Suburb = Text.RegularExpressions.Regex.Replace(LCase(Suburb), "\b(\w|['-])+\b", Function(m) m.Value(0).ToString().ToUpper() & m.Value.Substring(1))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "0 to 5000 DCR"
    ''' <summary>
    ''' Writes an XML upload file of made-up clients, one per address line whose position lies
    ''' between nStartLine and nEndLine inclusive. Lines of one character or less after trimming are
    ''' skipped but still counted, so ClientId always equals the line's position in gAddressCheck.
    ''' Names and birth dates are random on each run, every other client field is a fixed value, and
    ''' the output file name includes both bounds.
    ''' </summary>
    Public Sub GenerateClientLIstSuburbTest(ByVal nStartLine As Integer, ByVal nEndLine As Integer)
        Dim bodytext As String = ""
        bodytext = bodytext & "<?xml version=""1.0"" encoding=""utf-8"" standalone=""yes""?>" & vbCrLf
        bodytext = bodytext & "<DEXFileUpload>" & vbCrLf
        bodytext = bodytext & "<Clients>" & vbCrLf

        Dim BirthDate As String
        Dim FirstName As String
        Dim LastName As String
        Dim Result As String
        Dim Postcode As String
        Dim Suburb As String
        Dim State As String
        Dim iLine As Integer
        For Each line As String In gAddressCheck.Split(New Char() {vbCr})
            If iLine >= nStartLine And iLine <= nEndLine And Len(Trim(line)) > 1 Then
                Suburb = GetSuburbInLine(line, 0, Len(line))
                Postcode = GetPostCodeInLine(line, 0, Len(line))
                State = GetStateInLine(line, 0, Len(line))

                FirstName = GetRandomString()
                LastName = GetRandomString()
                BirthDate = GetRandomDate()
                ' GenerateSLK receives the same random names and date written into this client,
                ' with the gender matching the fixed GenderCode.
                Result = GenerateSLK(FirstName, LastName, BirthDate, "MALE")

                bodytext = bodytext & "<Client>" & vbCrLf
                ' D6 pads the position to six digits, so 42 becomes 000042. That is the width
                ' FixAddress reads back from columns 10 to 15 of a result line.
                bodytext = bodytext & "<ClientId>" & iLine.ToString("D6") & "</ClientId>" & vbCrLf
                bodytext = bodytext & "<Slk>" & Result & "</Slk>" & vbCrLf
                bodytext = bodytext & "<ConsentToProvideDetails>false</ConsentToProvideDetails>" & vbCrLf
                bodytext = bodytext & "<ConsentedForFutureContacts>false</ConsentedForFutureContacts>" & vbCrLf
                bodytext = bodytext & "<IsUsingPsuedonym>false</IsUsingPsuedonym>" & vbCrLf
                bodytext = bodytext & "<BirthDate>" & BirthDate & "</BirthDate>" & vbCrLf
                bodytext = bodytext & "<IsBirthDateAnEstimate>false</IsBirthDateAnEstimate>" & vbCrLf
                bodytext = bodytext & "<GenderCode>MALE</GenderCode>" & vbCrLf
                bodytext = bodytext & "<CountryOfBirthCode>1101</CountryOfBirthCode>" & vbCrLf
                bodytext = bodytext & "<LanguageSpokenAtHomeCode>1201</LanguageSpokenAtHomeCode>" & vbCrLf
                bodytext = bodytext & "<AboriginalOrTorresStraitIslanderOriginCode>NO</AboriginalOrTorresStraitIslanderOriginCode>" & vbCrLf
                bodytext = bodytext & "<HasDisabilities>false</HasDisabilities>" & vbCrLf
                bodytext = bodytext & "<ResidentialAddress>" & vbCrLf
                bodytext = bodytext & "<Suburb>" & Suburb & "</Suburb>" & vbCrLf
                bodytext = bodytext & "<StateCode>" & State & "</StateCode>" & vbCrLf
                bodytext = bodytext & "<Postcode>" & Postcode & "</Postcode>" & vbCrLf
                bodytext = bodytext & "</ResidentialAddress>" & vbCrLf

                bodytext = bodytext & "</Client>" & vbCrLf
            End If
            iLine = iLine + 1
        Next
        bodytext = bodytext & "</Clients>" & vbCrLf
        bodytext = bodytext & "</DEXFileUpload>" & vbCrLf
        saveTextFile("D:\SuburbTest" & JStrL(nStartLine) & "to" & JStrL(nEndLine) & ".xml", bodytext)

    End Sub
#End Region
#Region "Global Function"
    ''' <summary>
    ''' Returns the existing item whose text matches ignoring case, so the stored casing wins;
    ''' otherwise it adds Text, re-sorts the column and returns Text. On Error Resume Next skips any
    ''' failing statement and carries on with the next one.
    ''' </summary>
    Public Function AddCmbItem(ByRef cmb As DataGridViewComboBoxColumn, ByVal Text As String)
        On Error Resume Next
        For i As Integer = 0 To cmb.Items.Count - 1
            If UCase(cmb.Items(i)) = UCase(Text) Then
                Return cmb.Items(i)
            End If
        Next

        cmb.Items.Add(Text)
        SortComboGV(cmb)
        Return Text
    End Function
#End Region
#Region "Global Function combo Management"
    ''' <summary>
    ''' Rebuilds the items in default string order with blanks dropped, then adds one empty item at
    ''' the end, so repeated calls keep exactly one blank entry last. An empty list is left as it
    ''' is, with no blank added.
    ''' </summary>
    Public Sub SortComboGV(ByRef ComboBox1 As DataGridViewComboBoxColumn)
        If ComboBox1.Items.Count = 0 Then
            Exit Sub
        End If
        Dim sItems(ComboBox1.Items.Count - 1) As String
        Dim i As Integer
        For i = 0 To ComboBox1.Items.Count - 1
            sItems(i) = ComboBox1.Items(i)
        Next
        System.Array.Sort(sItems)
        ComboBox1.Items.Clear()
        For i = 0 To sItems.Length - 1
            If sItems(i).Length > 0 Then
                ComboBox1.Items.Add(sItems(i))
            End If
        Next
        ComboBox1.Items.Add("")
    End Sub
    ''' <summary>
    ''' True when any entry of OutletActivityOrgList has the same ActivityName as activity and an
    ''' OutletName listed in gDSSOutletName. The outlet of activity itself is not compared.
    ''' </summary>
    Public Function FoundActivity(ByRef activity As mdlGlobal.OutletActivity)
        For Each a As mdlGlobal.OutletActivity In OutletActivityOrgList
            If gDSSOutletName.Contains(a.OutletName) And activity.ActivityName = a.ActivityName Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Linear search comparing each item with =. It keeps activity names from being added to the
    ''' combo twice.
    ''' </summary>
    Public Function ComboHave(ByVal Name As String, ByRef combo As ComboBox)
        For i As Integer = 0 To combo.Items.Count - 1
            If combo.Items(i) = Name Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Refills combo from OutletActivityList in list order, adding each name once. When
    ''' OutletXML_Loaded is True, only activities passing FoundActivity are offered. With NoER True,
    ''' the one activity named in the check below is left out.
    ''' </summary>
    Public Sub OutletActivitiesDropDown(ByRef combo As ComboBox, Optional ByVal NoER As Boolean = False)
        combo.Items.Clear()
        For Each a As mdlGlobal.OutletActivity In OutletActivityList
            If OutletXML_Loaded = False Or FoundActivity(a) = True Then
                If a.ActivityName <> "Financial Crisis and Material Aid - Emergency Relief" Or NoER = False Then
                    If ComboHave(a.ActivityName, combo) = False Then
                        combo.Items.Add(a.ActivityName)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the name of the first activity with this ID, or an empty string if none matches.
    ''' </summary>
    Public Function GetOutletActivity(ByVal ID As Int64)
        For Each a As mdlGlobal.OutletActivity In OutletActivityList
            If a.ID = ID Then
                Return a.ActivityName
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Searches the services of every activity with the given ID and returns the first service name
    ''' matching ServiceID, or an empty string.
    ''' </summary>
    Public Function GetServiceActivity(ByVal ID As Int64, ByVal ServiceID As Int64)
        For Each a As mdlGlobal.OutletActivity In OutletActivityList
            If a.ID = ID Then
                For Each s As mdlGlobal.ServiceType In a.ServiceList
                    If s.ID = ServiceID Then
                        Return s.Name
                    End If
                Next
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Rewrites an activity XML file to match OutletActivityList. Each listed activity keeps its
    ''' first block with its ID written in, later blocks with the same name are removed, and names
    ''' not in the list get new IDs after the highest listed ID found. Outlet IDs and names are then
    ''' merged into one outlet, and the file is saved along with an ID-and-name log.
    ''' </summary>
    Public Sub CreateNewBaseActivityData()
        Dim sr As IO.StreamReader
        sr = IO.File.OpenText("E:\PrinoZa\0_2016_2017_DEX\New\OutletActivityData_2.xml")
        Dim bodyText As String = sr.ReadToEnd()
        sr.Close()

        Dim index_b As Integer
        Dim index_s As Integer
        Dim index_e As Integer
        Dim index_Count As Integer = 0
        Dim missingActivity As String = ""

        'Replace ActivitiesID and clean up missing and duplicate activities
        For Each a As mdlGlobal.OutletActivity In OutletActivityList
            ' The name is searched for followed by <, so a name that is only the start of a longer
            ' name does not match.
            index_b = bodyText.IndexOf("<ActivityName>" & a.ActivityName & "<")
            ' Every listed activity is logged with its ID, whether or not its name is found in the
            ' file.
            missingActivity = missingActivity & JStrL(a.ID) & " " & a.ActivityName & vbCrLf
            If index_b > -1 Then
                index_s = bodyText.LastIndexOf("<OutletActivityId>", index_b)
                index_e = bodyText.IndexOf("</OutletActivityId>", index_s)
                ' index_s + 18 keeps text through the 18-character opening tag, and index_e + 1
                ' resumes at the closing tag, so only the value changes. For ID 12,
                ' <OutletActivityId>7</OutletActivityId> becomes
                ' <OutletActivityId>12</OutletActivityId>.
                bodyText = Mid(bodyText, 1, index_s + 18) & JStrL(a.ID) & Mid(bodyText, index_e + 1, bodyText.Length)

                ' The search starts one character past the first occurrence, so only later
                ' duplicates are removed.
                index_s = bodyText.IndexOf("<ActivityName>" & a.ActivityName & "<") + 1
                ' index_Count ends as the highest ID among listed activities found in the file.
                ' Unknown names are numbered from it.
                index_Count = Math.Max(index_Count, a.ID)

                Do
                    index_s = bodyText.IndexOf("<ActivityName>" & a.ActivityName & "<", index_s)
                    If index_s > -1 Then
                        index_b = bodyText.LastIndexOf("<OutletActivity>", index_s)
                        index_e = bodyText.IndexOf("</OutletActivity>", index_b)
                        ' Removes the whole block: Mid up to index_b keeps the text before
                        ' <OutletActivity>, and the one-based index_e + 18 resumes just past the
                        ' 17-character closing tag. The search restarts at index_b, where the
                        ' following text now begins.
                        bodyText = Mid(bodyText, 1, index_b) & Mid(bodyText, index_e + 18, bodyText.Length)
                        index_s = index_b
                        index_b = 0
                    End If
                Loop Until index_s = -1

            End If
        Next
        missingActivity = missingActivity & "--------------" & vbCrLf
        index_b = 0
        ' Second pass over every remaining ActivityName. index_b moves to each closing tag, and
        ' the loop ends when no further name is found.
        Do
            index_b = bodyText.IndexOf("<ActivityName>", index_b)
            If index_b > -1 Then
                index_s = bodyText.IndexOf("</ActivityName>", index_b)
                ' The name starts after the 14-character <ActivityName> tag and runs up to the
                ' closing tag.
                Dim sName As String = Mid(bodyText, index_b + 15, index_s - index_b - 14)
                index_b = index_s
                Dim flFound As Boolean = False
                For Each a As mdlGlobal.OutletActivity In OutletActivityList
                    If a.ActivityName = sName Then
                        flFound = True
                        Exit For
                    End If
                Next
                ' A name not in OutletActivityList gets the next number after index_Count. The
                ' number is written into that block's OutletActivityId and logged below the dashed
                ' line.
                If flFound = False Then
                    index_Count = index_Count + 1
                    missingActivity = missingActivity & JStrL(index_Count) & " " & sName & vbCrLf
                    index_s = bodyText.LastIndexOf("<OutletActivityId>", index_b)
                    index_e = bodyText.IndexOf("</OutletActivityId>", index_s)
                    bodyText = Mid(bodyText, 1, index_s + 18) & JStrL(index_Count) & Mid(bodyText, index_e + 1, bodyText.Length)
                End If
            End If
        Loop Until index_b = -1


        ' Plain text replacement merges outlet IDs 53 to 55 into 52 and outlet names 2 to 4 into
        ' Outlet 1.
        bodyText = bodyText.Replace("<OutletId>53</OutletId>", "<OutletId>52</OutletId>")
        bodyText = bodyText.Replace("<OutletId>54</OutletId>", "<OutletId>52</OutletId>")
        bodyText = bodyText.Replace("<OutletId>55</OutletId>", "<OutletId>52</OutletId>")
        bodyText = bodyText.Replace("<OutletName>Outlet 2</OutletName>", "<OutletName>Outlet 1</OutletName>")
        bodyText = bodyText.Replace("<OutletName>Outlet 3</OutletName>", "<OutletName>Outlet 1</OutletName>")
        bodyText = bodyText.Replace("<OutletName>Outlet 4</OutletName>", "<OutletName>Outlet 1</OutletName>")
        saveTextFile("E:\PrinoZa\0_2016_2017_DEX\New\OutletActivityData_NEW_FIXED.xml", bodyText)
        saveTextFile("E:\PrinoZa\0_2016_2017_DEX\New\OutletActivityData_NEW_ACTIVITIES.txt", missingActivity)

        ' The message appears only when the number of blocks equals index_Count, as happens when
        ' each block has its own ID from 1 upward with no gaps. Otherwise nothing is shown.
        If FindWords(bodyText, "<OutletActivity>") = index_Count Then
            MsgBox("Correct Number New XML")
        End If

    End Sub
    ''' <summary>
    ''' Counts non-overlapping occurrences: the search resumes after each match, so aa in aaaa
    ''' counts 2. Paragraph must not be empty, or the position never advances.
    ''' </summary>
    Private Function FindWords(ByVal TextSearched As String, ByVal Paragraph As String) As Integer
        Dim pos As Integer = 0
        Dim cnt As Integer = 0
        Do
            pos = TextSearched.IndexOf(Paragraph, pos)
            If pos <> -1 Then
                cnt = cnt + 1
                pos = pos + Paragraph.Length
            End If
        Loop Until pos = -1

        Return cnt
    End Function
    ''' <summary>
    ''' A single Random for the whole module, so calls in quick succession do not reuse the same
    ''' time-based seed.
    ''' </summary>
    Private ReadOnly rndShared As New Random
    Public Function GetRandomString()
        Dim s As String = ""
        Dim r As Random = rndShared
        ' Ten letters. Next(1, 26) returns 1 to 25, giving character codes 65 to 89, which are A
        ' to Y.
        For i As Integer = 0 To 9
            s = s & ChrW(64 + r.Next(1, 26))
        Next
        Return s
    End Function
    ''' <summary>
    ''' Returns a random day as yyyy-MM-dd, from the day after the lower fixed bound through the
    ''' upper bound.
    ''' </summary>
    Public Function GetRandomDate()
        Dim DateMin As Date = DateValue("01/01/1935")
        Dim DateMax As Date = DateValue("01/01/2014")
        Dim DateDaysDiff As Long = DateDiff("d", DateMin, DateMax)
        ' Randomize reseeds Rnd from the system timer on every call. Rnd is below 1, so Int(days *
        ' Rnd() + 1) lies in 1 to days; with 10 days, the offset is 1 to 10.
        Randomize()
        Return (Format(DateAdd("d", Int((DateDaysDiff * Rnd()) + 1), DateMin), "yyyy-MM-dd"))
    End Function

#End Region
End Module
