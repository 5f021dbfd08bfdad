Imports System.io

''' <summary>
''' Builds a parent/child tree of posts (GetNodesList), optionally regroups the top-level posts,
''' then either copies each tree's source files (SeparateCopy) or writes each tree as one .dat
''' thread (WriteLog). myLogs, rootLogs and outputLogs are shared by these steps and rebuilt on each
''' click.
''' </summary>
Public Class MainForm
    'すべての記事数分用意。全部表示用の記事もここに入れる
    Dim myLogs() As LogNode
    'すべて表示しない場合、一時的に使うルート記事用の領域
    Dim rootLogs As New List(Of LogNode)
    '出力する記事の格納領域
    Dim outputLogs As New List(Of LogNode)

    'すべての記事を設定。
    Private Sub GetNodesList()
        '読込フォルダのパスを取得
        Dim readFolder As String = ReadFolderPath.Text
        '最大記事番号を取得
        Dim LogMaxNo As Integer = CInt(MaxLogNo.Text)
        Dim fields() As String

        'ログ格納領域を準備
        ReDim myLogs(LogMaxNo)

        'ツリー用一時記事格納領域を初期化
        rootLogs.Clear()
        '出力記事格納領域を初期化
        outputLogs = New List(Of LogNode)

        'フォルダの走査 記事番号の昇順
        For i As Integer = 0 To LogMaxNo
            ' Posts sit in folders of 200: Int floors i / 200, so post 450 is read from
            ' sd2\450.log.
            Dim fileNum As Integer = Int(i / 200)
            Dim readFilePath As String = readFolder & "\sd" & fileNum & "\" & i & ".log"

            ' Every number 0..LogMaxNo gets a LogNode even without a file; such a node keeps
            ' PostDate Nothing, which the parent check below relies on.
            ReDim fields(17)

            '新しい記事オブジェクトを生成
            myLogs(i) = New LogNode

            'ファイルが存在するか
            If My.Computer.FileSystem.FileExists(readFilePath) Then
                'ファイルを読み込み
                fields = GetLogFields(readFilePath)
                ' Field 0 is cut by position into "1-4/5-6/7-8 10-11:12-13:14-15", skipping
                ' character 9, for DateTime.Parse later.
                With myLogs(i)
                    'データの生成
                    .PostDate = Mid(fields(0), 1, 4) & "/" & Mid(fields(0), 5, 2) & "/" & Mid(fields(0), 7, 2) & " " & Mid(fields(0), 10, 2) & ":" & Mid(fields(0), 12, 2) & ":" & Mid(fields(0), 14, 2)
                    .UserName = fields(2)
                    .Subject = fields(3)
                    .Email = ""
                    .Comment = fields(4)
                    ' Field 12 is one character, the ID up to the first "]", then three characters
                    ' of parent number: "[12]005" gives ID 12, PID 5; PID 0 means top-level.
                    .ID = CInt(Mid(fields(12), 2, InStr(fields(12), "]") - 2))
                    .PID = CInt(Mid(fields(12), InStr(fields(12), "]") + 1, 3))
                    .AttachFileName = fields(16)

                    '親記事のファイルがないレスは、ルート記事として出力する
                    If (.PID > 0) AndAlso myLogs(.PID).PostDate Is Nothing Then .PID = 0
                    ' Numbers are read in ascending order, so a lower-numbered parent is already
                    ' filled in; the line above makes a reply whose parent file was absent
                    ' top-level.
                    If (.PID > 0) Then
                        myLogs(.PID).ChildNodes.Add(myLogs(i))
                    Else
                        rootLogs.Add(myLogs(i))
                    End If
                End With
            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends a synthetic parent at the next free index of myLogs and moves every reply-less
    ''' top-level post under it; posts with replies go to outputLogs first, the group last.
    ''' </summary>
    Private Sub ExecJoinNoResLogs()
        Dim curID As Integer = myLogs.Length
        ReDim Preserve myLogs(curID)
        Dim mylog As LogNode

        myLogs(curID) = New LogNode
        With myLogs(curID)
            .ID = curID
            .PID = 0
            .Subject = "その他の記事"
            .Comment = "その他の記事をまとめています。"
            .UserName = "管理人"
            .AttachFileName = ""
            .Email = ""
        End With
        For Each mylog In rootLogs
            If mylog.ChildNodes.Count = 0 Then
                ' The group takes the date of its lowest-numbered member, which sets its thread
                ' key.
                If myLogs(curID).ChildNodes.Count = 0 Then myLogs(curID).PostDate = mylog.PostDate
                myLogs(curID).ChildNodes.Add(mylog)
                mylog.PID = curID
            Else
                outputLogs.Add(mylog)
            End If
        Next
        If myLogs(curID).ChildNodes.Count > 0 Then
            outputLogs.Add(myLogs(curID))
        Else
            ' The array keeps its extra length, so myLogs.Length - 1 still points at this emptied
            ' slot.
            myLogs(curID) = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Like ExecJoinNoResLogs, but every top-level post joins the one node, so a single thread is
    ''' written.
    ''' </summary>
    Private Sub ExecJoinAllLogs()
        Dim curID As Integer = myLogs.Length
        Dim mylog As LogNode

        ReDim Preserve myLogs(curID)
        myLogs(curID) = New LogNode
        With myLogs(curID)
            .ID = curID
            .PID = 0
            .Subject = "すべての記事"
            .Comment = "すべての記事をまとめています。"
            .UserName = "管理人"
            .AttachFileName = ""
            .Email = ""
        End With
        For Each mylog In rootLogs
            If myLogs(curID).ChildNodes.Count = 0 Then myLogs(curID).PostDate = mylog.PostDate
            myLogs(curID).ChildNodes.Add(mylog)
            mylog.PID = curID
        Next
        If myLogs(curID).ChildNodes.Count > 0 Then
            outputLogs.Add(myLogs(curID))
        Else
            myLogs(curID) = Nothing
        End If

    End Sub

    Private Sub ExecAddRootLog()
        Dim myRootLogs As New List(Of LogNode)
        Dim mylog As LogNode
        Dim curID As Integer

        For Each mylog In outputLogs
            curID = myLogs.Length
            ReDim Preserve myLogs(curID)
            myLogs(curID) = New LogNode
            With myLogs(curID)
                .ID = curID
                .PID = 0
                .PostDate = mylog.PostDate
                .Subject = mylog.Subject
                .Comment = ""
                .UserName = "管理人"
                .AttachFileName = ""
                .Email = ""
            End With
            myLogs(curID).ChildNodes.Add(mylog)
            mylog.PID = curID
            myRootLogs.Add(myLogs(curID))
        Next

        outputLogs = myRootLogs
    End Sub

    Private Sub StartConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartConvert.Click
        'すべての記事をリストアップ
        GetNodesList()

        If JoinNoResLogs.Checked Then
            ExecJoinNoResLogs()
        ElseIf JoinAllLogs.Checked Then
            ExecJoinAllLogs()
        Else
            ' Not a copy: outputLogs and rootLogs are the same list here.
            outputLogs = rootLogs
        End If

        If AddRootLog.Checked Then
            ExecAddRootLog()
        End If

        Dim sLeadKey As String = ""
        Dim sTreeName As String = ""
        Dim mylog As LogNode
        '書き込んだスレッドのキー
        Dim usedKeys As New List(Of String)

        '記事の書き込みを開始
        For Each mylog In outputLogs
            ' Seconds since 1970-01-01 with no time-zone conversion; 1970/01/02 00:00:00 gives
            ' 86400.
            Dim ts As TimeSpan = DateTime.Parse(mylog.PostDate) - New DateTime(1970, 1, 1)
            sLeadKey = CLng(ts.TotalMilliseconds / 1000).ToString()
            '出力フォルダの確認／作成／読込
            My.Computer.FileSystem.CreateDirectory(WriteFolderPath.Text)

            If SeparateByTree.Checked Then
                ' Characters invalid in file names become "_"; keys are not checked for repeats on
                ' this path.
                sTreeName = System.Text.RegularExpressions.Regex.Replace(mylog.Subject, "[\\\/:,;*?""<>|]", "_")
                SeparateCopy(mylog, sLeadKey & "_" & sTreeName)
            Else
                My.Computer.FileSystem.CreateDirectory(WriteFolderPath.Text & "\dat")
                '同じ秒に始まるスレッドは、空いている次の秒をキーにする
                Do While usedKeys.Contains(sLeadKey)
                    ' A second thread starting at 86400 gets 86401, or the next unused value.
                    sLeadKey = (CLng(sLeadKey) + 1).ToString()
                Loop
                usedKeys.Add(sLeadKey)
                ' resno is passed by reference from 0, so numbering runs across the whole tree and
                ' the first post is 1.
                WriteLog(mylog, sLeadKey, 0)
            End If

        Next

        ToolStripStatusLabel1.Text = ""
        MsgBox("終了しました")
    End Sub

    ''' <summary>
    ''' Copies the post's .log and attachment under WriteFolder\key, keeping the sdN layout, then
    ''' recurses so a whole tree lands under one key; nodes without a source file copy nothing
    ''' themselves.
    ''' </summary>
    Private Sub SeparateCopy(ByVal mylog As LogNode, ByVal sleadkey As String)
        Dim fileNum As Integer = Int(mylog.ID / 200)
        Dim readFilePath As String = ReadFolderPath.Text & "\sd" & fileNum & "\" & mylog.ID & ".log"
        Dim writeFilePath As String = WriteFolderPath.Text & "\" & sleadkey & "\sd" & fileNum & "\" & mylog.ID & ".log"
        Dim readAttachFilePath As String
        Dim writeAttachFilePath As String
        Dim childlog As LogNode

        My.Computer.FileSystem.CreateDirectory(WriteFolderPath.Text & "\" & sleadkey & "\sd" & fileNum)

        If File.Exists(readFilePath) Then
            ToolStripStatusLabel1.Text = readFilePath & "をコピーしています・・・"
            ' Refresh repaints so the status text shows while the copy blocks the UI thread.
            Me.Refresh()
            My.Computer.FileSystem.CopyFile(readFilePath, writeFilePath, True)
        End If

        If mylog.AttachFileName.Length > 0 Then
            readAttachFilePath = ReadFolderPath.Text & "\" & mylog.AttachFileName
            writeAttachFilePath = WriteFolderPath.Text & "\" & sleadkey & "\" & mylog.AttachFileName
            If File.Exists(readAttachFilePath) Then
                ToolStripStatusLabel1.Text = readAttachFilePath & "をコピーしています・・・"
                Me.Refresh()
                My.Computer.FileSystem.CopyFile(readAttachFilePath, writeAttachFilePath, True)
            End If
        End If

        For Each childlog In mylog.ChildNodes
            SeparateCopy(childlog, sleadkey)
        Next
    End Sub

    ''' <summary>
    ''' Writes depth-first, so a parent always gets a lower ResNo than its replies; each line joins
    ''' name, email, date and message with "&lt;&gt;", plus the subject on PID 0 posts.
    ''' </summary>
    Private Sub WriteLog(ByVal mylog As LogNode, ByVal sleadkey As String, ByRef resno As Integer)
        Dim LogString As String
        'スレッド情報の生成
        LogString = mylog.UserName
        LogString = LogString & "<>" & mylog.Email
        LogString = LogString & "<>" & mylog.PostDate
        'ResNo の書き込み
        resno += 1
        mylog.ResNo = resno

        'メッセージの生成 (添付ファイルの有無によらず、日付との間に <> を加える)
        LogString = LogString & "<>"
        If mylog.AttachFileName.Length > 0 Then
            Dim readAttachFilePath As String = ReadFolderPath.Text & "\" & mylog.AttachFileName
            Dim writeAttachFilePath As String = WriteFolderPath.Text & "\img\" & sleadkey & "\" & mylog.AttachFileName
            Dim writeAttachFileURL As String = TargetURL.Text & "/img/" & sleadkey & "/" & mylog.AttachFileName

            My.Computer.FileSystem.CreateDirectory(WriteFolderPath.Text & "\img\" & sleadkey)

            If File.Exists(readAttachFilePath) Then
                ToolStripStatusLabel1.Text = readAttachFilePath & "をコピーしています・・・"
                Me.Refresh()
                My.Computer.FileSystem.CopyFile(readAttachFilePath, writeAttachFilePath, True)
                ' Size is bytes / 1000 rounded by CInt, so 2500 bytes shows as 2KB (banker's
                ' rounding); a missing source file gets no link.
                LogString = LogString & writeAttachFileURL & " (" & CInt(My.Computer.FileSystem.GetFileInfo(writeAttachFilePath).Length / 1000) & "KB)<br>"
            End If
        End If

        If (mylog.PID <> 0) Then
            ' A reply to the thread's first post gets the anchor only when that first post is
            ' real, not one added by AddRootLog, JoinAllLogs or the reply-less group; replies to
            ' later posts always get it.
            If (myLogs(mylog.PID).ResNo = 1) Then
                '本文なしのルート記事も追加する または、全部表示しない場合に表示しない
                If (Not AddRootLog.Checked And Not JoinAllLogs.Checked) Then
                    ' The group is identified as the last slot of myLogs; AddRootLog, which would
                    ' append more slots, never reaches this branch.
                    If (JoinNoResLogs.Checked) And (mylog.PID = myLogs.Length - 1) Then
                        'レスのない記事をまとめる場合は何も付けない
                    Else
                        LogString &= "&gt;&gt;" & myLogs(mylog.PID).ResNo & " "
                    End If
                End If

            Else
                LogString &= "&gt;&gt;" & myLogs(mylog.PID).ResNo & " "
            End If
        End If

        LogString &= mylog.Subject
        LogString = LogString & "<br><br>" & RegexComment(mylog.Comment)
        If (mylog.PID = 0) Then
            LogString &= "<>" & mylog.Subject & vbCrLf
        Else
            LogString &= "<>" & vbCrLf

        End If
        Dim writeFilePath As String = WriteFolderPath.Text & "\dat\" & sleadkey & ".dat"
        ToolStripStatusLabel1.Text = writeFilePath & " を書き込んでいます・・・"
        Me.Refresh()
        'スレッドの1行目は既存のファイルを上書きし、2行目からは追記する
        My.Computer.FileSystem.WriteAllText(writeFilePath, LogString, resno > 1, System.Text.Encoding.GetEncoding("SHIFT-JIS"))

        Dim childlog As LogNode
        For Each childlog In mylog.ChildNodes
            WriteLog(childlog, sleadkey, resno)
        Next

    End Sub

    ''' <summary>
    ''' Strips nobr/wbr tags and "&lt;!-- --&gt;" comments and replaces links by their text;
    ''' patterns are case-sensitive and "." stops at line breaks, so multi-line ones stay.
    ''' </summary>
    Private Function RegexComment(ByVal comment As String) As String
        comment = System.Text.RegularExpressions.Regex.Replace(comment, "<nobr>|</nobr>|<wbr>", "")
        comment = System.Text.RegularExpressions.Regex.Replace(comment, "<!-- .*? -->", "")
        comment = System.Text.RegularExpressions.Regex.Replace(comment, "<a href=.*?>(.*?)</a>", "$1")
        Return comment
    End Function

    Private Function GetLogFields(ByVal readfilepath As String) As String()
        ToolStripStatusLabel1.Text = readfilepath & " を読み込んでいます・・・"
        Me.Refresh()
        ' Replaced by the Split result, so the field count follows the double quotes in the file.
        Dim LogFields(17) As String
        Dim DelFields As Byte() = {38, 35, 57, 53, 59}
        Dim LogBytes As Byte()
        Dim LogList As List(Of Byte)
        Dim LogString As String

        'ファイルの読み込み
        LogBytes = My.Computer.FileSystem.ReadAllBytes(readfilepath)

        'バイトの置換
        For i As Integer = 0 To LogBytes.Length - 5
            ' Each occurrence of the five DelFields bytes becomes byte 95 plus four zeros;
            ' stopping at Length - 5 keeps i + 4 in range.
            If (LogBytes(i) = DelFields(0)) Then
                For j As Integer = 1 To 4
                    If (LogBytes(i + j) <> DelFields(j)) Then
                        Exit For
                    End If
                    If (j = 4) Then
                        LogBytes(i) = 95
                        For k As Integer = 1 To 4
                            LogBytes(i + k) = 0

                        Next
                    End If
                Next
            End If

        Next

        'バイトの書き出し
        LogList = New List(Of Byte)
        ' Dropping zeros removes that padding and any zero byte already in the file.
        For i As Integer = 0 To LogBytes.Length - 1
            If (LogBytes(i) <> 0) Then
                LogList.Add(LogBytes(i))
            End If
        Next

        'シフトJISへの変換
        LogString = System.Text.Encoding.GetEncoding(932).GetString(LogList.ToArray)
        '記事項目の分割
        LogFields = LogString.Split(""""c)
        Return LogFields
    End Function

    Private Sub ShowFolderDialog1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFolderDialog1.Click
        Dim fdlg As New FolderBrowserDialog

        fdlg.SelectedPath = ReadFolderPath.Text
        ' A new choice sets ReadFolderPath, whose TextChanged handler recalculates MaxLogNo.
        If fdlg.ShowDialog() = DialogResult.OK Then
            ReadFolderPath.Text = fdlg.SelectedPath
        End If

        fdlg.Dispose()
    End Sub

    Private Sub ShowFolderDialog2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFolderDialog2.Click
        Dim fdlg As New FolderBrowserDialog

        fdlg.SelectedPath = WriteFolderPath.Text
        If fdlg.ShowDialog() = DialogResult.OK Then
            WriteFolderPath.Text = fdlg.SelectedPath
        End If

        fdlg.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on each change, even per keystroke: MaxLogNo gets the highest all-digit (1 to 5) .log
    ''' name in the folder tree, or 0 if none or the folder is missing, and the path is saved.
    ''' </summary>
    Private Sub ReadFolderPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadFolderPath.TextChanged
        Dim txtFiles As String() = New String() {}
        If Directory.Exists(ReadFolderPath.Text) Then
            txtFiles = Directory.GetFiles(ReadFolderPath.Text, "*.log", System.IO.SearchOption.AllDirectories)
        End If
        Dim LogNo As Long = 0
        Dim LogMaxNo As Long = 0
        Dim iStr As String

        Dim sPattern As String = "^\d{1,5}$"
        For Each log As String In txtFiles
            iStr = System.Text.RegularExpressions.Regex.Match(IO.Path.GetFileNameWithoutExtension(log), sPattern).ToString

            If IsNumeric(iStr) Then
                LogNo = CInt(iStr)
                If LogNo > LogMaxNo Then
                    LogMaxNo = LogNo
                End If
            End If
        Next

        MaxLogNo.Text = LogMaxNo.ToString

        My.Settings.ReadFolderPath = ReadFolderPath.Text
        My.Settings.Save()
    End Sub

    Private Sub WriteFolderPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteFolderPath.TextChanged
        My.Settings.WriteFolderPath = WriteFolderPath.Text
        My.Settings.Save()
    End Sub

    Private Sub TargetURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetURL.TextChanged
        My.Settings.TargetURL = TargetURL.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Setting ReadFolderPath.Text raises its TextChanged handler, filling MaxLogNo at start-up.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        WriteFolderPath.Text = My.Settings.WriteFolderPath
        ReadFolderPath.Text = My.Settings.ReadFolderPath
        TargetURL.Text = My.Settings.TargetURL

    End Sub

    ''' <summary>
    ''' SeparateByTree excludes AddRootLog, JoinAllLogs and the URL, which only WriteLog uses;
    ''' JoinAllLogs excludes AddRootLog and JoinNoResLogs. Changing Checked here reruns this
    ''' handler.
    ''' </summary>
    Private Sub OptionConbination(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JoinAllLogs.CheckedChanged, SeparateByTree.CheckedChanged, AddRootLog.CheckedChanged, JoinNoResLogs.CheckedChanged
        If SeparateByTree.Checked Then
            AddRootLog.Checked = False
            AddRootLog.Enabled = False
            JoinAllLogs.Checked = False
            JoinAllLogs.Enabled = False
            TargetURL.Enabled = False
        Else
            AddRootLog.Enabled = True
            JoinAllLogs.Enabled = True
            TargetURL.Enabled = True
            If JoinNoResLogs.Checked Then
                JoinAllLogs.Checked = False
                JoinAllLogs.Enabled = False
            Else
                JoinAllLogs.Enabled = True
            End If
            If JoinAllLogs.Checked Then
                AddRootLog.Checked = False
                AddRootLog.Enabled = False
                JoinNoResLogs.Checked = False
                JoinNoResLogs.Enabled = False
            Else
                AddRootLog.Enabled = True
                JoinNoResLogs.Enabled = True
            End If
            If AddRootLog.Checked Then
                JoinAllLogs.Checked = False
                JoinAllLogs.Enabled = False
            Else
                JoinAllLogs.Enabled = True
            End If
        End If

    End Sub

    Private Sub SiteURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SiteURL.LinkClicked
        System.Diagnostics.Process.Start(SiteURL.Text)
    End Sub
End Class
