' Shared helpers run SQL Server commands and queries against the connection string read from the
' "sqlconnect" app setting. Each function opens its own connection and builds the SQL text by
' joining the caller's column, table and where fragments. It runs the statement and closes the
' connection. Any exception is shown in a message box and turned into a fallback result (Nothing,
' False, 0 or an empty string), so callers cannot tell a failure from a real empty answer.
' GetSchema builds an empty typed DataSet that UpdateTable can later write back. IsNull tests the
' DBNull results the scalar lookups can return.
Option Compare Text
Option Strict On
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Configuration

Namespace Evolution
Module modCompatibility
    ''' <summary>
    ''' Read once when the module is first used, and shared by every function here.
    ''' </summary>
    Public ConnStr As String = ConfigurationSettings.AppSettings("sqlconnect")
    Public Function GetDataSet(ByVal Sql As String, ByVal table As String) As DataSet
        Try
            ' `Or` evaluates both sides; either one empty returns Nothing without touching the
            ' database.
            If Sql = String.Empty Or table = String.Empty Then Return Nothing
            Dim myDS As New DataSet
            Dim cn As New SqlConnection(ConnStr)
            Dim da As New SqlDataAdapter(Sql, cn)
            cn.Open()
            ' Fill without a table name puts the rows in a table called "Table", so the table
            ' argument is only used by the empty check above.
            da.Fill(myDS)
            cn.Close()
            Return myDS
        Catch ex As Exception
            MsgBox("Error in GetDataSet - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return Nothing
        End Try
    End Function
    Public Function ExecuteNonQuery(ByVal Sql As String) As Boolean
        Try

            Dim cn As SqlConnection = New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand()
            With cmd
                .Connection = cn
                .Connection.Open()
                .CommandText = Sql
                .ExecuteNonQuery()
            End With
            cn.Close()
            cmd.Dispose()
            ' True means only that no exception was raised; the affected-row count is discarded.
            Return True

        Catch ex As Exception
            MsgBox("Error in ExecuteNonQuery - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return False
        End Try
    End Function
    Public Function GetSchema(ByVal table As String) As DataSet
        Try
            Dim myDS As New DataSet
            Dim Cn As New SqlConnection(ConnStr)
            Dim da As SqlDataAdapter
            Cn.Open()
            ' The always-false "1=0" condition returns no rows, so only column metadata comes
            ' back.
            da = New SqlDataAdapter("select * from " & table & " where 1=0", Cn)
            ' SchemaType.Source keeps the server's column types and keys and names the DataTable
            ' after the table argument, which is the name UpdateTable later reads.
            da.FillSchema(myDS, SchemaType.Source, table)
            Cn.Close()
            Return myDS
        Catch ex As Exception
            MsgBox("Error in GetSchema - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return Nothing
        End Try
    End Function
    Public Function UpdateTable(ByVal CreateNew As Boolean, ByVal myDS As DataSet) As String
        Try
            Dim Cn As New SqlConnection(ConnStr)
            Dim da As SqlDataAdapter
            Dim cb As SqlCommandBuilder
            Cn.Open()
            ' The table name comes from the DataSet's first table, so a DataSet from GetSchema can
            ' be passed straight in.
            da = New SqlDataAdapter("select * from " & myDS.Tables(0).TableName, Cn)
            cb = New SqlCommandBuilder(da)
            ' Only one command is generated, so a call must hold only added rows (CreateNew True)
            ' or only modified rows; a row needing the other command makes Update throw, which
            ' lands in the Catch.
            If CreateNew Then
                da.InsertCommand = cb.GetInsertCommand()
            Else
                da.UpdateCommand = cb.GetUpdateCommand()
            End If
            da.Update(myDS.Tables(myDS.Tables(0).TableName))
            ' Reached only when Update succeeded, so rows are marked unchanged only after they
            ' were written.
            myDS.AcceptChanges()
            Cn.Close()
        Catch ex As Exception
            MsgBox("Error in UpdateTable - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return String.Empty
        End Try
    End Function

    Friend Function Dcount(ByVal col As String, ByVal tab As String, ByVal where As String) As Integer
        Try
            ' An empty filter becomes a condition that is always true. For example, Dcount("",
            ' "T", "") runs "select count(*) from T where 1 = 1".
            If where = String.Empty Then where = "1 = 1"
            If tab = String.Empty Then Return 0
            If col = String.Empty Then col = "*"
            Dim cn As New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand("select count(" & col & ") from " & tab & " where " & where, cn)
            Dim i As Integer
            cn.Open()
            ' COUNT never yields null, so CInt always gets a number here.
            i = CInt(cmd.ExecuteScalar)
            cn.Close()
            cmd.Dispose()
            Return i
        Catch ex As Exception
            MsgBox("Error in Dcount - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return 0
        End Try
    End Function
    Friend Function Dexists(ByVal tab As String, ByVal where As String) As Boolean
        Try
            ' Unlike Dcount, an empty where clause is not defaulted and gives False.
            If tab = String.Empty Or where = String.Empty Then Return False
            Dim cn As New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand("select * from " & tab & " where " & where, cn)
            Dim rdr As SqlDataReader
            cn.Open()
            rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Closing the reader also closes its connection.
            If rdr.Read() Then
                rdr.Close()
                Return True
            Else
                rdr.Close()
                Return False
            End If
        Catch ex As Exception
            MsgBox("Error in Dexists - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return False
        End Try
    End Function
    Friend Function Dlookup(ByVal col As String, ByVal tab As String, ByVal where As String) As Object
        Try
            Dim cn As New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand("select " & col & " from " & tab & " where " & where, cn)
            Dim i As Object
            cn.Open()
            ' ExecuteScalar gives the first column of the first row, Nothing when no row matches,
            ' or DBNull when that value is null.
            i = cmd.ExecuteScalar
            cn.Close()
            cmd.Dispose()
            Return i
        Catch ex As Exception
            MsgBox("Error in Dlookup - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return Nothing
        End Try
    End Function
    Friend Function Dmax(ByVal col As String, ByVal tab As String, ByVal where As String) As Object
        Try
            If where = String.Empty Then where = "1 = 1"
            ' Bad input, like an error, returns an empty string boxed as Object. A query with no
            ' matching rows returns DBNull.
            If tab = String.Empty Or col = String.Empty Then Return String.Empty
            Dim cn As New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand("select max(" & col & ") from " & tab & " where " & where, cn)
            Dim i As Object
            cn.Open()
            i = cmd.ExecuteScalar
            cn.Close()
            cmd.Dispose()
            Return i
        Catch ex As Exception
            MsgBox("Error in Dmax - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return ""
        End Try
    End Function
    Public Function Dmin(ByVal col As String, ByVal tab As String, ByVal where As String) As String
        Try
            If where = String.Empty Then where = "1 = 1"
            If tab = String.Empty Or col = String.Empty Then Return String.Empty
            Dim cn As New SqlConnection(ConnStr)
            Dim cmd As SqlCommand = New SqlCommand("select min(" & col & ") from " & tab & " where " & where, cn)
            Dim i As String
            cn.Open()
            ' No matching rows or only nulls give String.Empty.
            i = Convert.ToString(cmd.ExecuteScalar)
            cn.Close()
            cmd.Dispose()
            Return i
        Catch ex As Exception
            MsgBox("Error in Dmin - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            Return ""
        End Try
    End Function
    Friend Function Dsum(ByVal col As String, ByVal tab As String, ByVal where As String) As Object
        Try
            Dim cn As New SqlConnection(ConnStr)
            ' Unlike Dcount and Dmax, col and tab are not checked, so an empty one produces
            ' invalid SQL that is caught below.
            If where = String.Empty Then where = "1=1"
            Dim cmd As SqlCommand = New SqlCommand("select sum(" & col & ") from " & tab & " where " & where, cn)
            Dim i As Object
            cn.Open()
            i = cmd.ExecuteScalar
            cn.Close()
            cmd.Dispose()
            Return i
        Catch ex As Exception
            MsgBox("Error in Dsum - " & ex.Message, MsgBoxStyle.Critical, "Application Error")
            ' On error the result is a boxed Integer 0, but a sum over no matching rows returns
            ' DBNull, not 0.
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' True only for DBNull.Value; Nothing gives False. Use this on the Object results of Dlookup,
    ''' Dmax and Dsum.
    ''' </summary>
    Friend Function IsNull(ByVal expression As Object) As Boolean
        If expression Is DBNull.Value Then Return True
        Return False
    End Function

End Module
End Namespace
