' Answers HTTP requests one at a time: Start opens the listener and a background thread that
' passes each request to answer, which picks a file by path and query and replies 200, or 404 with
' "not found" when nothing matched. An error in one request is dropped and the loop runs until
' Stop closes the listener. Main sleeps forever because a background thread cannot keep the
' process alive.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' Stand-in for the quote and update web sites, on 127.0.0.1. Every answer is read from the data
''' folder on each request, so an edited file shows at the next request:
''' /quote?code=X      a quote page from quotes.txt (code;price;variation per line), with no price
'''                    for an unknown code;
''' /update            version.txt; ?message message.txt; ?msg messages.txt (text|font|color...);
'''                    ?syndications syndications.xml, where {host} becomes this server's address.
''' Started as: mono quoteServer.exe [port] [data folder].
''' </summary>
Public Class QuoteServer

    Private mobj_listener As New HttpListener
    Private mstr_folder As String

    Public Sub New(ByVal aint_port As Integer, ByVal astr_folder As String)
        mstr_folder = astr_folder
        mobj_listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", aint_port))
    End Sub

    Public Sub Start()
        mobj_listener.Start()
        Dim lobj_thread As New Thread(AddressOf listen)
        lobj_thread.IsBackground = True
        lobj_thread.Start()
    End Sub

    Public Sub [Stop]()
        mobj_listener.Close()
    End Sub

    Private Sub listen()
        While mobj_listener.IsListening
            Try
                answer(mobj_listener.GetContext())
            Catch
            End Try
        End While
    End Sub

    Private Function readData(ByVal astr_file As String) As String
        Return File.ReadAllText(Path.Combine(mstr_folder, astr_file))
    End Function

    Private Sub answer(ByVal aobj_context As HttpListenerContext)
        Dim lstr_body As String = Nothing
        Dim lstr_query As String = aobj_context.Request.Url.Query
        Select Case aobj_context.Request.Url.AbsolutePath
            Case "/quote"
                lstr_body = quotePage(aobj_context.Request.QueryString("code"))
            Case "/update"
                If lstr_query.Length = 0 Then
                    lstr_body = readData("version.txt").Trim()
                ElseIf lstr_query = "?message" Then
                    lstr_body = readData("message.txt").Trim()
                ElseIf lstr_query.StartsWith("?msg") Then
                    lstr_body = readData("messages.txt").Trim()
                ElseIf lstr_query = "?syndications" Then
                    lstr_body = readData("syndications.xml").Replace("{host}", aobj_context.Request.Url.Authority)
                End If
        End Select
        Dim larr_bytes() As Byte = Encoding.UTF8.GetBytes(If(lstr_body, "not found"))
        aobj_context.Response.StatusCode = If(lstr_body Is Nothing, 404, 200)
        aobj_context.Response.ContentType = "text/html; charset=utf-8"
        aobj_context.Response.OutputStream.Write(larr_bytes, 0, larr_bytes.Length)
        aobj_context.Response.Close()
    End Sub

    Private Function quotePage(ByVal astr_code As String) As String
        Dim lobj_page As New StringBuilder("<html><body><h1>" & WebUtility.HtmlEncode(astr_code) & "</h1>")
        For Each lstr_line As String In readData("quotes.txt").Split(ControlChars.Lf)
            Dim larr_fields() As String = lstr_line.Trim().Split(";"c)
            If larr_fields.Length >= 3 AndAlso larr_fields(0) = astr_code Then
                lobj_page.AppendFormat("<span class=""price"">{0}</span> <span class=""variation"">{1}</span>", larr_fields(1), larr_fields(2))
            End If
        Next
        Return lobj_page.Append("</body></html>").ToString()
    End Function

    Public Shared Sub Main(ByVal args() As String)
        Dim lint_port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 18642)
        Dim lstr_folder As String = If(args.Length > 1, args(1), "site")
        Dim lobj_server As New QuoteServer(lint_port, lstr_folder)
        lobj_server.Start()
        Console.WriteLine("Quote and update stand-in on http://127.0.0.1:{0}/ from {1}", lint_port, Path.GetFullPath(lstr_folder))
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Class
