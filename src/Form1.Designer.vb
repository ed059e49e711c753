<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBoxLog = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.fullpathtxt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.URL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.title = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fullpathjkl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.date_start = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.date_end = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.margin_start = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.margin_end = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AD_count = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AorD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.timeshift = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.setpara = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Button16 = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(684, 22)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(658, 279)
        Me.TextBox1.TabIndex = 0
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(684, 362)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(658, 276)
        Me.TextBox2.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 143)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "レス取得"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(684, 663)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(658, 152)
        Me.TextBox3.TabIndex = 3
        '
        'TextBoxLog
        '
        Me.TextBoxLog.Location = New System.Drawing.Point(0, 172)
        Me.TextBoxLog.Multiline = True
        Me.TextBoxLog.Name = "TextBoxLog"
        Me.TextBoxLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxLog.Size = New System.Drawing.Size(656, 294)
        Me.TextBoxLog.TabIndex = 4
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(72, 787)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(429, 19)
        Me.TextBox4.TabIndex = 6
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(684, 306)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(206, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "HTMLソース取得＆パターン解析テスト"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(87, 143)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 9
        Me.Button3.Text = "レス削除"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(71, 3)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(506, 19)
        Me.TextBox6.TabIndex = 10
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(72, 49)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(547, 19)
        Me.TextBox7.TabIndex = 11
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(72, 76)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(111, 19)
        Me.TextBox8.TabIndex = 12
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(211, 76)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(111, 19)
        Me.TextBox9.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(188, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "～"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "jklファイル"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "txtファイル"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(896, 306)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(110, 23)
        Me.Button4.TabIndex = 18
        Me.Button4.Text = "HTMLソースを開く"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "日時指定"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(687, 347)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 12)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "ＨＴＭＬ解析パターン"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(687, 648)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "結果"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(687, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 12)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "ＨＴＭＬソース"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 790)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "ホームページ"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(329, 74)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(88, 23)
        Me.Button5.TabIndex = 23
        Me.Button5.Text = "日時制限無し"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(578, 1)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(39, 23)
        Me.Button6.TabIndex = 24
        Me.Button6.Text = "参照"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(619, 1)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(39, 23)
        Me.Button7.TabIndex = 25
        Me.Button7.Text = "閲覧"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(619, 47)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(39, 23)
        Me.Button8.TabIndex = 26
        Me.Button8.Text = "閲覧"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(423, 74)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(78, 23)
        Me.Button9.TabIndex = 27
        Me.Button9.Text = "日時セット"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(506, 785)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(111, 23)
        Me.Button10.TabIndex = 28
        Me.Button10.Text = "ホームページにセット"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(619, 785)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(39, 23)
        Me.Button11.TabIndex = 29
        Me.Button11.Text = "新規"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(1248, 639)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(94, 23)
        Me.Button12.TabIndex = 30
        Me.Button12.Text = "デフォルトに戻す"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(586, 82)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 12)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "前"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(606, 79)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(31, 19)
        Me.TextBox5.TabIndex = 31
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(639, 82)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "秒"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(639, 104)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 12)
        Me.Label11.TabIndex = 36
        Me.Label11.Text = "秒"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(586, 104)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 12)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "後"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(606, 101)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(31, 19)
        Me.TextBox10.TabIndex = 34
        Me.TextBox10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(545, 82)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(43, 12)
        Me.Label13.TabIndex = 37
        Me.Label13.Text = "マージン"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(657, 324)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(21, 103)
        Me.Button13.TabIndex = 38
        Me.Button13.Text = "パタ｜ンテスト"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'TextBox11
        '
        Me.TextBox11.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox11.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox11.Location = New System.Drawing.Point(180, 148)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(476, 12)
        Me.TextBox11.TabIndex = 39
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fullpathtxt, Me.txt, Me.URL, Me.title, Me.fullpathjkl, Me.date_start, Me.date_end, Me.margin_start, Me.margin_end, Me.AD_count, Me.AorD, Me.timeshift})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Location = New System.Drawing.Point(0, 589)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.Size = New System.Drawing.Size(655, 190)
        Me.DataGridView1.TabIndex = 40
        '
        'fullpathtxt
        '
        Me.fullpathtxt.HeaderText = "fullpathtxt"
        Me.fullpathtxt.Name = "fullpathtxt"
        Me.fullpathtxt.ReadOnly = True
        Me.fullpathtxt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fullpathtxt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.fullpathtxt.Visible = False
        '
        'txt
        '
        Me.txt.HeaderText = "txt"
        Me.txt.Name = "txt"
        Me.txt.ReadOnly = True
        Me.txt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.txt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.txt.Width = 120
        '
        'URL
        '
        Me.URL.HeaderText = "URL"
        Me.URL.Name = "URL"
        Me.URL.ReadOnly = True
        Me.URL.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.URL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.URL.Visible = False
        '
        'title
        '
        Me.title.HeaderText = "タイトル"
        Me.title.Name = "title"
        Me.title.ReadOnly = True
        Me.title.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.title.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.title.Width = 410
        '
        'fullpathjkl
        '
        Me.fullpathjkl.HeaderText = "fullpathjkl"
        Me.fullpathjkl.Name = "fullpathjkl"
        Me.fullpathjkl.ReadOnly = True
        Me.fullpathjkl.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fullpathjkl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.fullpathjkl.Visible = False
        '
        'date_start
        '
        Me.date_start.HeaderText = "date_start"
        Me.date_start.Name = "date_start"
        Me.date_start.ReadOnly = True
        Me.date_start.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.date_start.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.date_start.Visible = False
        '
        'date_end
        '
        Me.date_end.HeaderText = "date_end"
        Me.date_end.Name = "date_end"
        Me.date_end.ReadOnly = True
        Me.date_end.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.date_end.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.date_end.Visible = False
        '
        'margin_start
        '
        Me.margin_start.HeaderText = "margin_start"
        Me.margin_start.Name = "margin_start"
        Me.margin_start.ReadOnly = True
        Me.margin_start.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.margin_start.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.margin_start.Visible = False
        '
        'margin_end
        '
        Me.margin_end.HeaderText = "margin_end"
        Me.margin_end.Name = "margin_end"
        Me.margin_end.ReadOnly = True
        Me.margin_end.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.margin_end.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.margin_end.Visible = False
        '
        'AD_count
        '
        Me.AD_count.HeaderText = "　"
        Me.AD_count.Name = "AD_count"
        Me.AD_count.ReadOnly = True
        Me.AD_count.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AD_count.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AD_count.Width = 35
        '
        'AorD
        '
        Me.AorD.HeaderText = "　"
        Me.AorD.Name = "AorD"
        Me.AorD.ReadOnly = True
        Me.AorD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AorD.Width = 35
        '
        'timeshift
        '
        Me.timeshift.HeaderText = "ｼﾌﾄ"
        Me.timeshift.Name = "timeshift"
        Me.timeshift.ReadOnly = True
        Me.timeshift.Width = 35
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.setpara})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(197, 26)
        '
        'setpara
        '
        Me.setpara.Name = "setpara"
        Me.setpara.Size = New System.Drawing.Size(196, 22)
        Me.setpara.Text = "パラメーターをセット"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 469)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(257, 12)
        Me.Label14.TabIndex = 42
        Me.Label14.Text = "2chレス　タイムシフト　　例（5秒遅らせる）： /livetx/,5"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(0, 484)
        Me.TextBox12.Multiline = True
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox12.Size = New System.Drawing.Size(655, 103)
        Me.TextBox12.TabIndex = 41
        Me.TextBox12.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(104, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(17, 12)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "秒"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(7, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 12)
        Me.Label16.TabIndex = 44
        Me.Label16.Text = "タイムシフト"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(72, 101)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(31, 19)
        Me.TextBox13.TabIndex = 43
        Me.TextBox13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(597, 465)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(59, 19)
        Me.Button14.TabIndex = 46
        Me.Button14.Text = "再取得"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(506, 465)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(85, 19)
        Me.Button15.TabIndex = 47
        Me.Button15.Text = "記録閲覧"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(127, 103)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(93, 16)
        Me.CheckBox1.TabIndex = 48
        Me.CheckBox1.Text = "自動的に推測"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(226, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(320, 12)
        Me.Label17.TabIndex = 49
        Me.Label17.Text = "（こちらの値が優先されます。リスト優先の場合は空白にしてください）"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(277, 465)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(64, 19)
        Me.Button16.TabIndex = 50
        Me.Button16.Text = "デフォルト"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1344, 815)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBox13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBoxLog)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1360, 852)
        Me.Name = "Form1"
        Me.Text = "Nicoj2Plus"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLog As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents setpara As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents fullpathtxt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents URL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents title As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fullpathjkl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents date_start As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents date_end As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents margin_start As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents margin_end As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AD_count As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AorD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents timeshift As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button16 As System.Windows.Forms.Button

End Class
