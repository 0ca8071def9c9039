' Holds one table's period settings and moves them to and from the shared input store: Load_Period
' reads them from the current input row, and Save_Period queues them for writing under keys built
' from the table name. Load_Period sets Table from its t argument, and Save_Period uses that same
' Table to build matching keys, so a load must come before a save.
Option Explicit On

Class CLS_Period
    Private ID As Long = 0
    Private _FormColumn As Integer = 0
    Private _Table As String = ""
    Private _PeriodText As String = ""
    Private _PeriodValue As String = ""
    Private _PeriodVisible As Boolean = False
    Private _List_Visible As Boolean = True

    ''' <summary>
    ''' f names the field holding the form column, read with id 0; t becomes Table and prefixes the
    ''' four period keys, e.g. t = "orders" reads "orders-prdtxt", "orders-prdval", "orders-prdvis"
    ''' and "orders-prdlis".
    ''' </summary>
    Public Sub Load_Period(f As String, t As String)
        FormColumn = CInt(InputGet(f, 2, False, 0))
        Table = t
        Static inpID As Integer = -1
        PeriodText = InputGet(t & "-prdtxt", 2, False, inpID)
        PeriodValue = InputGet(t & "-prdval", 2, False, inpID)
        ' Only the exact text "1" gives True; "0", an empty string or any other value gives False,
        ' matching the "1"/"0" that Save_Period writes.
        PeriodVisible = If(InputGet(t & "-prdvis", 2, False, inpID) = "1", True, False)
        List_Visible = If(InputGet(t & "-prdlis", 2, False, inpID) = "1", True, False)
        inpID = -1
    End Sub
    ''' <summary>
    ''' Writes the text, the value and both flags as "1"/"0"; FormColumn is not written here, since
    ''' Load_Period reads it from the separate field named by f.
    ''' </summary>
    Sub Save_Period()
        Static inpID As Integer = -1
        InputAdd(PeriodText, Table & "-prdtxt", 2, False)
        InputAdd(PeriodValue, Table & "-prdval", 2, False)
        If PeriodVisible = True Then
            InputAdd("1", Table & "-prdvis", 2, False)
        Else
            InputAdd("0", Table & "-prdvis", 2, False)
        End If
        If List_Visible = True Then
            InputAdd("1", Table & "-prdlis", 2, False)
        Else
            InputAdd("0", Table & "-prdlis", 2, False)
        End If
        inpID = -1
    End Sub
    Public Property FormColumn() As Integer
        Get
            Return _FormColumn
        End Get
        Set(ByVal Value As Integer)
            _FormColumn = Value
        End Set
    End Property
    Public Property Table() As String
        Get
            Return _Table
        End Get
        Set(ByVal Value As String)
            _Table = Value
        End Set
    End Property
    Public Property PeriodText() As String
        Get
            Return _PeriodText
        End Get
        Set(ByVal Value As String)
            _PeriodText = Value
        End Set
    End Property
    Public Property PeriodValue() As String
        Get
            Return _PeriodValue
        End Get
        Set(ByVal Value As String)
            _PeriodValue = Value
        End Set
    End Property
    Public Property PeriodVisible() As Boolean
        Get
            Return _PeriodVisible
        End Get
        Set(ByVal Value As Boolean)
            _PeriodVisible = Value
        End Set
    End Property
    Public Property List_Visible() As Boolean
        Get
            Return _List_Visible
        End Get
        Set(ByVal Value As Boolean)
            _List_Visible = Value
        End Set
    End Property

End Class
