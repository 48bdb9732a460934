Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' Starts the page with start.sh and stops both servers when done.
Public Class Server
    Implements IDisposable
    ''' <summary>
    ''' Four levels up from the test binaries' folder; start.sh, tests and src/App_Data are all
    ''' found from here.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' This initializer runs before the constructor, so start.sh is already launched when the
    ''' polling loop begins.
    ''' </summary>
    Private ReadOnly Start As Process = Process.Start("sh", Path.Combine(Root, "start.sh"))

    Public Sub New()
        ' Polls about once a second, up to 120 times; any exception counts as not ready, and if
        ' all attempts fail the constructor returns anyway.
        For i = 1 To 120
            Try
                Post(Nothing)
                Return
            Catch
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

    ' Posts the form as a browser does, with btnUpload and the named workbook, if any.
    Public Shared Function Post(ByVal workbook As String) As String
        Using client As New HttpClient()
            Dim url = "http://127.0.0.1:8080/ImportVendor.aspx"
            Dim page = client.GetStringAsync(url).Result
            Dim form As New MultipartFormDataContent()
            For Each field In {"__VIEWSTATE", "__EVENTVALIDATION"}
                ' Copies the hidden postback fields from the GET response; when a field is absent
                ' the match is empty and an empty value is sent.
                form.Add(New StringContent(Regex.Match(page, "id=""" & field & """ value=""([^""]*)""").Groups(1).Value), field)
            Next
            form.Add(New StringContent("Upload"), "btnUpload")
            ' Sends the file from the tests folder as part FileUpload1, with its own name as the
            ' file name.
            If workbook IsNot Nothing Then form.Add(New ByteArrayContent(File.ReadAllBytes(Path.Combine(Root, "tests", workbook))), "FileUpload1", workbook)
            Dim response = client.PostAsync(url, form).Result
            ' Throws on a non-success status, so the startup loop also treats server errors as not
            ' ready.
            response.EnsureSuccessStatusCode()
            Return response.Content.ReadAsStringAsync().Result
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, which also stops the servers that start.sh
        ' launched.
        Start.Kill(True)
    End Sub
End Class

''' <summary>
''' xUnit creates one Server for all tests in this class and disposes it after the last one.
''' </summary>
Public Class ImportVendorTests
    Implements IClassFixture(Of Server)

    <Theory>
    <InlineData(Nothing)>
    <InlineData("Tests.vbproj")>
    Public Sub UploadWithNoWorkbookShowsTheEmptyForm(ByVal upload As String)
        ' The Tests.vbproj case uploads a file that is not a workbook; the page must still show
        ' the empty form, and no .vbproj may be saved.
        Dim page = Server.Post(upload)
        Assert.Contains("<input type=""file"" name=""FileUpload1""", page)
        Assert.Contains("<pre id=""myTable""></pre>", page)
        Assert.DoesNotContain("id=""GridView1""", page)
        Assert.Empty(Directory.GetFiles(Path.Combine(Server.Root, "src/App_Data"), "*.vbproj"))
    End Sub

    <Theory>
    <InlineData("members.xlsx")>
    <InlineData("members.XLS")>
    Public Sub UploadShowsTheRowsAndLogsTheirInserts(ByVal workbook As String)
        Dim page = Server.Post(workbook)
        Assert.Contains("<td>O&#39;Brien</td><td>G2</td>", page)
        Dim inserts = WebUtility.HtmlDecode(Regex.Match(page, "<pre id=""myTable"">([^<]*)</pre>").Groups(1).Value)
        ' Removes the insert prefix and each quoted 36-character GUID with its comma, leaving rows
        ' such as (74050002,'M001','G1'); with IDs counting up by one.
        Dim values = Regex.Replace(inserts, "insert into members_PonitoCard\(MemberID,GUID,MemberCode,MemberGroupCode\)VALUES|'[-0-9a-f]{36}',", "")
        Assert.Equal("(74050002,'M001','G1');" & vbCrLf & "(74050003,'O\'Brien','G2');" & vbCrLf & "(74050004,'M003','G1');" & vbCrLf, values)
        Dim log = Path.Combine(Server.Root, "C:\Users\appuser\Documents\Ixrimex\", "FormatImportMember_SysariaPonitoCard_02.txt")
        ' The decoded insert text shown on the page must also appear in the log file.
        Assert.Contains(inserts, File.ReadAllText(log))
    End Sub
End Class
