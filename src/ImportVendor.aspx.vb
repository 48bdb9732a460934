Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports POSMySQL


Partial Public Class Inventory_ImportVendor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Reads the first sheet of an uploaded Excel workbook into a DataTable over OLE DB and shows
    ''' its rows in a grid. It then turns each row into a MySQL insert statement for a member card
    ''' table. The statements are not run here: they are shown on the page and passed to a
    ''' log-writing utility.
    ''' </summary>
    Dim objDB As POSControl.CDBUtil = New POSControl.CDBUtil
    Dim objCnn As MySql.Data.MySqlClient.MySqlConnection = New MySql.Data.MySqlClient.MySqlConnection

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click

        Dim connString As String = ""
        If FileUpload1.HasFile Then
            Dim extension As String = System.IO.Path.GetExtension(FileUpload1.PostedFile.FileName).ToLower()
            ' Any other extension ends the handler silently, before anything is saved.
            If extension <> ".xls" AndAlso extension <> ".xlsx" Then Exit Sub
            ' A fresh GUID file name for each upload keeps uploads from overwriting each other in
            ' App_Data.
            Dim path As String = Server.MapPath("~/App_Data/" & Guid.NewGuid.ToString & extension)
            FileUpload1.SaveAs(path)
            'Connection String to Excel Workbook
            If extension = ".xls" Then    'Excel 97-03
                ' HDR=Yes makes the first sheet row the column names, so the sheet needs
                ' MemberCode and MemberGroupCode headers for the loop below.
                connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & path & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=2"""

            ElseIf extension = ".xlsx" Then  'Excel 07 and above
                connString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & path & ";Extended Properties=""Excel 12.0;HDR=Yes;IMEX=2"""
            End If
            Dim cnx As New OleDbConnection(connString)
            Dim cmd As New OleDbCommand
            cmd.CommandType = CommandType.Text
            cmd.Connection = cnx
            Dim adapter As New OleDbDataAdapter(cmd)
            Dim dt As New DataTable()
            cnx.Open()
            Try
                Dim Schema As DataTable = cnx.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                ' Only the first table the provider lists is read; if the schema has no rows this
                ' throws, and Finally still closes the connection.
                Dim sheetName As String = Schema.Rows(0)("Table_Name").ToString()
                cmd.CommandText = "SELECT * FROM [" & sheetName & "]"
                adapter.SelectCommand = cmd
                adapter.Fill(dt)
            Finally
                cnx.Close()
            End Try
            GridView1.DataSource = dt
            GridView1.DataBind()

            Dim sqlStr As New System.Text.StringBuilder
            Dim i As Integer = 0
            Dim memberGuid As String = ""
            Dim MemberID As Integer = 74050001
            For i = 0 To dt.Rows.Count - 1
                memberGuid = Guid.NewGuid.ToString
                ' The counter is raised before it is used, so the first row gets 74050002 and the
                ' second gets 74050003.
                MemberID += 1
                sqlStr.Append("insert into members_PonitoCard(MemberID,GUID,MemberCode,MemberGroupCode)")
                ' Sheet values are escaped before they are quoted, while the GUID and MemberID are
                ' generated here.
                sqlStr.Append("VALUES(" & MemberID & ",'" & memberGuid & "','" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(dt.Rows(i)("MemberCode").ToString()) & "','" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(dt.Rows(i)("MemberGroupCode").ToString()) & "');")
                sqlStr.Append(vbCrLf)

            Next

            ' InnerText shows the script as plain text rather than markup.
            myTable.InnerText = sqlStr.ToString

            CLRUtility.Utilitys.WriteErrorLogFile("C:\Users\appuser\Documents\Ixrimex\", "FormatImportMember_SysariaPonitoCard_02", sqlStr.ToString(), "FormatImportMember_SysariaPonitoCard_02")
        End If
    End Sub
End Class
