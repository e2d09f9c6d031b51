''' <summary>
''' Serves three pages from an HttpListener on a background thread and checks that GetHtml reads the
''' same text from each. One page declares gbk in its Content-Type header, one only in a meta tag,
''' and one declares nothing and is UTF-8.
''' </summary>
Public Class PageFetcherTests
    <Fact>
    Public Sub PagesAreReadInTheCharsetTheyDeclare()
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://127.0.0.1:18081/")
        listener.Start()
        Dim gbk = Text.Encoding.GetEncoding("gbk")
        ' path -> Content-Type header, body
        Dim pages As New Dictionary(Of String, Tuple(Of String, Byte()))From {
            {"/header", Tuple.Create("text/html; charset=gbk", gbk.GetBytes("<p>示例</p>"))},
            {"/meta", Tuple.Create("text/html", gbk.GetBytes("<meta charset=""gbk""><p>示例</p>"))},
            {"/none", Tuple.Create("text/html", Text.Encoding.UTF8.GetBytes("<p>示例</p>"))}}
        Dim server As New Threading.Thread(Sub()
                                                 ' One request per entry: the thread answers exactly
                                                 ' three requests and then ends.
                                                 For Each unused In pages
                                                     Dim c = listener.GetContext()
                                                     Dim page = pages(c.Request.Url.AbsolutePath)
                                                     c.Response.ContentType = page.Item1
                                                     c.Response.OutputStream.Write(page.Item2, 0, page.Item2.Length)
                                                     c.Response.Close()
                                                 Next
                                             End Sub) With {.IsBackground = True}
        server.Start()
        Dim reader As New zalsafen.PageFetcher
        For Each page In pages.Keys
            ' EndsWith is used because the meta page's decoded text begins with its meta tag.
            Assert.EndsWith("<p>示例</p>", reader.GetHtml("http://127.0.0.1:18081" & page))
        Next
        listener.Stop()
    End Sub
End Class
