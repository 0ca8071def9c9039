' Translates case and session IDs through DSSCaseList and DSSSessionList, returning the first
' matching entry's GetCaseID or GetSessionID result, or else the input.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Globalization.CultureInfo
Imports System.Data.Odbc
Imports System.Math
Imports System.Drawing.Printing

Partial Module mdlAutoReport

    Function FindIfRemappedCaseID(CaseID As Long)
        For Each vitem In DSSCaseList
            If CaseID = vitem.CaseId Then
                Return vitem.GetCaseID()
            End If
        Next
        ' An ID that is absent from the list passes through unchanged.
        Return CaseID
    End Function
    Function FindIfRemappedSessionID(SessionID As Long)
        For Each vitem In DSSSessionList
            If SessionID = vitem.SessionId Then
                Return vitem.GetSessionID()
            End If
        Next
        Return SessionID
    End Function


End Module
