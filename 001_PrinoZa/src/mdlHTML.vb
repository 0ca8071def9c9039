' Turns the ungrouped rows of a ListView into HTML table text, with style blocks to go with it.
' The ListView's last column is written first in every header and row, followed by the other
' columns in order. When FitTableOnPage is set, ListViewColumnHeaderHtml stops adding columns once
' their widths pass 900 and hands the last written column back by reference. ListViewToHtmlTable
' then repeats the header and rows for the remaining columns in further tables, each marked as
' continued. Total rows use header cells, bolding only the columns whose Tag asks for it.
Option Explicit On


Module mdlHTML

    ''' <summary>
    ''' Returns a CSS block for the HTML page; InitHTMLStylesSmall differs only in smaller TD and TH
    ''' sizes and having no SubHeading2 class.
    ''' </summary>
    Function InitHTMLStyles()

        Return "<style type=""text/css"" > <!--" +
            "body {" +
            "font-family: Arial, Helvetica, sans-serif;" +
            "font-size: 10px;" +
            "}" +
            ".MainHeading {" +
            "font-size: 27px;" +
            "}" +
            ".Heading {" +
            "font-size: 22px;" +
            "}" +
            ".SubHeading {" +
            "font-size: 16px;" +
            "}" +
            ".SubHeading2 {" +
            "font-size: 14px;" +
            "}" +
            "TD{" +
            "font-family: Arial; " +
            "font-size: 8pt;" +
            "}" +
            "TH{" +
            "font-family: Arial; " +
            "font-size: 9pt;" +
            "}" +
            "--></style>"

    End Function

    Function InitHTMLStylesSmall()

        Return "<style type=""text/css"" > <!--" +
            "body {" +
            "font-family: Arial, Helvetica, sans-serif;" +
            "font-size: 10px;" +
            "}" +
            ".MainHeading {" +
            "font-size: 27px;" +
            "}" +
            ".Heading {" +
            "font-size: 22px;" +
            "}" +
            ".SubHeading {" +
            "font-size: 16px;" +
            "}" +
            "TD{" +
            "font-family: Arial; " +
            "font-size: 7pt;" +
            "}" +
            "TH{" +
            "font-family: Arial; " +
            "font-size: 8pt;" +
            "}" +
            "--></style>"

    End Function

    ''' <summary>
    ''' Only items with no Group are written; when every item has a group, the result is just an
    ''' empty table.
    ''' </summary>
    Public Function ListViewToHtmlTable(ByVal lvw As ListView, ByVal border As Integer, ByVal cell_spacing As Integer, ByVal cell_padding As Integer, NoTotal As Boolean, FitTableOnPage As Boolean) As String

        On Error Resume Next

        Dim result As String
        Dim NumEndColumns As Integer

        result = "<table border=""" + border.ToString + """ cellspacing=""" + cell_spacing.ToString() + """ cellpadding=""" + cell_padding.ToString & """>" & vbCrLf

        NumEndColumns = lvw.Columns.Count

        Dim HasTotalsColumn As Boolean = False

        For Each itm As ListViewItem In lvw.Items

            ' One ungrouped item is enough to decide that rows will be written.
            If itm.Group Is Nothing Then
                HasTotalsColumn = True
                Exit For
            End If

        Next

        Dim Count As Integer
        Dim nHeadIndex As Integer
        Dim nPrevIndex As Integer

        Count = 0

        nPrevIndex = 0
        nHeadIndex = 0

        Do

            If HasTotalsColumn Then

                result = result + ListViewColumnHeaderHtml(lvw, nPrevIndex, nHeadIndex, FitTableOnPage)

                For Each itm As ListViewItem In lvw.Items

                    If itm.Group Is Nothing Then

                        Count += 1

                        ' A row is written as a total row when it starts with "[", or when NoTotal
                        ' is False and this ungrouped row's running count equals lvw.Items.Count.
                        If (lvw.Items.Count = CInt(Count) And NoTotal = False) Or Mid(itm.Text, 1, 1) = "[" Then
                            result = result + ListViewItemHtmlTotal(itm, nPrevIndex, nHeadIndex)
                        Else
                            result = result + ListViewItemHtml(itm, nPrevIndex, nHeadIndex)
                        End If

                    End If

                Next

            End If

            ' The next table part starts at the column after the last one this header wrote.
            nPrevIndex = nHeadIndex + 1

            ' Stops once the last data column, Count - 2, has been written, or when there are no
            ' rows to write.
            If HasTotalsColumn And nHeadIndex < lvw.Columns.Count - 2 Then
                ' The row count restarts so the total-row check works again in the next table
                ' part.
                Count = 0
                result = result + "</table>" + vbCrLf + "<p align=""center"" class=""Body"">Table Continued...</p>" & vbCrLf + "<table border=""" + border.ToString + """ cellspacing=""" + cell_spacing.ToString() + """ cellpadding=""" + cell_padding.ToString + """>"
            Else
                Exit Do
            End If

        Loop

        result = result + "</table>" + vbCrLf

        Return result

    End Function

    ''' <summary>
    ''' Writes the header cell for the ListView's last column, which every table part shows first,
    ''' and adds its width to Width.
    ''' </summary>
    Private Function AddNoColHeader(ByVal lvw As ListView, ByRef Width As Integer)

        On Error Resume Next

        Dim Data As String = ""

        Dim nHead As New ColumnHeader

        nHead = lvw.Columns(lvw.Columns.Count - 1)

        Data += "<th bgcolor=""#7fd9ff""" +
            "width=""" + nHead.Width.ToString() + """ align=""" + nHead.TextAlign.ToString() + """>" +
            nHead.Text + "</th>"

        Width = Width + nHead.Width

        Return Data

    End Function

    ''' <summary>
    ''' Writes one header row starting at PrevIndex and sets Index to the last column written. Each
    ''' column is narrowed to fit beside the leading column, so at least one column is always
    ''' written and the caller's loop moves on. Example: leading 100 with columns 300, 300, 300
    ''' gives running widths 400, 700, 1000; the third passes 900, so Index = 1 and the next part
    ''' starts at column 2.
    ''' </summary>
    Private Function ListViewColumnHeaderHtml(ByVal lvw As ListView, ByVal PrevIndex As Integer, ByRef Index As Integer, FitTableOnPage As Boolean) As String

        On Error Resume Next

        Dim Width As Integer
        Dim FirstWidth As Integer
        Dim MaxWidth As Integer = 900

        Dim nStr As String

        Width = 0

        nStr = "  <tr>"

        nStr += AddNoColHeader(lvw, Width)

        Dim nHead As New ColumnHeader

        nHead = lvw.Columns(lvw.Columns.Count - 1)

        ' Width is reset to the leading column's width, which AddNoColHeader already added, so it
        ' is counted only once.
        Width = nHead.Width

        FirstWidth = Width

        For ColIndex As Integer = PrevIndex To lvw.Columns.Count - 2

            nHead = lvw.Columns(ColIndex)

            ' This changes the ListView column's own width, not only the HTML. Example: leading
            ' 100 and a 1200-wide column give 800.
            If nHead.Width > MaxWidth - FirstWidth Then
                nHead.Width = MaxWidth - FirstWidth
            End If

            Width = Width + nHead.Width

            If FitTableOnPage And Width > MaxWidth Then
                Index = ColIndex - 1
                Exit For
            End If

            nStr += "<th bgcolor=""#7fd9ff""" +
                "width=""" + nHead.Width.ToString() + """ align=""" + nHead.TextAlign.ToString() + """>" +
                MaxLengthString(nHead.Text) + "</th>"
            Index = ColIndex
        Next

        nStr = nStr + "</tr>" + vbCrLf

        Return nStr

    End Function

    ''' <summary>
    ''' Text longer than 30 characters is cut to 30 and given "...", 33 characters in all.
    ''' </summary>
    Public Function MaxLengthString(ByVal nStr As String)

        On Error Resume Next

        If nStr.Length > 30 Then
            nStr = Mid(nStr, 1, 30) + "..."
        End If

        Return nStr

    End Function

    ''' <summary>
    ''' Returns the opening tag when Start is 1 and the closing tag for any other Start, but only
    ''' for the tags "b", "Decimal" and "Total"; every other tag gives "".
    ''' </summary>
    Public Function IsHTML_Bold(ByVal Tag As String, ByVal Start As Integer)

        On Error Resume Next

        If Tag = "b" Or Tag = "Decimal" Or Tag = "Total" Then
            If Start = 1 Then
                Return "<b>"
            Else
                Return "</b>"
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Writes the last subitem first to line up with the leading header cell, then columns nStart
    ''' to nEnd. Only those are passed through AddHtmlText.
    ''' </summary>
    Private Function ListViewItemHtml(ByVal item As ListViewItem, ByVal nStart As Integer, ByVal nEnd As Integer) As String

        On Error Resume Next

        Dim Data As String

        Data = "  <tr>"

        Dim nTotal As Integer
        Dim lvw As ListView

        lvw = item.ListView

        Data = Data + "<td" + " align=""" + lvw.Columns(item.SubItems.Count - 1).TextAlign.ToString() + """>" + item.SubItems(item.SubItems.Count - 1).Text + "</td>"

        For nTotal = nStart To nEnd
            Data = Data + "<td" + " align=""" + lvw.Columns(nTotal).TextAlign.ToString() + """>" + AddHtmlText(item.SubItems(nTotal).Text) + "</td>"
        Next

        Data = Data + "</tr>" + vbCrLf

        Return Data

    End Function

    ''' <summary>
    ''' Same layout as ListViewItemHtml but with header cells, and each column's value wrapped in
    ''' the bold tags its Tag asks for.
    ''' </summary>
    Private Function ListViewItemHtmlTotal(ByVal item As ListViewItem, ByVal nStart As Integer, ByVal nEnd As Integer) As String

        On Error Resume Next

        Dim Data As String

        Data = "  <tr>"

        Dim nTotal As Integer
        Dim lvw As ListView

        lvw = item.ListView

        Data = Data + "<th" + " align=""" + lvw.Columns(item.SubItems.Count - 1).TextAlign.ToString() + """>" + item.SubItems(item.SubItems.Count - 1).Text + "</th>"

        For nTotal = nStart To nEnd
            Data = Data + "<th" + " align=""" + lvw.Columns(nTotal).TextAlign.ToString() + """>"
            Data = Data + IsHTML_Bold(CStr(lvw.Columns(nTotal).Tag), 1)
            Data = Data + AddHtmlText(item.SubItems(nTotal).Text)
            Data = Data + IsHTML_Bold(CStr(lvw.Columns(nTotal).Tag), 0)
            Data = Data + "</th>"
        Next

        Data = Data + "</tr>" + vbCrLf

        Return Data

    End Function

    ''' <summary>
    ''' Empty text becomes a non-breaking space so the cell is still drawn in the table.
    ''' </summary>
    Public Function AddHtmlText(ByVal str As String)

        On Error Resume Next

        If Len(str) = 0 Then
            Return "&nbsp;"
        Else
            Return str
        End If

    End Function


End Module
