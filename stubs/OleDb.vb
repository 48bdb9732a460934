' Stand-in for the Windows-only Jet/ACE OLE DB Excel providers: reads the workbook with ExcelDataReader.
Namespace System.Data.OleDb
    Public Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = Guid.NewGuid()
    End Class

    Public Class OleDbConnection
        Private ReadOnly ConnectionString As String
        Friend ReadOnly Sheets As New DataSet()

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Dim builder As New Common.DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            Using stream = IO.File.OpenRead(CStr(builder("Data Source"))), reader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                Do
                    Dim sheet = Sheets.Tables.Add(reader.Name & "$")
                    Do While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        For c = 0 To reader.FieldCount - 1
                            values(c) = reader.GetValue(c)
                        Next
                        If sheet.Columns.Count = 0 Then
                            For Each name In values
                                sheet.Columns.Add(Convert.ToString(name))
                            Next
                        Else
                            sheet.Rows.Add(values)
                        End If
                    Loop
                Loop While reader.NextResult()
            End Using
        End Sub

        ''' <summary>
        ''' This stub's Close does nothing, unlike OleDb, where Close closes the open connection.
        ''' </summary>
        Public Sub Close()
        End Sub

        ''' <summary>
        ''' The stub ignores both arguments and returns only a TABLE_NAME column, unlike OleDb,
        ''' which filters by restrictions and returns more columns.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim tables As New DataTable()
            tables.Columns.Add("TABLE_NAME")
            For Each sheet As DataTable In Sheets.Tables
                tables.Rows.Add(sheet.TableName)
            Next
            Return tables
        End Function
    End Class

    Public Class OleDbCommand
        Public CommandType As CommandType
        Public Connection As OleDbConnection
        Public CommandText As String
    End Class

    Public Class OleDbDataAdapter
        Public SelectCommand As OleDbCommand

        Public Sub New(ByVal command As OleDbCommand)
            SelectCommand = command
        End Sub

        Public Function Fill(ByVal table As DataTable) As Integer
            Dim name = SelectCommand.CommandText.Split("["c, "]"c)(1)
            table.Load(SelectCommand.Connection.Sheets.Tables(name).CreateDataReader())
            Return table.Rows.Count
        End Function
    End Class
End Namespace
