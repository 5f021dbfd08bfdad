<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.StartConvert = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ReadFolderPath = New System.Windows.Forms.TextBox()
        Me.WriteFolderPath = New System.Windows.Forms.TextBox()
        Me.ShowFolderDialog1 = New System.Windows.Forms.Button()
        Me.ShowFolderDialog2 = New System.Windows.Forms.Button()
        Me.lblReadFolderPath = New System.Windows.Forms.Label()
        Me.lblWriteFolderPath = New System.Windows.Forms.Label()
        Me.lblMaxLogNo = New System.Windows.Forms.Label()
        Me.MaxLogNo = New System.Windows.Forms.TextBox()
        Me.TargetURL = New System.Windows.Forms.TextBox()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.JoinAllLogs = New System.Windows.Forms.CheckBox()
        Me.AddRootLog = New System.Windows.Forms.CheckBox()
        Me.SeparateByTree = New System.Windows.Forms.CheckBox()
        Me.JoinNoResLogs = New System.Windows.Forms.CheckBox()
        Me.lblSiteAddress = New System.Windows.Forms.Label()
        Me.SiteURL = New System.Windows.Forms.LinkLabel()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartConvert
        '
        Me.StartConvert.Location = New System.Drawing.Point(352, 145)
        Me.StartConvert.Name = "StartConvert"
        Me.StartConvert.Size = New System.Drawing.Size(116, 22)
        Me.StartConvert.TabIndex = 0
        Me.StartConvert.Text = "実行"
        Me.StartConvert.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 177)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(479, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(400, 17)
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReadFolderPath
        '
        Me.ReadFolderPath.Location = New System.Drawing.Point(98, 12)
        Me.ReadFolderPath.Name = "ReadFolderPath"
        Me.ReadFolderPath.Size = New System.Drawing.Size(345, 19)
        Me.ReadFolderPath.TabIndex = 2
        '
        'WriteFolderPath
        '
        Me.WriteFolderPath.Location = New System.Drawing.Point(98, 68)
        Me.WriteFolderPath.Name = "WriteFolderPath"
        Me.WriteFolderPath.Size = New System.Drawing.Size(345, 19)
        Me.WriteFolderPath.TabIndex = 3
        '
        'ShowFolderDialog1
        '
        Me.ShowFolderDialog1.Location = New System.Drawing.Point(449, 12)
        Me.ShowFolderDialog1.Name = "ShowFolderDialog1"
        Me.ShowFolderDialog1.Size = New System.Drawing.Size(19, 19)
        Me.ShowFolderDialog1.TabIndex = 4
        Me.ShowFolderDialog1.UseVisualStyleBackColor = True
        '
        'ShowFolderDialog2
        '
        Me.ShowFolderDialog2.Location = New System.Drawing.Point(449, 68)
        Me.ShowFolderDialog2.Name = "ShowFolderDialog2"
        Me.ShowFolderDialog2.Size = New System.Drawing.Size(19, 19)
        Me.ShowFolderDialog2.TabIndex = 5
        Me.ShowFolderDialog2.UseVisualStyleBackColor = True
        '
        'lblReadFolderPath
        '
        Me.lblReadFolderPath.AutoSize = True
        Me.lblReadFolderPath.Location = New System.Drawing.Point(12, 15)
        Me.lblReadFolderPath.Name = "lblReadFolderPath"
        Me.lblReadFolderPath.Size = New System.Drawing.Size(64, 12)
        Me.lblReadFolderPath.TabIndex = 7
        Me.lblReadFolderPath.Text = "読込フォルダ"
        '
        'lblWriteFolderPath
        '
        Me.lblWriteFolderPath.AutoSize = True
        Me.lblWriteFolderPath.Location = New System.Drawing.Point(12, 71)
        Me.lblWriteFolderPath.Name = "lblWriteFolderPath"
        Me.lblWriteFolderPath.Size = New System.Drawing.Size(64, 12)
        Me.lblWriteFolderPath.TabIndex = 8
        Me.lblWriteFolderPath.Text = "出力フォルダ"
        '
        'lblMaxLogNo
        '
        Me.lblMaxLogNo.AutoSize = True
        Me.lblMaxLogNo.Location = New System.Drawing.Point(12, 40)
        Me.lblMaxLogNo.Name = "lblMaxLogNo"
        Me.lblMaxLogNo.Size = New System.Drawing.Size(77, 12)
        Me.lblMaxLogNo.TabIndex = 9
        Me.lblMaxLogNo.Text = "最大記事番号"
        '
        'MaxLogNo
        '
        Me.MaxLogNo.Location = New System.Drawing.Point(98, 37)
        Me.MaxLogNo.Name = "MaxLogNo"
        Me.MaxLogNo.Size = New System.Drawing.Size(61, 19)
        Me.MaxLogNo.TabIndex = 10
        '
        'TargetURL
        '
        Me.TargetURL.Location = New System.Drawing.Point(98, 115)
        Me.TargetURL.Name = "TargetURL"
        Me.TargetURL.Size = New System.Drawing.Size(345, 19)
        Me.TargetURL.TabIndex = 13
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Location = New System.Drawing.Point(12, 118)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(51, 12)
        Me.lblURL.TabIndex = 14
        Me.lblURL.Text = "設置URL"
        '
        'JoinAllLogs
        '
        Me.JoinAllLogs.AutoSize = True
        Me.JoinAllLogs.Location = New System.Drawing.Point(327, 93)
        Me.JoinAllLogs.Name = "JoinAllLogs"
        Me.JoinAllLogs.Size = New System.Drawing.Size(116, 16)
        Me.JoinAllLogs.TabIndex = 17
        Me.JoinAllLogs.Text = "すべて1記事に出力"
        Me.JoinAllLogs.UseVisualStyleBackColor = True
        '
        'AddRootLog
        '
        Me.AddRootLog.AutoSize = True
        Me.AddRootLog.Location = New System.Drawing.Point(12, 93)
        Me.AddRootLog.Name = "AddRootLog"
        Me.AddRootLog.Size = New System.Drawing.Size(162, 16)
        Me.AddRootLog.TabIndex = 19
        Me.AddRootLog.Text = "本文なしのルート記事を追加"
        Me.AddRootLog.UseVisualStyleBackColor = True
        '
        'SeparateByTree
        '
        Me.SeparateByTree.AutoSize = True
        Me.SeparateByTree.Location = New System.Drawing.Point(338, 39)
        Me.SeparateByTree.Name = "SeparateByTree"
        Me.SeparateByTree.Size = New System.Drawing.Size(105, 16)
        Me.SeparateByTree.TabIndex = 20
        Me.SeparateByTree.Text = "ツリー別に仕分け"
        Me.SeparateByTree.UseVisualStyleBackColor = True
        '
        'JoinNoResLogs
        '
        Me.JoinNoResLogs.AutoSize = True
        Me.JoinNoResLogs.Location = New System.Drawing.Point(180, 93)
        Me.JoinNoResLogs.Name = "JoinNoResLogs"
        Me.JoinNoResLogs.Size = New System.Drawing.Size(141, 16)
        Me.JoinNoResLogs.TabIndex = 21
        Me.JoinNoResLogs.Text = "レスのない記事をまとめる"
        Me.JoinNoResLogs.UseVisualStyleBackColor = True
        '
        'lblSiteAddress
        '
        Me.lblSiteAddress.AutoSize = True
        Me.lblSiteAddress.Enabled = False
        Me.lblSiteAddress.Location = New System.Drawing.Point(12, 150)
        Me.lblSiteAddress.Name = "lblSiteAddress"
        Me.lblSiteAddress.Size = New System.Drawing.Size(56, 12)
        Me.lblSiteAddress.TabIndex = 23
        Me.lblSiteAddress.Text = "作者サイト"
        '
        'SiteURL
        '
        Me.SiteURL.AutoSize = True
        Me.SiteURL.Location = New System.Drawing.Point(96, 150)
        Me.SiteURL.Name = "SiteURL"
        Me.SiteURL.Size = New System.Drawing.Size(172, 12)
        Me.SiteURL.TabIndex = 24
        Me.SiteURL.TabStop = True
        Me.SiteURL.Text = "http://author.example/wiki/"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 199)
        Me.Controls.Add(Me.SiteURL)
        Me.Controls.Add(Me.lblSiteAddress)
        Me.Controls.Add(Me.JoinNoResLogs)
        Me.Controls.Add(Me.SeparateByTree)
        Me.Controls.Add(Me.AddRootLog)
        Me.Controls.Add(Me.JoinAllLogs)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.TargetURL)
        Me.Controls.Add(Me.MaxLogNo)
        Me.Controls.Add(Me.lblMaxLogNo)
        Me.Controls.Add(Me.lblWriteFolderPath)
        Me.Controls.Add(Me.lblReadFolderPath)
        Me.Controls.Add(Me.ShowFolderDialog2)
        Me.Controls.Add(Me.ShowFolderDialog1)
        Me.Controls.Add(Me.WriteFolderPath)
        Me.Controls.Add(Me.ReadFolderPath)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.StartConvert)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainForm"
        Me.Text = "CyclamenTo2ch"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StartConvert As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ReadFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents WriteFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents ShowFolderDialog1 As System.Windows.Forms.Button
    Friend WithEvents ShowFolderDialog2 As System.Windows.Forms.Button
    Friend WithEvents lblReadFolderPath As System.Windows.Forms.Label
    Friend WithEvents lblWriteFolderPath As System.Windows.Forms.Label
    Friend WithEvents lblMaxLogNo As System.Windows.Forms.Label
    Friend WithEvents MaxLogNo As System.Windows.Forms.TextBox
    Friend WithEvents TargetURL As System.Windows.Forms.TextBox
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents JoinAllLogs As System.Windows.Forms.CheckBox
    Friend WithEvents AddRootLog As System.Windows.Forms.CheckBox
    Friend WithEvents SeparateByTree As System.Windows.Forms.CheckBox
    Friend WithEvents JoinNoResLogs As System.Windows.Forms.CheckBox
    Friend WithEvents lblSiteAddress As System.Windows.Forms.Label
    Friend WithEvents SiteURL As System.Windows.Forms.LinkLabel

End Class
