' Builds report listviews whose rows are grouped under header rows found by name, and compares two
' such lists. AddToGlobalListList passes each source row's text and chosen cells to
' AddToGlobalList. AddToGlobalList finds the group header, then looks for a sub row before the
' next row starting with "[". It then extends that row or inserts a padded new one. Exceptions
' there are caught and ignored, so a failing call returns silently.
Option Explicit On

Imports System.Net.Mail
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports NetSpell.SpellChecker
Imports ZedGraph
Partial Module mdlAutoReport
    ''' <summary>
    ''' Walks ListA's rows by index and compares each row's text and second cell with ListB's; an
    ''' empty ListA yields True, and extra rows in ListB are never examined.
    ''' </summary>
    Public Function ListIsSame(ListA As ListView, ListB As ListView)

        For xX = 0 To ListA.Items.Count - 1


            If ListA.Items(xX).Text <> ListB.Items(xX).Text Or ListA.Items(xX).SubItems(1).Text <> ListB.Items(xX).SubItems(1).Text Then

                Return False
            End If
        Next

        Return True

    End Function

    Public Sub AddToGlobalList(ByRef nList As ListView, Name As String, Optional SubItem As String = "", Optional TotalClients As String = "", Optional NewClients As String = "", Optional Occurences As String = "")
        Try
            If IsNothing(nList) Then Exit Sub

            Dim b As ListViewItem
            Dim Found As Boolean = False
            Dim FoundSub As Boolean = False
            Dim locTotal As Integer = 0
            Dim FoundSubIndex As Integer = 0
            ' The first row whose text matches Name, ignoring case, is the group header; its index
            ' is kept in locTotal.
            For xX = 0 To nList.Items.Count - 1
                If UCase(Name) = UCase(nList.Items(xX).Text) Then
                    locTotal = xX
                    Found = True
                    Exit For
                End If
            Next

            If Found And SubItem.Length > 0 Then
                ' Sub rows are searched only after the header and up to the next row starting with
                ' "["; staying -1 means no boundary was met, so a new sub row is appended at the
                ' end.
                FoundSubIndex = -1
                For xX = locTotal + 1 To nList.Items.Count - 1
                    If UCase(SubItem) = UCase(nList.Items(xX).Text) Then
                        FoundSubIndex = xX
                        FoundSub = True

                        ' Each match appends a blank separator plus three values, so repeated
                        ' calls grow the row by four cells.
                        nList.Items(FoundSubIndex).SubItems.Add("")
                        nList.Items(FoundSubIndex).SubItems.Add(TotalClients)
                        nList.Items(FoundSubIndex).SubItems.Add(NewClients)
                        nList.Items(FoundSubIndex).SubItems.Add(Occurences)
                        Exit For
                    Else
                        If Mid(nList.Items(xX).Text, 1, 1) = "[" Then
                            FoundSub = False
                            FoundSubIndex = xX

                            Exit For
                        End If
                    End If
                Next xX
                If Not FoundSub Then
                    b = New ListViewItem
                    b.Text = SubItem

                    ' Pads with Columns.Count - 5 blanks; with 7 columns xX runs 0 to 1, giving 2
                    ' blanks, and the 4 cells below complete 7 columns.
                    For xX = 0 To nList.Columns.Count - 6
                        b.SubItems.Add("")

                    Next
                    b.SubItems.Add("")
                    b.SubItems.Add(TotalClients)
                    b.SubItems.Add(NewClients)
                    b.SubItems.Add(Occurences)
                    If FoundSubIndex = -1 Then
                        nList.Items.Add(b)
                    Else
                        ' Inserting at the "[" row's index keeps the new sub row inside the
                        ' current group.
                        nList.Items.Insert(FoundSubIndex, b)
                    End If

                End If

            ElseIf Not Found Then
                ' With no header found, only the Name row is created; SubItem is not added on this
                ' call.
                b = New ListViewItem
                b.Text = Name

                For xX = 0 To nList.Columns.Count - 6
                    b.SubItems.Add("")

                Next

                ' A non-empty TotalClients takes the first of the four cells; otherwise a blank
                ' leads and NewClients and Occurences follow.
                If TotalClients.Length > 0 Then
                    b.SubItems.Add(TotalClients)
                    b.SubItems.Add("")
                    b.SubItems.Add("")
                    b.SubItems.Add("")
                Else
                    b.SubItems.Add("")
                    b.SubItems.Add(TotalClients)
                    b.SubItems.Add(NewClients)
                    b.SubItems.Add(Occurences)
                End If
                nList.Items.Add(b)
            Else
                ' Header found but no SubItem: the total and three blanks are appended to the
                ' header row.
                nList.Items(locTotal).SubItems.Add(TotalClients)
                nList.Items(locTotal).SubItems.Add("")
                nList.Items(locTotal).SubItems.Add("")
                nList.Items(locTotal).SubItems.Add("")
            End If

        Catch ex As Exception

        End Try

    End Sub
    Public Sub AddToGlobalListList(ByRef nList As ListView, Name As String, ListAgeBracket As ListView, DoTotal As Boolean)
        Dim TotalMyQtty As Integer
        If IsNothing(nList) Then Exit Sub
        ' With DoTotal False the last source row is skipped; for 10 rows xX runs 0 to 8.
        If Not DoTotal Then TotalMyQtty = 1

        For xX = 0 To ListAgeBracket.Items.Count - 1 - TotalMyQtty

            ' Five columns map cells 2, 3 and 1 to total, new and occurrences; four columns map
            ' cells 1 and 2 with no occurrences; any other count sends cell 1 as occurrences only.
            If ListAgeBracket.Columns.Count = 5 Then
                AddToGlobalList(nList, Name, (ListAgeBracket.Items(xX).Text), CStr(ListAgeBracket.Items(xX).SubItems(2).Text), CStr(ListAgeBracket.Items(xX).SubItems(3).Text), CStr(ListAgeBracket.Items(xX).SubItems(1).Text))
            ElseIf (ListAgeBracket.Columns.Count = 4) Then
                AddToGlobalList(nList, Name, (ListAgeBracket.Items(xX).Text), CStr(ListAgeBracket.Items(xX).SubItems(1).Text), CStr(ListAgeBracket.Items(xX).SubItems(2).Text), "")
            Else
                AddToGlobalList(nList, Name, (ListAgeBracket.Items(xX).Text), "", "", CStr(ListAgeBracket.Items(xX).SubItems(1).Text))
            End If

        Next

    End Sub


End Module
