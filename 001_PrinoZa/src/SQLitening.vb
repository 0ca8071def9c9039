' Declares native entry points of two client DLLs and uses a few of them to connect to a database
' and copy a select result into a DataTable. The public connect calls the private connect, which
' wraps slsConnect, and calls openDB only when that returned zero, keeping each status code in
' Handle and setting isConnected from it. GetDataTable will only run once that flag is True. It
' runs the statement into result set 0, fetches rows until the row call returns zero, and turns
' each row into a DataTable row of strings. Every query shown here uses set number 0.
Imports System.Runtime.InteropServices
Public Class SQLitening
    ''' <summary>
    ''' Holds the status code most recently returned by slsConnect or slsOpen; the public connect
    ''' treats zero as success, so a nonzero value here means the last step failed.
    ''' </summary>
    Private Handle As Long
    ''' <summary>
    ''' Written only by the public connect; GetDataTable throws while it is False.
    ''' </summary>
    Private isConnected As Boolean = False

    ''' <summary>
    ''' With Declare Auto plus MarshalAs LPStr, each String is passed as a null-terminated ANSI
    ''' buffer, and ByRef lets the native side hand back a changed string.
    ''' </summary>
    Public Declare Auto Function slsAttach Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef rsAsDatabaseName As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsBuildBindDat Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsData As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsBuildInsertOrUpdate Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsTable As String, <MarshalAs(UnmanagedType.LPStr)> ByRef rsValues As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsColumns As String = "", <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsWhere As String = "") As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsConnect Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsServer As String = "", Optional ByVal rlPort As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", <MarshalAs(UnmanagedType.LPStr)> Optional ByRef wsDataOut As String = "") As Integer
    Public Declare Auto Function slsConvertDat Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsData As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsExe Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsStatement As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsExeBind Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsStatement As String, <MarshalAs(UnmanagedType.LPStr)> ByRef rsData As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsFNX Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsColumnName As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", Optional ByVal rlSetNumber As Integer = 0) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsFX Lib "SQLiteningS.Dll" (ByVal rlColumnNumber As Integer, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", Optional ByVal rlSetNumber As Integer = 0) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsGetChangeCount Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsGetFile Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef wsFileData As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsGetHandle Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slsGetInsertID Lib "SQLiteningS.Dll" () As Double
    Public Declare Auto Function slsGetRow Lib "SQLiteningS.Dll" (Optional ByVal rlSetNumber As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsGetTableNames Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsDataBase As String = "") As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slsOpen Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsFileName As String = "", <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsPutFile Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef rsFileData As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsRunProc Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal rsProcName As String, ByVal blParm1 As Integer, ByVal blParm2 As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal bsParm3 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal bsParm4 As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsSel Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsStatement As String, Optional ByVal rlSetNumber As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "") As Integer
    Public Declare Auto Function slsSetRelNamedLocks Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsLockNames As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsSelStatement As String = "", Optional ByVal rsSelSetNumber As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rlSelModChars As String = "") As Integer

    ''' <summary>
    ''' These routines come from SQLitening.Dll rather than SQLiteningS.Dll; a missing DLL or entry
    ''' point surfaces as an exception at the first call, not at load of this class.
    ''' </summary>
    Public Declare Auto Sub slClose Lib "SQLitening.Dll" ()
    Public Declare Auto Sub slCloseSet Lib "SQLitening.Dll" (Optional ByVal rlSetNumber As Integer = 0)
    Public Declare Auto Sub slDisconnect Lib "SQLitening.Dll" ()
    Public Declare Auto Function slF Lib "SQLitening.Dll" (ByVal rlColumnNumber As Integer, Optional ByVal rlSetNumber As Integer = 0) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slFN Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsColumnName As String, Optional ByVal rlSetNumber As Integer = 0) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slGetColumnCount Lib "SQLitening.Dll" (Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slGetColumnName Lib "SQLitening.Dll" (Optional ByVal rlColumnNumber As Integer = 0, Optional ByVal rlSetNumber As Integer = 0) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slGetColumnNumber Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsColumnName As String, Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slGetError Lib "SQLitening.Dll" () As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slGetErrorNumber Lib "SQLitening.Dll" () As Integer
    Public Declare Auto Function slGetStatus Lib "SQLitening.Dll" (ByVal rlRequest As Integer) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slGetTableColumnNames Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsTable As String) As <MarshalAs(UnmanagedType.LPStr)> String
    Public Declare Auto Function slGetUnusedSetNumber Lib "SQLitening.Dll" () As Integer
    Public Declare Auto Function slIsColumnNameValid Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsColumnName As String, Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slIsColumnNumberValid Lib "SQLitening.Dll" (ByVal rlColumnNumber As Integer, Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slIsOpen Lib "SQLitening.Dll" () As Integer
    Public Declare Auto Function slIsFieldNull Lib "SQLitening.Dll" (ByVal rlColumnNumber As Integer, Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Function slIsSetNumberValid Lib "SQLitening.Dll" (Optional ByVal rlSetNumber As Integer = 0) As Integer
    Public Declare Auto Sub slPopDatabase Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByVal rsSave As String = "")
    Public Declare Auto Sub slPopSet Lib "SQLitening.Dll" (Optional ByVal rlSetNumber As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByVal rsSave As String = "")
    Public Declare Auto Sub slPushDatabase Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> Optional ByVal wsSave As String = "")
    Public Declare Auto Sub slPushSet Lib "SQLitening.Dll" (Optional ByVal rlSetNumber As Integer = 0, <MarshalAs(UnmanagedType.LPStr)> Optional ByVal wsSave As String = "")
    Public Declare Auto Sub slSetProcessMods Lib "SQLitening.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsModChars As String)

    Public Declare Auto Function slsCopyDatabase Lib "SQLiteningS.Dll" (<MarshalAs(UnmanagedType.LPStr)> ByRef rsDestinationFileName As String, <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsModChars As String = "", <MarshalAs(UnmanagedType.LPStr)> Optional ByRef rsDatabaseName As String = "") As Integer

    ''' <summary>
    ''' Appends Chr(0) to server and mode before the call and stores the status in Handle as well as
    ''' returning it. The public caller has already appended one Chr(0) to the mode, so the mode
    ''' string arrives with two.
    ''' </summary>
    Private Function connect(ByVal server As String, ByVal port As Integer, ByVal smode As String) As Integer
        Handle = slsConnect(server + Chr(0), port, smode + Chr(0))
        Return Handle
    End Function

    ''' <summary>
    ''' The mode arrives from the public connect with Chr(0) already appended; the file name is
    ''' passed as given.
    ''' </summary>
    Private Function openDB(ByVal db As String, ByVal smode As String) As Integer
        Return slsOpen(db, smode)
    End Function

    ''' <summary>
    ''' Forwards straight to slsSel; a nonzero result is the library's failure code.
    ''' </summary>
    Private Function SQL(ByVal Statement As String, ByVal SetNumber As Integer, ByVal ModChars As String) As Integer
        Return slsSel(Statement, SetNumber, ModChars)
    End Function

    ''' <summary>
    ''' Forwards to slsGetRow; a nonzero return means a row was fetched.
    ''' </summary>
    Private Function GetRow(ByVal number As Integer, ByVal ModChars As String) As Integer
        Return slsGetRow(number, ModChars)
    End Function

    ''' <summary>
    ''' Passes number through as the result set number.
    ''' </summary>
    Private Function ColumnCount(ByVal number As Integer) As Integer
        Return slsGetColumnCount(number)
    End Function

    ''' <summary>
    ''' Looks the value up by column name and always in result set 0, so it only fits results
    ''' selected into that set.
    ''' </summary>
    Private Function GetField(ByVal ColumnName As String) As String
        Return slsFN(ColumnName, 0)
    End Function

    ''' <summary>
    ''' Returns True when neither native call throws and both native calls return zero.
    ''' </summary>
    Public Function connect(ByVal Server As String, ByVal port As Integer, ByVal connectionMode As String, ByVal Database As String, ByVal DBMode As String) As Boolean
        ' Any exception from the native calls, such as a missing DLL or entry point, is caught
        ' below and reported as a False result.
        Try
            Handle = connect(Server, port, connectionMode + Chr(0))
            ' Example: if the connect step returns 0, openDB runs and its status replaces Handle;
            ' if it returns 5, openDB is skipped and Handle stays 5.
            If Handle = 0 Then Handle = openDB(Database, DBMode + Chr(0))

            ' Success needs the last status written to Handle to be zero.
            isconnected = (Handle = 0)
        Catch ex As Exception
            ' Resets the flag so a failed reconnect also blocks GetDataTable.
            isconnected = False
            Return False
        End Try
        Return isconnected
    End Function

    ''' <summary>
    ''' Returns every value as text: columns added by name alone get type String. rsMode goes only
    ''' to the select call; row fetches always pass an empty mode.
    ''' </summary>
    Public Function GetDataTable(ByVal Statement As String, ByVal rsMode As String) As DataTable
        If Not isconnected Then
            Throw New Exception("no connection, connect first")
        End If
        Dim dt = New DataTable()
        Dim iter As Integer
        ' Runs the statement into result set 0, the same set that the row, column and field reads
        ' below use.
        Dim selResult As Integer = slsSel(Statement, 0, rsMode)
        ' Example: a select that returns 1 throws with the message ending "error 1"; no table is
        ' returned.
        If selResult <> 0 Then
            Throw New Exception("query failed, error " & selResult.ToString())
        End If
        Dim colcount As Integer = slsGetColumnCount(0)
        ' One slot per column, reused for every row. A zero column count gives an empty array.
        Dim fields(colcount - 1) As String

        ' The Integer result is used as a Boolean, so any nonzero value continues the loop; this
        ' relies on implicit conversion being allowed.
        While slsGetRow(0, "")
            iter += 1
            For i As Integer = 1 To colcount
                ' Columns are created only while handling the first row, so a query that returns
                ' no rows gives a table with no columns at all. Two result columns with the same
                ' name would make Columns.Add throw.
                If iter = 1 Then
                    dt.Columns.Add(slsGetColumnName(i, 0))
                End If
                ' The field is fetched by name here and fetched again below, so each value costs
                ' two lookups.
                If GetField(slsGetColumnName(i, 0)) = "" Then
                    fields(i - 1) = ""    'sets content to blank instead of null
                Else
                    ' Column numbers run from 1 to colcount, while the array is zero-based, hence
                    ' i - 1.
                    fields(i - 1) = GetField(slsGetColumnName(i, 0).ToString).ToString
                End If
            Next
            ' Rows.Add copies the array's values into a new row, so overwriting fields on the next
            ' pass leaves earlier rows unchanged.
            dt.Rows.Add(fields)
        End While

        Return dt
    End Function

End Class
