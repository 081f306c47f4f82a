Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient

Module modDB
    ''' <summary>
    ''' Returns the rows under the table name "Table". The adapter opens a closed connection for the
    ''' fill and closes it again. Errors propagate.
    ''' </summary>
    Public Function FillDataSet(ByVal sql As String, ByVal Cnn As OdbcConnection) As DataSet
        Dim da As OdbcDataAdapter = New OdbcDataAdapter
        Dim ds As DataSet = New DataSet
        Dim Cm As OdbcCommand = New OdbcCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        da.SelectCommand = Cm
        da.Fill(ds, "Table")
        Cm.Dispose()
        da.Dispose()
        Return ds
    End Function

    Public Function FillDataSet(ByVal sql As String, ByVal Cnn As SqlConnection) As DataSet
        ' Unlike the ODBC overload, errors are suppressed here, so a failed query returns an empty
        ' or partly filled DataSet.
        On Error Resume Next
        Dim da As SqlDataAdapter = New SqlDataAdapter
        Dim ds As DataSet = New DataSet
        Dim Cm As SqlCommand = New SqlCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        da.SelectCommand = Cm
        da.Fill(ds, "Table")
        Cm.Dispose()
        da.Dispose()
        Return ds
    End Function

    ''' <summary>
    ''' Returns True when the statement ran, and passes the affected-row count back through
    ''' RowsEfficted. On any exception it returns False, and RowsEfficted keeps the caller's value.
    ''' Timeout is in seconds.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal sql As String, ByVal Cnn As SqlConnection, Optional ByVal Timeout As Integer = 30, Optional ByRef RowsEfficted As Long = 0) As Boolean
        Dim tmpResult As Boolean = False
        Dim Cm As SqlCommand = New SqlCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        Cm.CommandTimeout = Timeout
        Try
            RowsEfficted = Cm.ExecuteNonQuery()
            tmpResult = True
        Catch ex As Exception
            tmpResult = False
        End Try
        Cm.Dispose()
        Return tmpResult
    End Function

    ''' <summary>
    ''' Needs an open connection. Errors propagate because there is no handler.
    ''' </summary>
    Public Sub ExecuteNonQuery(ByVal sql As String, ByVal Cnn As OleDbConnection)
        Dim Cm As OleDbCommand = New OleDbCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        Cm.ExecuteNonQuery()
        Cm.Dispose()
    End Sub


    ''' <summary>
    ''' Returns the table filled as "Table". Failures throw.
    ''' </summary>
    Public Function FillTable(ByVal sql As String, ByVal Cnn As SqlConnection) As DataTable
        Dim da As SqlDataAdapter = New SqlDataAdapter
        Dim ds As DataSet = New DataSet
        Dim Cm As SqlCommand = New SqlCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        da.SelectCommand = Cm
        da.Fill(ds, "Table")
        Cm.Dispose()
        da.Dispose()
        Return ds.Tables(0)
    End Function

    Public Function FillTable(ByVal sql As String, ByVal Cnn As OleDbConnection) As DataTable
        Dim da As OleDbDataAdapter = New OleDbDataAdapter
        Dim ds As DataSet = New DataSet
        Dim Cm As OleDbCommand = New OleDbCommand
        Cm.Connection = Cnn
        Cm.CommandText = sql
        da.SelectCommand = Cm
        da.Fill(ds, "Table")
        Cm.Dispose()
        da.Dispose()
        Return ds.Tables(0)
    End Function

    Public Function Get_IDENTITY(ByVal Cnn As OleDbConnection) As Integer
        Dim number As Long = 0
        Dim dt As DataTable = FillTable("SELECT @@IDENTITY", Cnn)
        If dt.Rows.Count > 0 Then
            ' Int drops any fraction, and the Long is narrowed to Integer on return.
            number = Int(dt.Rows(0).Item(0))
        End If
        Return number
    End Function

    Public Function Get_IDENTITY(ByVal Cnn As SqlConnection) As Integer
        Dim number As Long = 0
        Dim dt As DataTable = FillTable("SELECT @@IDENTITY", Cnn)
        If dt.Rows.Count > 0 Then
            number = Int(dt.Rows(0).Item(0))
        End If
        Return number
    End Function

End Module
