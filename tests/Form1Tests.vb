''' <summary>
''' Drives Form1 through its buttons and checks what it leaves in its controls and on disk, against
''' a local HTTP server that the shared constructor starts once and installs as the default web
''' proxy. Each test opens a form, presses buttons and uses WaitFor to pump messages until
''' background work re-enables the buttons. Answer runs a timer that clicks through every modal
''' window the form raises and records each window's type in order. Downloads therefore end without
''' a person, and tests can check which dialogs appeared.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Resolved four levels up from the build output folder, so it depends on the tests running
    ''' from their usual output path.
    ''' </summary>
    Shared ReadOnly stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))
    ''' <summary>
    ''' Chapter links in the tests are built from this as novel &amp; "/n.html".
    ''' </summary>
    Const novel As String = "http://www.biquge.com/0_179"

    ''' <summary>
    ''' Runs once before the class is first used, so the server thread, proxy and PATH are set up a
    ''' single time for all tests.
    ''' </summary>
    Shared Sub New()
        ' The stand-in site answers as the proxy for www.biquge.com, as in README's start command.
        Dim site As New Threading.Thread(Sub() Global.site.Site.Main({"18080", Path.Combine(stubs, "novel")})) With {.IsBackground = True}
        site.Start()
        ' WebClient downloads use DefaultWebProxy, so the form's fetches reach the local server.
        ' The True sends local addresses direct instead.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:18080", True)
        ' Prepends the stubs folder with a ":" separator, so a program started by name is looked
        ' up there first. The link test expects such a program to write each opened address to the
        ' file named by EXPLORER_LOG.
        Environment.SetEnvironmentVariable("PATH", stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    ''' <summary>Pumps the main window's messages until done holds or time runs out.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > deadline
            ' The test holds the UI thread, so without this the form's timers and posted messages
            ' would never run while it waits.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' Checked once more after the loop, so a condition met right at the deadline still counts.
        ' A timeout returns False for the caller to assert.
        Return done()
    End Function

    ''' <summary>Answers each modal window over main (folder dialog, message box) with its default button, or cancels the folder dialog.</summary>
    Private Shared Function Answer(main As Form, Optional cancelFolder As Boolean = False) As List(Of String)
        ' Remembers windows already clicked, so one still open on a later tick is neither clicked
        ' again nor recorded twice.
        Dim answered As New List(Of Form)
        Dim names As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each w As Form In Application.OpenForms
                                   If w IsNot main AndAlso w.AcceptButton IsNot Nothing AndAlso Not answered.Contains(w) Then
                                       answered.Add(w)
                                       names.Add(w.GetType().Name)
                                       ' Only a window that has a cancel button gets it when
                                       ' cancelFolder is set. A message box without one is still
                                       ' accepted.
                                       Dim button = If(cancelFolder AndAlso w.CancelButton IsNot Nothing, w.CancelButton, w.AcceptButton)
                                       button.PerformClick()
                                       ' One window per tick, and enumeration stops before the
                                       ' click's closing of a window can change OpenForms.
                                       Exit For
                                   End If
                               Next
                           End Sub
        ' Disposing on close stops the timer from outliving the test's form.
        AddHandler main.FormClosed, Sub() t.Dispose()
        t.Start()
        ' Returned live: names fills in as ticks run, so callers wait on its Count.
        Return names
    End Function

    Private Shared Function Open() As Form1
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Private Shared Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Lists each link as a chapter 第一章 and starts the download into a new folder, answering its windows.</summary>
    Private Shared Function StartDownload(f As Form1, ByRef answered As List(Of String), ParamArray links As String()) As String
        For Each link In links
            f.ListView1.Items.Add(New ListViewItem({"第一章", link}))
        Next
        Dim dir = NewFolder()
        f.FolderBrowserDialog1.SelectedPath = dir
        ' Started before the click because PerformClick sits in the folder dialog's modal loop.
        ' The timer ticks inside that loop and accepts the dialog, picking the new empty folder
        ' set above.
        answered = Answer(f)
        f.Button4.PerformClick()
        Return dir
    End Function

    <Fact>
    Public Sub ProgramOpensTheMainWindow()
        Dim seen As Form = Nothing
        ' Closing the first visible form ends Application.Run below, which otherwise blocks for
        ' the program's whole life.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               seen = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(w) w.Visible)
                               If seen IsNot Nothing Then t.Stop() : seen.Close()
                           End Sub
        t.Start()
        Global.weba.My.MyProject.Application.Run({})
        Dim main = Assert.IsType(Of Form1)(seen)
        Assert.Equal("http://www.biquge.com/0_179/", main.TextBox2.Text)
        Assert.Equal("10", main.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub LinksOpenTheirAddressesInTheBrowser()
        Dim log = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("EXPLORER_LOG", log)
        Dim f = Open()
        Dim clicks As New List(Of Action) From {
            Sub() f.Button2.PerformClick(),
            Sub() Click(f.LinkLabel1),
            Sub() Click(f.LinkLabel2)}
        For i = 0 To clicks.Count - 1
            ' Copied per iteration so each lambda waits for its own line count: one line after the
            ' first click, two after the second, three after the third.
            Dim lines = i + 1
            clicks(i)()
            Assert.True(WaitFor(Function() File.ReadAllLines(log).Length = lines))
        Next
        Assert.Equal({"http://www.biquge.com/xiaoshuodaquan/", "http://blog.example/author", "http://blog.example/author/help"}, File.ReadAllLines(log))
        f.Close()
    End Sub

    Private Shared Sub Click(link As LinkLabel)
        ' LinkLabel has no PerformClick, so its protected OnLinkClicked is invoked with the first
        ' link, raising LinkClicked as a mouse click would.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    Private Shared Function FetchList(address As String) As Form1
        Dim f = Open()
        f.TextBox2.Text = address
        f.Button3.PerformClick()
        ' Button3 stays disabled while the list is being fetched, so its return to Enabled marks
        ' the end of the fetch.
        Assert.True(WaitFor(Function() f.Button3.Enabled))
        Assert.True(f.Button4.Enabled AndAlso f.TextBox1.Enabled)
        Return f
    End Function

    <Fact>
    Public Sub ListFetchShowsEachChapterWithItsFullLink()
        Dim f = FetchList(novel)
        Dim rows = f.ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.Text & "|" & r.SubItems(1).Text)
        Assert.Equal({"第一章 出门|" & novel & "/1.html", "第二章 远行|" & novel & "/2.html", "第三章 归来|" & novel & "/3.html"}, rows)
        f.Close()
    End Sub

    <Fact>
    Public Sub ListFetchOfAPageWithoutChaptersOrOfAnEmptyAddressLeavesTheListEmpty()
        For Each address In {"http://www.biquge.com/0_999", ""}
            Dim f = FetchList(address)
            Assert.Empty(f.ListView1.Items)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub DownloadPacksTheBook()
        Dim f = FetchList(novel)
        Dim answered As List(Of String) = Nothing
        Dim dir = StartDownload(f, answered)
        ' Waits for the fetch buttons and for both windows: the folder dialog and the closing
        ' message box.
        Assert.True(WaitFor(Function() f.Button3.Enabled AndAlso answered.Count = 2))
        Assert.Equal({"DialogForm", "MessageBoxForm"}, answered)
        Assert.Equal("3 / 3", f.Label3.Text)
        Assert.True(f.Button4.Enabled AndAlso f.TextBox1.Enabled)
        Dim index = Net.WebUtility.HtmlDecode(File.ReadAllText(Path.Combine(dir, "index.html")))
        Assert.Contains("<h1>示例小说</h1>", index)
        ' Page files are numbered from 0 in list order, so the third chapter links to page/2.html.
        Assert.Contains("<li><a href='page/2.html'>第三章 归来</a></li>", index)
        Assert.Equal(Global.weba.My.Resources.键盘翻页JS, File.ReadAllText(Path.Combine(dir, "js", "js.js")))
        Dim pictures = 0
        For Each chapter In {0, 1, 2}
            Dim page = File.ReadAllText(Path.Combine(dir, "page", chapter & ".html"))
            ' Chapter 0's previous link points at 0.html itself, and chapter 2's next link points
            ' at 3.html, which is never written.
            Assert.Contains("href=""" & Math.Max(chapter - 1, 0) & ".html""", page)
            Assert.Contains("href=""" & (chapter + 1) & ".html""", page)
            For Each src As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(page, "src='\.\./image/([^']+)'")
                Assert.True(File.Exists(Path.Combine(dir, "image", src.Groups(1).Value)))
                pictures += 1
            Next
        Next
        ' Neither chapter 1's <img> without a class nor chapter 3's of another class is saved.
        Assert.Equal(4, pictures)
        Assert.Equal(4, Directory.GetFiles(Path.Combine(dir, "image")).Length)
        f.Close()
    End Sub

    <Fact>
    Public Sub DownloadEndsWithRepeatedTitlesAndPicturesThatCannotBeHad()
        Dim f = Open()
        Dim answered As List(Of String) = Nothing
        Dim dir = StartDownload(f, answered, novel & "/4.html", novel & "/1.html")
        ' No list fetch ran, so only the two answered windows mark the end.
        Assert.True(WaitFor(Function() answered.Count = 2))
        Assert.Equal("2 / 2", f.Label3.Text)
        Dim index = Net.WebUtility.HtmlDecode(File.ReadAllText(Path.Combine(dir, "index.html")))
        ' Both rows are titled 第一章 by StartDownload, yet each keeps its own page by position.
        Assert.Contains("<li><a href='page/0.html'>第一章</a></li><li><a href='page/1.html'>第一章</a></li>", index)
        ' Chapter 4's relative ../files/1.gif is saved beside chapter 1's picture; its /files/2.gif can't be had.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(dir, "image")).Length)
        f.Close()
    End Sub

    <Fact>
    Public Sub StartCreatesNothingWithABadThreadCountNoChaptersOrACancelledFolder()
        Dim f = Open()
        Dim dir = NewFolder()
        f.FolderBrowserDialog1.SelectedPath = dir
        Dim answered = Answer(f, True)
        ' With an empty list these three clicks raise two message boxes between them and no folder
        ' dialog. No wait is needed, because each window is modal and PerformClick returns only
        ' after the timer has answered it.
        For Each count In {"0", "51", "10"}
            f.TextBox1.Text = count
            f.Button4.PerformClick()
        Next
        Assert.Equal({"MessageBoxForm", "MessageBoxForm"}, answered)
        f.ListView1.Items.Add(New ListViewItem({"第一章", novel & "/1.html"}))
        f.Button4.PerformClick()
        ' With a chapter listed, the folder dialog appears and is cancelled, and the check below
        ' shows nothing is created.
        Assert.Equal({"MessageBoxForm", "MessageBoxForm", "DialogForm"}, answered)
        Assert.True(f.Button3.Enabled AndAlso f.Button4.Enabled AndAlso f.TextBox1.Enabled)
        Assert.Empty(Directory.GetFileSystemEntries(dir))
        f.Close()
    End Sub

    <Fact>
    Public Sub StopEndsAListFetchOrLeavesChaptersNotYetStartedUnwritten()
        Dim f = Open()
        f.Button3.PerformClick()
        f.Button5.PerformClick()
        Assert.True(WaitFor(Function() f.Button3.Enabled AndAlso f.Button4.Enabled AndAlso f.TextBox1.Enabled))
        ' Cleared in case the stopped fetch had already added rows.
        f.ListView1.Items.Clear()
        Dim answered As List(Of String) = Nothing
        Dim dir = StartDownload(f, answered, Enumerable.Repeat(novel & "/1.html", 30).ToArray())
        f.Button5.PerformClick()
        ' Without the stop, all 30 chapters are done well within this wait.
        Assert.False(WaitFor(Function() f.Label3.Text = "30 / 30", 5))
        Dim pages = Directory.GetFiles(Path.Combine(dir, "page")).Length
        Assert.InRange(pages, 0, 29)
        ' The chapters started before the stop are done, the buttons are back, and no message says all are.
        Assert.True(f.Button3.Enabled AndAlso f.Button4.Enabled AndAlso f.TextBox1.Enabled)
        ' After a stop both numbers show the count of pages actually written.
        Assert.Equal(pages & " / " & pages, f.Label3.Text)
        Assert.Equal({"DialogForm"}, answered)
        f.Close()
    End Sub
End Class
