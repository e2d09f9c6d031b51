Namespace zalsafen
    ''' <summary>
    ''' Fetches web pages for the list, the index and the chapters.
    ''' </summary>
    Public Class PageFetcher
        ''' <summary>
        ''' Downloads the page at url and decodes it with the charset that it declares: the
        ''' Content-Type header's, else its meta tag's, else UTF-8. A page that can't be had gives "".
        ''' </summary>
        Public Function GetHtml(url As String) As String
            Try
                Using wc As New System.Net.WebClient
                    Dim data = wc.DownloadData(url)
                    Dim cs = Regex.Match(If(wc.ResponseHeaders("Content-Type"), ""), "charset=[""']?([\w-]+)", RegexOptions.IgnoreCase)
                    If Not cs.Success Then
                        cs = Regex.Match(Encoding.ASCII.GetString(data), "<meta[^>]*charset=[""']?([\w-]+)", RegexOptions.IgnoreCase)
                    End If
                    Return Encoding.GetEncoding(If(cs.Success, cs.Groups(1).Value, "utf-8")).GetString(data)
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class
End Namespace
