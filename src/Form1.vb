' Downloads a serialized work from a site into a folder of static HTML pages. Button3 fetches the
' index page, and a background thread lists each chapter's title and link in ListView1. Button4
' then writes index.html on another thread and queues one thread-pool item per list row; each item
' saves that chapter's pictures and its own page. Workers report back through Me.Invoke, so
' ListView1, the buttons and the counters wzzs and wzzsa change only on the UI thread. Button5
' sets sfjs, which stops work items that have not yet begun.
Imports System.IO
Imports System.Threading
Public Class Form1
    ''' <summary>
    ''' One work item per chapter: itemstext is the title and itemsubtext the chapter address. jd is
    ''' the row index, which also names the page file and picks the row that chapterdone colours.
    ''' </summary>
    Public Class zdl
        Public itemstext As String = ""
        Public itemsubtext As String = ""
        Public jd As Integer = 0
        Public xcs As Integer = 0
    End Class
    ''' <summary>
    ''' These match lswtlistview1 and chapterdone, so worker threads can run those methods on the UI
    ''' thread through Me.Invoke.
    ''' </summary>
    Public Delegate Function lswt(biaoti As String, liink As String, zs As String) As String
    Public Delegate Sub xzwzwt(aa As zdl)
    Private zt As Integer = -1
    Private ts As String = ""
    Private dirpath As String = ""
    Private imagefilepath As String = ""
    Private htmlfilepaht As String = ""
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If TextBox2.Text.Trim = "" Then
            Exit Sub
        End If
        Button3.Enabled = False
        Button4.Enabled = False
        TextBox1.Enabled = False
        ' Empty text was ruled out above, so Length - 1 is a valid index here.
        If TextBox2.Text.Substring(TextBox2.Text.Length - 1) <> "/" Then
            TextBox2.Text &= "/"
        End If
        zwb = TextBox2.Text.Substring(0, TextBox2.Text.IndexOf(".com") + 4)
        Dim fetcher As New zalsafen.PageFetcher
        ' The index page is fetched here on the UI thread; only its parsing and listing run on
        ' threada.
        Dim htmlstring = fetcher.GetHtml(TextBox2.Text)
        ListView1.Items.Clear()
        threada = New Threading.Thread(AddressOf getwebpagelist)
        threada.Start(htmlstring)
    End Sub
    Private webpagertilet As String = ""
    Private webpageinteger As Integer = 0
    Private threada As System.Threading.Thread
    Public Sub getwebpagelist(htmlstring As String)
        Dim Htmlwz As New HtmlAgilityPack.HtmlDocument
        Htmlwz.DocumentNode.InnerHtml = htmlstring
        Dim mylswt As New lswt(AddressOf lswtlistview1)
        Dim sb(2) As String
        sb(0) = ("www|www")
        ' The "www|www" marker asks lswtlistview1 for zwb, which is read on the UI thread. sb(1)
        ' and sb(2) are still Nothing at this point.
        Dim zb As String = Me.Invoke(mylswt, sb)
        ' Links come from each dd of the first dl. A link missing its title or href adds no row,
        ' but it is still counted in the total sent below.
        Dim links = Htmlwz.DocumentNode.SelectNodes("//dl[1]/dd/a")
        If Not IsNothing(links) Then
            For Each tt In links
                If (Not IsNothing(tt)) AndAlso (Not IsNothing(tt.Attributes("title"))) AndAlso (Not IsNothing(tt.Attributes("href"))) Then
                    sb(0) = (tt.Attributes("title").Value)
                    sb(1) = (zb & tt.Attributes("href").Value)
                    Me.Invoke(mylswt, sb)
                End If
            Next
        End If
        ' The "总数" marker ends the listing and turns the controls back on. It is sent even when no
        ' links were found.
        sb(0) = "总数"
        sb(1) = ""
        sb(2) = If(IsNothing(links), "0", links.Count.ToString)
        Me.Invoke(mylswt, sb)
    End Sub
    Private zwb As String = ""
    ''' <summary>
    ''' The two marker titles return zwb and add no row. Any other title adds a row with the link as
    ''' its first subitem, which Button4 later reads as SubItems(1).
    ''' </summary>
    Public Function lswtlistview1(biaoti As String, liink As String, zs As String) As String
        If biaoti = "www|www" Then
            Return (zwb)
        End If
        If biaoti = "总数" Then
            Button3.Enabled = True
            Button4.Enabled = True
            TextBox1.Enabled = True
            Return zwb
        End If
        Dim listitem1 As New ListViewItem
        With listitem1
            .Text = biaoti
            .SubItems.Add(liink)
        End With
        ListView1.Items.Add(listitem1)
        ListView1.EnsureVisible(ListView1.Items.Count - 1)
        Application.DoEvents()
        Return ("")
    End Function
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If Not IsNothing(threada) Then
            ' threada is whichever was started last: the listing thread or the index-page thread.
            threada.Abort()
        End If
        sfjs = True
        ' With no download under way, threada was the list thread, whose end marker is sent here.
        If wzzsa = wzzs Then
            lswtlistview1("总数", "", "")
        End If
    End Sub
    Private wzzs As Integer = 0
    Private wzzsa As Integer = 0
    ''' <summary>
    ''' Runs on a thread-pool thread for one chapter. It always ends by handing the item to
    ''' chapterdone, even when the page has no pictures and no file is written.
    ''' </summary>
    Public Sub getwebpageimg(aa As zdl)
        Dim done As New xzwzwt(AddressOf chapterdone)
        ' sfjs is checked only here, so items that have already started still finish.
        ' One that has not is reported as Nothing, so that the run still ends.
        If sfjs = True Then
            Me.Invoke(done, New Object() {Nothing})
            Exit Sub
        End If
        Dim chapterpage As New HtmlAgilityPack.HtmlDocument
        Dim fetcher As New zalsafen.PageFetcher
        chapterpage.DocumentNode.InnerHtml = fetcher.GetHtml(aa.itemsubtext)
        Dim images = chapterpage.DocumentNode.SelectNodes("//img")
        If Not IsNothing(images) Then
            Dim html = My.Resources.htmle
            html = html.Replace("文章标题", htmltext(aa.itemstext))
            Dim htmla As String = ""
            For Each image In images
                ' Only pictures whose class is exactly "imagecontent" are kept.
                If (Not IsNothing(image)) AndAlso (Not IsNothing(image.Attributes("src"))) AndAlso (Not IsNothing(image.Attributes("class"))) AndAlso (image.Attributes("class").Value = "imagecontent") Then
                    ' The name joins minutes, seconds and ten-thousandths of a second with the row
                    ' index. For example, 05:12.3456 in chapter 7 gives "05123456_7.gif", and the
                    ' jd suffix keeps chapters that run at the same instant apart.
                    Dim imagename As String = Now.ToString("mmssffff_") & aa.jd.ToString & ".gif"
                    Try
                        ' Uses a 100000 ms timeout with overwrite on. Any failure is swallowed,
                        ' and success is judged only by whether the file exists.
                        My.Computer.Network.DownloadFile(New Uri(New Uri(aa.itemsubtext), image.Attributes("src").Value), imagefilepath & "\" & imagename, "", "", False, 100000, True, FileIO.UICancelOption.DoNothing)
                    Catch ex As Exception
                    End Try
                    ' A relative src is taken from the chapter's address. Three more tries at most; a
                    ' picture that can't be had is then left missing.
                    Dim tries As Integer = 0
                    Do Until File.Exists(imagefilepath & "\" & imagename) OrElse tries = 3
                        Application.DoEvents()
                        tries = tries + 1
                        Try
                            My.Computer.Network.DownloadFile(New Uri(New Uri(aa.itemsubtext), image.Attributes("src").Value), imagefilepath & "\" & imagename, "", "", False, 100000, True, FileIO.UICancelOption.DoNothing)
                        Catch ex As Exception
                        End Try
                    Loop
                    ' Pages live in page\, so pictures are reached through ../image/. The tag is
                    ' added even if every download attempt failed.
                    htmla = htmla & "<img src='../image/" & imagename & "'  />"
                End If
            Next
            html = html.Replace("图片内容", htmla)
            ' Chapter 0's previous link points to its own page; jd 5 gives 4.html.
            If aa.jd = 0 Then
                html = html.Replace("上一章1", aa.jd.ToString & ".html")
            Else
                html = html.Replace("上一章1", (aa.jd - 1).ToString & ".html")
            End If

            ' jd 5 links to 6.html.
            html = html.Replace("下一章1", (aa.jd + 1).ToString & ".html")
            ' Files are named by row index, matching the links scsy writes into index.html.
            File.WriteAllText(htmlfilepaht & "\" & aa.jd.ToString & ".html", html, System.Text.Encoding.UTF8)
        End If
        Me.Invoke(done, aa)
    End Sub
    Private sfjs As Boolean = False
    ''' <summary>
    ''' Runs on the UI thread through Invoke, so the counters need no locking.
    ''' </summary>
    Public Sub chapterdone(aa As zdl)
        ' Nothing is a chapter that 停止下载 kept from starting: it leaves the total.
        If IsNothing(aa) Then
            wzzs = wzzs - 1
        Else
            ListView1.Items(aa.jd).BackColor = Color.FromArgb(0, 178, 191)
            ListView1.EnsureVisible(aa.jd)
            wzzsa = wzzsa + 1
        End If
        Label3.Text = wzzsa.ToString & " / " & wzzs.ToString
        ' The run ends when completed items reach the total less the skipped ones. The message
        ' appears only if Button5 was not pressed.
        If wzzsa = wzzs Then
            Button3.Enabled = True
            Button4.Enabled = True
            TextBox1.Enabled = True
            If sfjs = False Then
                MsgBox("当前小说已经全部下载完成")
            End If
        End If
    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        ' Non-numeric text stays 0 and gets the range message.
        Dim threadcount As Integer = 0
        Integer.TryParse(TextBox1.Text, threadcount)
        ' Allows 1 to 50 threads.
        If threadcount < 1 Or threadcount > 50 Then
            MsgBox("请重新设置线程数,线程数限制为: 1 - 50 ")
            Exit Sub
        End If
        ' With no chapters, no work item would ever turn the buttons back on.
        If ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        dirpath = ""
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            dirpath = FolderBrowserDialog1.SelectedPath
        End If
        If dirpath.Trim = "" Then
            Exit Sub
        End If
        imagefilepath = dirpath & "\image"
        htmlfilepaht = dirpath & "\page"
        Directory.CreateDirectory(imagefilepath)
        Directory.CreateDirectory(htmlfilepaht)
        Directory.CreateDirectory(dirpath & "\js")
        ' Writes the script resource into js\, beside image\ and page\.
        File.WriteAllText(dirpath & "\js\js.js", My.Resources.键盘翻页JS, System.Text.Encoding.UTF8)
        sfjs = False
        Button3.Enabled = False
        Button4.Enabled = False
        TextBox1.Enabled = False
        ' A list, as chapter titles may repeat.
        Dim chapters As New List(Of KeyValuePair(Of String, String))
        For ai As Integer = 0 To ListView1.Items.Count - 1
            chapters.Add(New KeyValuePair(Of String, String)(ListView1.Items(ai).Text, ListView1.Items(ai).SubItems(1).Text))
        Next
        ' scsy builds index.html while the chapters download. It receives a list built here, so it
        ' never reads ListView1 off the UI thread.
        threada = New System.Threading.Thread(AddressOf scsy)
        threada.Start(chapters)
        ' Set before the work items are queued, so chapterdone always compares against the full count.
        wzzs = ListView1.Items.Count
        wzzsa = 0
        ' Sets the pool's worker limit to the chosen count, with 1024 completion-port threads.
        System.Threading.ThreadPool.SetMaxThreads(Convert.ToInt32(TextBox1.Text), 1024)
        For ai As Integer = 0 To ListView1.Items.Count - 1
            Dim ra1 As New zdl
            ra1.itemstext = ListView1.Items(ai).Text
            ra1.itemsubtext = ListView1.Items(ai).SubItems(1).Text
            ra1.jd = ai
            ra1.xcs = ai
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf getwebpageimg, ra1)
        Next
    End Sub
    ''' <summary>
    ''' Fills the 首页导航 template: 小说列表 gets one link per chapter, and 小说名称 gets the text of the first
    ''' h1 inside a div on the index page, which is fetched again here.
    ''' </summary>
    Public Sub scsy(wzlist As List(Of KeyValuePair(Of String, String)))
        Dim bb As String = My.Resources.首页导航
        Dim aa As String = ""
        Dim pagenumber As Integer = 0
        For Each webwzlinks As KeyValuePair(Of String, String) In wzlist
            ' pagenumber counts from 0 in list order, matching the jd file numbers.
            aa = aa & "<li><a href='page/" & pagenumber.ToString & ".html'>" & htmltext(webwzlinks.Key) & "</a></li>"
            pagenumber = pagenumber + 1
        Next
        bb = bb.Replace("小说列表", aa)
        Dim Htmlwz As New HtmlAgilityPack.HtmlDocument
        Dim fetcher As New zalsafen.PageFetcher
        ' TextBox2 is read through Invoke because this method runs on threada.
        Htmlwz.DocumentNode.InnerHtml = fetcher.GetHtml(Me.Invoke(New Func(Of String)(Function() TextBox2.Text)))
        Dim ddd = Htmlwz.DocumentNode.SelectSingleNode("//div/h1")
        ' With no such h1, the 小说名称 placeholder stays in the page.
        If Not IsNothing(ddd) Then
            bb = bb.Replace("小说名称", htmltext(ddd.InnerText))
        End If
        File.WriteAllText(dirpath & "\index.html", bb, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Every title and name put into the templates passes through here.
    ''' </summary>
    Private Shared Function htmltext(s As String) As String
        If IsNothing(s) Then Return ""
        ' Decoding first avoids double encoding: "&amp;" becomes "&" and then "&amp;" again.
        ' Nothing gives "".
        Return System.Net.WebUtility.HtmlEncode(HtmlAgilityPack.HtmlEntity.DeEntitize(s))
    End Function
    '皮肤设置为Win8.she.
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        skin.AttachEx("Win8.she", "")
    End Sub


    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Shell("explorer.exe http://blog.example/author")
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Shell("explorer.exe http://www.biquge.com/xiaoshuodaquan/")
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Shell("explorer.exe http://blog.example/author/help")
    End Sub
End Class
