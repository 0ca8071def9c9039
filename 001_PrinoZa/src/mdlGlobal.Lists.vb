' Keeps a form's settings as an ordered list of "key=value" lines and lets callers read, change,
' copy and delete them by field number and key. Each line is parsed once by Add into a FormItem
' that keeps the raw line (nLine), its field number, key text, value and a numeric key from
' CRC.ComputeChecksum. Lookups go through FindItem, which the value, update and copy methods
' share; it skips positions below nStartIndex. Changes rebuild nLine, so GetData returns the list
' in its current state for saving, and LoadData, CopyFromList and Merge refill it by sending lines
' back through Add. The module also declares the plain data types the rest of the program passes
' around.
Option Compare Binary
Option Explicit On

Imports System.Data.SqlClient
Imports System.Drawing.Printing

Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports PrinoZa.mdlGeneral
Imports PrinoZa.mdlSQL


Partial Module mdlGlobal

    Partial Public Class FormList

        ''' <summary>
        ''' Position FindItem starts scanning from, and so also the start for GetValue, Update and
        ''' CopyField; items before it are never matched.
        ''' </summary>
        Private nStartIndex As Integer
        ''' <summary>
        ''' Items in file order; GetData writes them back in this order, so the position passed to
        ''' Add or chosen by FindInsert decides where a line is saved.
        ''' </summary>
        Private nListItems As List(Of FormItem)

        ''' <summary>
        ''' Parses one line and stores it, appending when Insert is -1 and otherwise inserting at
        ''' that list position. Example "F12_Name=Bob": Index = Val("12_Name=Bob") = 12, "_" is at 4
        ''' and "=" at 9, so strKey = Mid(nStr, 5, 4) = "Name" and strValue = "Bob".
        ''' </summary>
        Public Sub Add(ByVal nStr As String, Optional ByVal Insert As Integer = -1)

            On Error Resume Next

            Dim nItem As New FormItem
            Dim CRC As New Crc16Ccitt(InitialCrcValue.Zeros)
            Dim str1 As String
            Dim str2 As String

            Dim nIndex As Integer
            Dim n As Integer = InStr(nStr, "=")
            Dim nDL As Integer = -1

            ' Lines starting with "glb" or "Client" have no field number: the whole text before
            ' "=" is the key and Index is -1.
            If Mid(nStr, 1, 3) = "glb" Or Mid(nStr, 1, 6) = "Client" Then

                str1 = Mid(nStr, 1, n - 1)
                nIndex = -1
                nItem.nKey = CRC.ComputeChecksum(StrToByteArray(str1))

            Else

                ' Val reads the digits after the first character and stops at the "_".
                nIndex = CInt(Val(Mid(nStr, 2)))

                Dim n1 As Integer = InStr(nStr, "_")

                str1 = Mid(nStr, n1 + 1, n - n1 - 1)
                nItem.nKey = CRC.ComputeChecksum(StrToByteArray(str1))

                If n1 > 0 Then

                    ' "_DL_" lines carry a numbered entry, but "_DL_C..." keys are kept as
                    ' ordinary keys. Example "F3_DL_7=x": nDL = Val("7=x") = 7 and strKey is
                    ' rebuilt from "DL_" and nDL, so these items are told apart by nDLIndex while
                    ' all sharing the fixed nKey 8918.
                    If Mid(nStr, n1, 4) = "_DL_" And Mid(nStr, n1, 5) <> "_DL_C" Then
                        nDL = CInt(Val(Mid(nStr, n1 + 4)))
                        str1 = "DL_"
                        nItem.nKey = 8918
                        str1 += JStrL(nDL)
                    End If

                End If

            End If

            str2 = Mid(nStr, n + 1)

            nItem.nLine = nStr
            nItem.strKey = str1
            nItem.strValue = str2
            nItem.nLine = nStr
            nItem.Index = nIndex
            nItem.nDLIndex = nDL

            If Insert = -1 Then
                nListItems.Add(nItem)
            Else
                nListItems.Insert(Insert, nItem)
            End If

        End Sub

        ''' <summary>
        ''' Sets where FindItem starts, so it limits every lookup that goes through FindItem.
        ''' </summary>
        Public Sub SetStartIndex(ByVal nIndex As Integer)

            nStartIndex = nIndex
        End Sub

        ''' <summary>
        ''' Returns the list position of the first item with this field number; when none matches it
        ''' returns 0, not -1.
        ''' </summary>
        Public Function FindArrayIndex(Index As Long)

            On Error Resume Next

            For nIndex As Integer = 0 To nListItems.Count - 1

                If nListItems(nIndex).Index = Index Then
                    Return nIndex
                End If

            Next

            Return 0

        End Function

        ''' <summary>
        ''' Returns the list position of the first match at or after nStartIndex, or -1. A nonzero
        ''' nKey is compared with the stored numeric key (and with nDLIndex when one is given); an
        ''' nKey of 0 makes the match use strKey instead, which is how Update searches.
        ''' </summary>
        Public Function FindItem(ByVal Index As Long, ByVal nKey As UInt16, Optional strKey As String = "", Optional ByVal nDLindex As Integer = -1) As Object

            On Error Resume Next

            For nIndex As Integer = nStartIndex To nListItems.Count - 1

                If nListItems(nIndex).Index = Index Then

                    If nKey <> 0 Then

                        If nDLindex = -1 Then
                            If nKey = nListItems(nIndex).nKey Then
                                Return nIndex
                            End If
                        Else
                            If nKey = nListItems(nIndex).nKey And nListItems(nIndex).nDLIndex = nDLindex Then
                                Return nIndex
                            End If
                        End If

                    Else
                        If strKey = nListItems(nIndex).strKey Then
                            Return nIndex
                        End If
                    End If

                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Returns the stored value text, or the string "0" when no item matches.
        ''' </summary>
        Public Function GetValue(ByVal Index As Long, ByVal nKey As UInt16, Optional ByVal strKey As String = "", Optional ByVal nDLindex As Integer = -1)

            On Error Resume Next

            Dim nIndex As Integer

            nIndex = CInt(FindItem(Index, nKey, strKey, nDLindex))

            If nIndex <> -1 Then
                Return nListItems(nIndex).strValue
            End If

            Return "0"

        End Function

        ''' <summary>
        ''' Updates the item at list position nIndex; strValue and nLine change, while the stored
        ''' keys and field number stay as they are.
        ''' </summary>
        Public Sub SetValue(ByVal nIndex As Integer, ByVal Index As Long, ByVal nKey As UInt16, ByVal strValue As String, Optional ByVal strKey As String = "")

            On Error Resume Next

            If nIndex = -1 Then
                Exit Sub
            End If

            Dim nItem As New FormItem

            ' FormItem is a Structure, so the list hands back a copy; it has to be written back
            ' below or the change is lost.
            nItem = nListItems(nIndex)

            ' The rebuilt line follows the "F<Index>_key=value" form that Add parses, or plain
            ' "key=value" for Index -1, so GetData writes it in a form LoadData can read back.
            If Index <> -1 Then

                nItem.nLine = "F" + JStrL(Index) + "_" + strKey + "=" + strValue

            Else

                nItem.nLine = strKey + "=" + strValue

            End If

            nItem.strValue = strValue

            nListItems(nIndex) = nItem

        End Sub

        ''' <summary>
        ''' With no Key, removes every item of the field and returns False; with a Key, removes the
        ''' first item of that field whose strKey equals Key and returns True, or False if none
        ''' matched.
        ''' </summary>
        Public Function DeleteFieldKey(ByVal Index As Integer, Optional Key As String = "")

            On Error Resume Next

            If Key = "" Then

                ' Walking backwards keeps the not-yet-visited positions from shifting as items are
                ' removed.
                For nIndex As Integer = nListItems.Count - 1 To 0 Step -1

                    If nListItems(nIndex).Index = Index Then
                        nListItems.RemoveAt(nIndex)
                    End If

                Next

            Else

                For nIndex As Integer = 0 To nListItems.Count - 1

                    If nListItems(nIndex).Index = Index And nListItems(nIndex).strKey = Key Then
                        nListItems.RemoveAt(nIndex)
                        Return True
                    End If

                Next

            End If

            Return False

        End Function

        ''' <summary>
        ''' Joins every nLine with a CRLF after each one, including the last.
        ''' </summary>
        Public Function GetData()

            On Error Resume Next

            Dim nStr As String = ""

            For nIndex As Integer = 0 To nListItems.Count - 1
                nStr += nListItems(nIndex).nLine + vbCrLf
            Next

            Return nStr

        End Function

        ''' <summary>
        ''' Moves each line starting with Key into NewList, replacing everything up to the first "_"
        ''' with rename. Example: Key "F3_", rename "F7_" turns "F3_Name=Bob" into "F7_Name=Bob".
        ''' The moved lines are then removed from this list.
        ''' </summary>
        Public Sub RenameListItem(ByVal Key As String, ByVal rename As String, ByRef NewList As FormList)

            On Error Resume Next

            Dim First As Long = -1
            Dim Last As Long = -1

            For nIndex As Integer = 0 To nListItems.Count - 1

                If Mid(nListItems(nIndex).nLine, 1, Len(Key)) = Key Then

                    If First = -1 Then
                        First = nIndex
                    End If

                    Last = nIndex

                    NewList.Add(rename + Mid(nListItems(nIndex).nLine, InStr(nListItems(nIndex).nLine, "_") + 1), -1)

                End If

            Next

            ' Only the matching items from the first to the last match are removed.
            For lCount As Long = Last To First Step -1

                If Mid(nListItems(CInt(lCount)).nLine, 1, Len(Key)) = Key Then
                    nListItems.RemoveAt(CInt(lCount))
                End If

            Next

        End Sub

        ''' <summary>
        ''' Appends NewList's lines through Add, so each line is parsed again. With NotGlobal, lines
        ''' with Index -1 are skipped. Returns True if at least one line was added.
        ''' </summary>
        Public Function Merge(ByRef NewList As FormList, Optional NotGlobal As Boolean = False)

            On Error Resume Next

            Dim nCount As Boolean = False

            For nIndex As Integer = 0 To NewList.nListItems.Count - 1

                If NotGlobal = False Or (NotGlobal = True And NewList.nListItems(nIndex).Index <> -1) Then
                    Call Add(NewList.nListItems(nIndex).nLine, -1)
                    nCount = True
                End If

            Next

            Return nCount

        End Function

        ''' <summary>
        ''' Refills the list from Data; Clear() runs first, and reading stops at the first
        ''' zero-length result from ReadDataLine, so no line after that point is loaded.
        ''' </summary>
        Public Sub LoadData(ByVal Data As String)

            On Error Resume Next

            Dim nLine As String
            Dim n As Long
            n = 1

            Clear()

            Do

                nLine = CStr(ReadDataLine(Data, n))
                If Len(nLine) > 0 Then
                    Add(nLine, -1)
                End If

            Loop Until Len(nLine) = 0

        End Sub

        ''' <summary>
        ''' Tries field numbers n, n+1 … Count in turn and returns the list position of the first
        ''' item found for the lowest number that exists, or -1.
        ''' </summary>
        Public Function FindNextListIndex(ByVal n As Integer, ByVal Count As Long) As Object

            On Error Resume Next

            For nIndexCount As Long = n To Count

                For nIndex As Integer = 0 To nListItems.Count - 1

                    If nListItems(nIndex).Index = nIndexCount Then
                        Return nIndex
                    End If

                Next

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Same search as FindNextListIndex, but returns the field number found instead of its list
        ''' position.
        ''' </summary>
        Public Function FindNextIndex(ByVal n As Integer, ByVal Count As Long)

            On Error Resume Next

            For nIndexCount As Long = n To Count

                For nIndex As Integer = 0 To nListItems.Count - 1

                    If nListItems(nIndex).Index = nIndexCount Then
                        Return nIndexCount
                    End If

                Next

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Copies every value of field Index into field CopyToIndex through Update, overwriting
        ''' keys that already exist there.
        ''' </summary>
        Public Sub CopyField(ByVal Index As Integer, ByVal CopyToIndex As Integer)

            On Error Resume Next

            ' The loop reads a snapshot because Update can add or insert into nListItems while it
            ' runs.
            Dim nItems As New List(Of FormItem)(nListItems)

            For nIndex As Integer = 0 To nItems.Count - 1

                ' Items whose nKey is one of these three fixed values are not copied.
                If nItems(nIndex).Index = Index And nItems(nIndex).nKey <> 63545 And nItems(nIndex).nKey <> 65172 And nItems(nIndex).nKey <> 13869 Then

                    If nItems(nIndex).nDLIndex = -1 Then
                        Update(CopyToIndex, nItems(nIndex).strKey, nItems(nIndex).strValue, False)
                    Else
                        ' Numbered entries are written under the rebuilt "DL_" key so their number
                        ' is kept in the target field.
                        Update(CopyToIndex, "DL_" + JStrL(nItems(nIndex).nDLIndex), nItems(nIndex).strValue, False)
                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Replaces this list's contents with re-parsed copies of nList's lines.
        ''' </summary>
        Public Sub CopyFromList(nList As FormList)

            On Error Resume Next

            Me.Clear()

            For nIndex As Integer = 0 To nList.nListItems.Count - 1
                Add(nList.nListItems(nIndex).nLine, -1)
            Next

        End Sub

        ''' <summary>
        ''' Picks where a new line for field Index goes: before the first item of field Index + 1,
        ''' at 0 for Index -1, or -1 (append) when field Index + 1 has no items. Only Index + 1 is
        ''' checked, so with fields 1 and 4 present a new field-2 line is appended.
        ''' </summary>
        Public Function FindInsert(ByVal Index As Integer)

            On Error Resume Next

            If Index = -1 Then
                Return 0
            End If

            For nIndex As Integer = 0 To nListItems.Count - 1

                If nListItems(nIndex).Index = (Index + 1) Then
                    Return nIndex
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Sets Key in field Index: an existing item is overwritten unless IfNewAdd is True, in
        ''' which case it is left unchanged; a missing one is added at the place FindInsert chooses.
        ''' </summary>
        Public Sub Update(ByVal Index As Integer, ByVal Key As String, ByVal Value As String, Optional ByVal IfNewAdd As Boolean = False)

            On Error Resume Next

            Dim nIndex As Integer = CInt(FindItem(Index, 0, Key, -1))
            Dim Line As String

            If Index >= 0 Then
                ' Str puts a leading space before a positive number, which Trim removes, so 5
                ' gives "F5_".
                Line = "F" + Trim(Str(Index)) + "_" + Key + "=" + Value
            Else
                Line = Key + "=" + Value
            End If

            If nIndex = -1 Then
                nIndex = CInt(FindInsert(Index))
                If nIndex = -1 Then
                    Add(Line, -1)
                Else
                    Add(Line, nIndex)
                End If
            Else

                If IfNewAdd = False Then
                    SetValue(nIndex, Index, 0, Value, Key)
                End If

            End If

        End Sub

    End Class

    ''' <summary>
    ''' Holds one code, kept in a ServiceType's ServiceTypeSpecificRequirements list.
    ''' </summary>
    Public Class ServiceTypeSpecificRequirement

        Public Code As String

    End Class

    ''' <summary>
    ''' Holds one code, kept in an OutletActivity's ActivitySpecificRequirements list.
    ''' </summary>
    Public Class ActivitySpecificRequirement

        Public Code As String

    End Class

    Public Class ServiceType

        Public Name As String
        Public ID As Long
        Public ServiceTypeSpecificRequirements As List(Of ServiceTypeSpecificRequirement)

    End Class

    Public Class OutletActivity

        Public ActivityName As String
        Public OrganisationActivityId As Long
        Public ID As Long
        Public Approved As Boolean
        Public OutletName As String
        Public ServiceList As List(Of ServiceType)
        Public ActivitySpecificRequirements As List(Of ActivitySpecificRequirement)
        Public IsAgdType As Boolean
    End Class

    Public Class ActivityRemap

        Public ActivityID As Long
        Public RemapSession As Long
        Public RemapCase As Long

    End Class

    Public Structure Employee

        Public ID As Long
        Public AccessLevelID As Long
        Public DisplayName As String

    End Structure

    ''' <summary>
    ''' One parsed line of a FormList. nKey is the numeric key Add computes (fixed for "_DL_"
    ''' lines), Index is -1 for "glb"/"Client" lines, nDLIndex is -1 unless the key is
    ''' "_DL_&lt;n&gt;", and nLine is the text GetData writes out.
    ''' </summary>
    Public Structure FormItem

        Public nKey As UInt16
        Public Index As Long
        Public nDLIndex As Integer
        Public strKey As String
        Public strValue As String
        Public nLine As String

    End Structure

    Public Structure ClientField

        Public Type As String
        Public Label As String
        Public Field As String
        Public Encrypted As Integer
        Public IsOrganizationMainField As Boolean
        Public OnChangeUpdateForm As Integer
        Public VisibleIf As String
        Public DSS_RefFieldName As String
        Public DSS_RefFieldType As Integer
    End Structure

    ''' <summary>
    ''' fList is a FormList, the parsed form of a form's settings.
    ''' </summary>
    Public Class DatabaseForm

        Public Data As String
        Public FormType As Integer
        Public FormName As String
        Public IDCode As String
        Public fList As FormList
        Public WritePermission As String
        Public ReadPermission As String
        Public ClientFields As String

    End Class

    Public Structure ALDef

        Public Code As String
        Public DisplayName As String
        Public Description As String

    End Structure

    Public Structure AtoE

        Public A As String
        Public B As String
        Public C As String
        Public D As String
        Public E As String
        Public A1 As Boolean
        Public A2 As Boolean
        Public A3 As Boolean
        Public A4 As Boolean

    End Structure

    Public Structure AlPreset

        Public DisplayName As String
        Public Data As String

    End Structure

End Module
