Imports System.Data.SqlClient

''' <summary>
''' The column schema of one SQL Server table, read with Open(connection, "db.dbo.table"). DataType
''' is the full name of the column's .NET type, such as "System.Int32" or "System.Byte[]".
''' </summary>
Public Class clsSchemaTable
    Public Class clsSchemaField
        Public ColumnName As String
        Public ColumnSize As Integer
        Public DataType As String
    End Class

    Private Fields As New List(Of clsSchemaField)

    Public Sub Open(ByVal Cnn As SqlConnection, ByVal Table As String)
        Fields.Clear()
        Using Cmd As New SqlCommand("SELECT * FROM " & Table, Cnn)
            Using Reader As SqlDataReader = Cmd.ExecuteReader(CommandBehavior.SchemaOnly)
                For Each Row As DataRow In Reader.GetSchemaTable().Rows
                    Fields.Add(New clsSchemaField With {.ColumnName = Row("ColumnName"), .ColumnSize = Row("ColumnSize"), .DataType = CType(Row("DataType"), Type).FullName})
                Next
            End Using
        End Using
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Fields.Count
        End Get
    End Property

    Public Function GetField(ByVal Index As Integer) As clsSchemaField
        Return Fields(Index)
    End Function
End Class
