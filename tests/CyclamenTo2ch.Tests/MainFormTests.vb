'MainForm の各ジョブを、プログラムと同じようにフォーム経由で動かすテスト
Public Class MainFormTests
    ''' <summary>
    ''' Logs are written and dat files read back in code page 932, so the exact text comparisons
    ''' below match the converter's bytes.
    ''' </summary>
    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding(932)
    Private Const Key1 As String = "1168862400" '2007/01/15 12:00:00
    Private Const Key5 As String = "1168938000" '2007/01/16 09:00:00
    Private Const Key6 As String = "1169028000" '2007/01/17 10:00:00
    ''' <summary>
    ''' It is Key5 plus one second (1168938000 + 1), the key the converter is expected to give a
    ''' second thread that starts at 09:00:00.
    ''' </summary>
    Private Const Key7 As String = "1168938001" 'Key5 と同じ秒に始まる次のスレッド

    ''' <summary>
    ''' Runs the real startup path, so the form is built exactly as the application itself would
    ''' create it.
    ''' </summary>
    Private Class StartApp
        Inherits Global.CyclamenTo2ch.My.MyApplication
        Function CreateMainForm() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    'fields(0) 日付, 2 名前, 3 題名, 4 本文, 12 [ID]PID, 16 添付ファイル
    Private Shared Sub WritePost(dir As String, no As Integer, pid As Integer, postDate As String, name As String, subject As String, text As String, Optional attach As String = "")
        ' Seventeen slots; String.Join writes the unset ones as empty strings, so each line always
        ' has 16 double-quote separators.
        Dim fields(16) As String
        fields(0) = postDate : fields(2) = name : fields(3) = subject : fields(4) = text
        ' For example, no 4 with pid 2 gives "[4]2", and a pid of 0 marks a root post.
        fields(12) = "[" & no & "]" & pid : fields(16) = attach
        ' Logs are placed by integer division: numbers 1 to 199 go in sd0, and 450 goes in sd2
        ' because 450 \ 200 = 2.
        Directory.CreateDirectory(Path.Combine(dir, "sd" & no \ 200))
        File.WriteAllText(Path.Combine(dir, "sd" & no \ 200, no & ".log"), String.Join("""", fields), SJIS)
    End Sub

    '1 (ルート) ← 2 (添付あり) ← 4 (添付が見つからない)、3 は欠番、5 はレスのないルート
    Private Shared Function MakeLogs() As String
        ' A fresh GUID folder per call keeps each test's logs apart.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        WritePost(dir, 1, 0, "20070115_120000", "太郎", "話題:1", "本文<nobr>x</nobr><wbr><!-- c -->&#95;<a href=http://a.test/>リンク</a>")
        WritePost(dir, 2, 1, "20070115_130000", "花子", "Re: 話題", "返信", "pic.jpg")
        WritePost(dir, 4, 2, "20070115_140000", "次郎", "Re^2", "再返信", "gone.jpg")
        WritePost(dir, 5, 0, "20070116_090000", "三郎", "雑談", "独り言")
        ' 2000 zero bytes, which the dat reports as "(2KB)" and the copy check expects back as
        ' 2000.
        File.WriteAllBytes(Path.Combine(dir, "pic.jpg"), New Byte(1999) {})
        ' An empty log with no number; conversions and the number scan must cope with it, and no
        ' expected output includes it.
        File.WriteAllText(Path.Combine(dir, "sd0", "old.log"), "")
        Return dir
    End Function

    Private Shared Function OpenForm(readDir As String) As MainForm
        Dim form As New MainForm
        form.Show()
        ' Setting this text is enough to make the form rescan the folder, as the MaxLogNo check
        ' relies on.
        form.Controls("ReadFolderPath").Text = readDir
        form.Controls("TargetURL").Text = "http://bbs.test"
        Return form
    End Function

    Private Shared Function Check(form As Form, name As String) As CheckBox
        Return CType(form.Controls(name), CheckBox)
    End Function

    '実行し、最後のメッセージボックスを閉じる。出力フォルダを返す
    Private Shared Function Convert(form As Form, Optional outDir As String = Nothing) As String
        If outDir Is Nothing Then outDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        form.Controls("WriteFolderPath").Text = outDir
        ' PerformClick runs the whole job on this thread and ends in a modal message box. That box
        ' pumps messages, so this timer still ticks and closes every form except MainForm; without
        ' it the call would never return.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' The list is copied first because closing a form changes
                                    ' Application.OpenForms while it is being walked.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If Not TypeOf f Is MainForm Then f.Close()
                                    Next
                                End Sub
        closer.Start()
        CType(form.Controls("StartConvert"), Button).PerformClick()
        closer.Dispose()
        Return outDir
    End Function

    Private Shared Function ReadDat(outDir As String, key As String) As String
        Return File.ReadAllText(Path.Combine(outDir, "dat", key & ".dat"), SJIS)
    End Function

    <Fact>
    Public Sub StartOpensMainFormWithControlsAndIcon()
        Dim form As Form = New StartApp().CreateMainForm()
        Assert.IsType(Of MainForm)(form)
        For Each name As String In {"ReadFolderPath", "WriteFolderPath", "TargetURL", "JoinAllLogs", "AddRootLog", "SeparateByTree", "JoinNoResLogs", "StartConvert"}
            Assert.NotNull(form.Controls(name))
        Next
        Assert.Equal("実行", form.Controls("StartConvert").Text)
        Assert.NotNull(form.Icon)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub RemembersFoldersAndUrlInNewWindow()
        ' A GUID URL keeps this run's values from matching anything left over from earlier runs.
        Dim first As MainForm = OpenForm(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        first.Controls("WriteFolderPath").Text = first.Controls("ReadFolderPath").Text & "_out"
        first.Controls("TargetURL").Text = "http://" & Guid.NewGuid().ToString() & ".test"
        ' The second window only shows the same texts if the first window's edits outlive that
        ' form.
        Dim second As New MainForm
        second.Show()
        For Each name As String In {"ReadFolderPath", "WriteFolderPath", "TargetURL"}
            Assert.Equal(first.Controls(name).Text, second.Controls(name).Text)
        Next
        first.Dispose()
        second.Dispose()
    End Sub

    <Fact>
    Public Sub ReadFolderGivesHighestLogNumber()
        Dim dir As String = MakeLogs()
        ' Log 450 sits in sd2, so the scan must look past sd0 to report 450.
        WritePost(dir, 450, 0, "20070116_090000", "四郎", "別", "別")
        ' The maximum stays 450, so this empty file in sd0 is not counted, even though 123456 \
        ' 200 = 617 and its number is far higher.
        File.WriteAllText(Path.Combine(dir, "sd0", "123456.log"), "")
        Dim form As MainForm = OpenForm(dir)
        Assert.Equal("450", form.Controls("MaxLogNo").Text)
        form.Controls("ReadFolderPath").Text = Path.Combine(dir, "none")
        ' A folder that does not exist gives "0" rather than an error.
        Assert.Equal("0", form.Controls("MaxLogNo").Text)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub OptionsDisableOneAnother()
        ' An empty read folder is enough here, since only the checkbox rules are tested.
        Dim form As MainForm = OpenForm("")
        Check(form, "AddRootLog").Checked = True
        ' SeparateByTree clears and disables AddRootLog and also disables JoinAllLogs and the URL
        ' box; unchecking it gives the URL box back.
        Check(form, "SeparateByTree").Checked = True
        Assert.False(Check(form, "AddRootLog").Checked)
        Assert.False(Check(form, "AddRootLog").Enabled)
        Assert.False(Check(form, "JoinAllLogs").Enabled)
        Assert.False(form.Controls("TargetURL").Enabled)
        Check(form, "SeparateByTree").Checked = False
        Assert.True(form.Controls("TargetURL").Enabled)
        ' JoinAllLogs in turn disables both AddRootLog and JoinNoResLogs.
        Check(form, "JoinAllLogs").Checked = True
        Assert.False(Check(form, "AddRootLog").Enabled)
        Assert.False(Check(form, "JoinNoResLogs").Enabled)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ConvertWritesOneDatPerThread()
        Dim dir As String = MakeLogs()
        '6 は欠番 3 へのレス、7 は 5 と同じ秒に始まるスレッド
        WritePost(dir, 6, 3, "20070117_100000", "五郎", "Re: 消えた記事", "親なし")
        ' Post 7 gets its own dat named Key7 instead of sharing Key5 with post 5.
        WritePost(dir, 7, 0, "20070116_090000", "六郎", "同時", "同じ秒")
        Dim form As MainForm = OpenForm(dir)
        Dim outDir As String = Convert(form)
        '同じ出力フォルダへもう一度実行しても重複しない
        Convert(form, outDir)
        ' Each line is name, empty email, date, body and subject joined by "<>", and only a
        ' thread's first line carries the subject. Markup is reduced: nobr, wbr and the comment
        ' are dropped, &#95; becomes "_", and the link becomes its text. A reply body opens with
        ' "&gt;&gt;" and its parent's number in the thread, and post 4's missing attachment leaves
        ' no line.
        Assert.Equal("太郎<><>2007/01/15 12:00:00<>話題:1<br><br>本文x_リンク<>話題:1" & vbCrLf &
                     "花子<><>2007/01/15 13:00:00<>http://bbs.test/img/" & Key1 & "/pic.jpg (2KB)<br>&gt;&gt;1 Re: 話題<br><br>返信<>" & vbCrLf &
                     "次郎<><>2007/01/15 14:00:00<>&gt;&gt;2 Re^2<br><br>再返信<>" & vbCrLf, ReadDat(outDir, Key1))
        Assert.Equal("三郎<><>2007/01/16 09:00:00<>雑談<br><br>独り言<>雑談" & vbCrLf, ReadDat(outDir, Key5))
        Assert.Equal("六郎<><>2007/01/16 09:00:00<>同時<br><br>同じ秒<>同時" & vbCrLf, ReadDat(outDir, Key7))
        ' Post 6's parent 3 does not exist, so it becomes the root of its own thread.
        Assert.Equal("五郎<><>2007/01/17 10:00:00<>Re: 消えた記事<br><br>親なし<>Re: 消えた記事" & vbCrLf, ReadDat(outDir, Key6))
        Assert.Equal(2000, New FileInfo(Path.Combine(outDir, "img", Key1, "pic.jpg")).Length)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub ConvertWithEachOption()
        Dim form As MainForm = OpenForm(MakeLogs())
        ' Root 5 has no replies, so it moves under a 管理人 header in the Key5 dat, and its own line
        ' loses the subject.
        Check(form, "JoinNoResLogs").Checked = True
        Dim outDir As String = Convert(form)
        Assert.StartsWith("太郎<>", ReadDat(outDir, Key1))
        Assert.Equal("管理人<><>2007/01/16 09:00:00<>その他の記事<br><br>その他の記事をまとめています。<>その他の記事" & vbCrLf &
                     "三郎<><>2007/01/16 09:00:00<>雑談<br><br>独り言<>" & vbCrLf, ReadDat(outDir, Key5))

        Check(form, "JoinNoResLogs").Checked = False
        Check(form, "JoinAllLogs").Checked = True
        outDir = Convert(form)
        ' Only one dat remains, keyed by the earliest post, Key1.
        Assert.Equal({Key1 & ".dat"}, Directory.GetFiles(Path.Combine(outDir, "dat")).Select(AddressOf Path.GetFileName))
        ' The header line shifts every post down by one, so 花子 now quotes &gt;&gt;2 and 次郎 quotes
        ' &gt;&gt;3. The empty last element comes from the final CRLF.
        Assert.Equal({"管理人<><>2007/01/15 12:00:00<>すべての記事<br><br>すべての記事をまとめています。<>すべての記事",
                      "太郎<><>2007/01/15 12:00:00<>話題:1<br><br>本文x_リンク<>",
                      "花子<><>2007/01/15 13:00:00<>http://bbs.test/img/" & Key1 & "/pic.jpg (2KB)<br>&gt;&gt;2 Re: 話題<br><br>返信<>",
                      "次郎<><>2007/01/15 14:00:00<>&gt;&gt;3 Re^2<br><br>再返信<>",
                      "三郎<><>2007/01/16 09:00:00<>雑談<br><br>独り言<>", ""}, ReadDat(outDir, Key1).Split({vbCrLf}, StringSplitOptions.None))

        Check(form, "JoinAllLogs").Checked = False
        Check(form, "AddRootLog").Checked = True
        outDir = Convert(form)
        Dim lines As String() = ReadDat(outDir, Key1).Split({vbCrLf}, StringSplitOptions.None)
        ' AddRootLog puts a 管理人 line with the root's date and subject and an empty text ahead of
        ' each thread.
        Assert.Equal("管理人<><>2007/01/15 12:00:00<>話題:1<br><br><>話題:1", lines(0))
        Assert.Equal("太郎<><>2007/01/15 12:00:00<>話題:1<br><br>本文x_リンク<>", lines(1))
        Assert.Contains("<br>&gt;&gt;2 Re: 話題<br>", lines(2))
        Assert.Contains("<>&gt;&gt;3 Re^2<br>", lines(3))
        Assert.StartsWith("管理人<><>2007/01/16 09:00:00<>雑談<br><br><>雑談", ReadDat(outDir, Key5))
        form.Dispose()
    End Sub

    <Fact>
    Public Sub SeparateByTreeCopiesLogsPerThread()
        Dim form As MainForm = OpenForm(MakeLogs())
        Check(form, "SeparateByTree").Checked = True
        Dim outDir As String = Convert(form)
        ' Tree folders are named key, "_" and the subject, with ":" replaced, so "話題:1" becomes
        ' "話題_1".
        Dim tree As String = Path.Combine(outDir, Key1 & "_話題_1")
        Assert.Equal({"1.log", "2.log", "4.log"}, Directory.GetFiles(Path.Combine(tree, "sd0")).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.True(File.Exists(Path.Combine(tree, "pic.jpg")))
        Assert.True(File.Exists(Path.Combine(outDir, Key5 & "_雑談", "sd0", "5.log")))
        ' In this mode only logs and attachments are copied, and no dat folder is made.
        Assert.False(Directory.Exists(Path.Combine(outDir, "dat")))
        form.Dispose()
    End Sub
End Class
