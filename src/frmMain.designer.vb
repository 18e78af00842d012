Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea20 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim ChartArea21 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend7 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea22 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend8 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea23 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend9 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.chtW = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chtA = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.lstW = New System.Windows.Forms.ListBox()
        Me.lstA = New System.Windows.Forms.ListBox()
        Me.lstC = New System.Windows.Forms.ListBox()
        Me.chtC = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.btnC = New System.Windows.Forms.Button()
        Me.gpbW = New System.Windows.Forms.GroupBox()
        Me.rdbTogetherOW = New System.Windows.Forms.RadioButton()
        Me.rdbTogetherWW = New System.Windows.Forms.RadioButton()
        Me.btnPutTogetherW = New System.Windows.Forms.Button()
        Me.btnPrintW = New System.Windows.Forms.Button()
        Me.btnPngSaveW = New System.Windows.Forms.Button()
        Me.btnCsvSaveW = New System.Windows.Forms.Button()
        Me.btnDelW = New System.Windows.Forms.Button()
        Me.btnAddW = New System.Windows.Forms.Button()
        Me.gpbA = New System.Windows.Forms.GroupBox()
        Me.rdbTogetherOA = New System.Windows.Forms.RadioButton()
        Me.rdbTogetherWA = New System.Windows.Forms.RadioButton()
        Me.btnPutTogetherA = New System.Windows.Forms.Button()
        Me.btnPrintA = New System.Windows.Forms.Button()
        Me.btnPngSaveA = New System.Windows.Forms.Button()
        Me.btnCsvSaveA = New System.Windows.Forms.Button()
        Me.btnDelA = New System.Windows.Forms.Button()
        Me.btnAddA = New System.Windows.Forms.Button()
        Me.gpbC = New System.Windows.Forms.GroupBox()
        Me.rdbTogetherOC = New System.Windows.Forms.RadioButton()
        Me.rdbTogetherWC = New System.Windows.Forms.RadioButton()
        Me.btnPutTogetherC = New System.Windows.Forms.Button()
        Me.btnCofs = New System.Windows.Forms.Button()
        Me.btnPrintC = New System.Windows.Forms.Button()
        Me.btnPngSaveC = New System.Windows.Forms.Button()
        Me.btnCsvSaveC = New System.Windows.Forms.Button()
        Me.btnDelC = New System.Windows.Forms.Button()
        Me.btnAddC = New System.Windows.Forms.Button()
        Me.lblWSer = New System.Windows.Forms.Label()
        Me.pgbW = New System.Windows.Forms.ProgressBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.lblWRange = New System.Windows.Forms.Label()
        Me.lblWTiten1 = New System.Windows.Forms.Label()
        Me.lblWStart = New System.Windows.Forms.Label()
        Me.lblWStop = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblAStop = New System.Windows.Forms.Label()
        Me.lblAStart = New System.Windows.Forms.Label()
        Me.lblATiten1 = New System.Windows.Forms.Label()
        Me.lblARange = New System.Windows.Forms.Label()
        Me.lblASer = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblCStop = New System.Windows.Forms.Label()
        Me.lblCStart = New System.Windows.Forms.Label()
        Me.lblCTiten1 = New System.Windows.Forms.Label()
        Me.lblCRange = New System.Windows.Forms.Label()
        Me.lblCSer = New System.Windows.Forms.Label()
        Me.pgbA = New System.Windows.Forms.ProgressBar()
        Me.pgbC = New System.Windows.Forms.ProgressBar()
        CType(Me.chtW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chtC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbW.SuspendLayout()
        Me.gpbA.SuspendLayout()
        Me.gpbC.SuspendLayout()
        Me.SuspendLayout()
        '
        'chtW
        '
        ChartArea20.Name = "ChartArea1"
        Me.chtW.ChartAreas.Add(ChartArea20)
        Legend7.Name = "Legend1"
        Me.chtW.Legends.Add(Legend7)
        Me.chtW.Location = New System.Drawing.Point(-1, 0)
        Me.chtW.Name = "chtW"
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series7.Legend = "Legend1"
        Series7.Name = "Series1"
        Me.chtW.Series.Add(Series7)
        Me.chtW.Size = New System.Drawing.Size(517, 150)
        Me.chtW.TabIndex = 0
        Me.chtW.Text = "Chart1"
        '
        'chtA
        '
        ChartArea21.Name = "ChartArea1"
        Me.chtA.ChartAreas.Add(ChartArea21)
        Legend8.Name = "Legend1"
        Me.chtA.Legends.Add(Legend8)
        Me.chtA.Location = New System.Drawing.Point(-1, 156)
        Me.chtA.Name = "chtA"
        Series8.ChartArea = "ChartArea1"
        Series8.Legend = "Legend1"
        Series8.Name = "Series1"
        Me.chtA.Series.Add(Series8)
        Me.chtA.Size = New System.Drawing.Size(517, 150)
        Me.chtA.TabIndex = 1
        Me.chtA.Text = "Chart2"
        '
        'lstW
        '
        Me.lstW.AllowDrop = True
        Me.lstW.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstW.FormattingEnabled = True
        Me.lstW.HorizontalScrollbar = True
        Me.lstW.ItemHeight = 16
        Me.lstW.Location = New System.Drawing.Point(524, 25)
        Me.lstW.Name = "lstW"
        Me.lstW.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstW.Size = New System.Drawing.Size(323, 116)
        Me.lstW.TabIndex = 2
        '
        'lstA
        '
        Me.lstA.AllowDrop = True
        Me.lstA.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstA.FormattingEnabled = True
        Me.lstA.HorizontalScrollbar = True
        Me.lstA.ItemHeight = 16
        Me.lstA.Location = New System.Drawing.Point(524, 179)
        Me.lstA.Name = "lstA"
        Me.lstA.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstA.Size = New System.Drawing.Size(323, 116)
        Me.lstA.TabIndex = 3
        '
        'lstC
        '
        Me.lstC.AllowDrop = True
        Me.lstC.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstC.FormattingEnabled = True
        Me.lstC.HorizontalScrollbar = True
        Me.lstC.ItemHeight = 16
        Me.lstC.Location = New System.Drawing.Point(524, 381)
        Me.lstC.Name = "lstC"
        Me.lstC.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstC.Size = New System.Drawing.Size(323, 116)
        Me.lstC.TabIndex = 12
        '
        'chtC
        '
        ChartArea22.Name = "ChartArea1"
        Me.chtC.ChartAreas.Add(ChartArea22)
        Legend9.Name = "Legend1"
        Me.chtC.Legends.Add(Legend9)
        Me.chtC.Location = New System.Drawing.Point(-1, 355)
        Me.chtC.Name = "chtC"
        Series9.ChartArea = "ChartArea1"
        Series9.Legend = "Legend1"
        Series9.Name = "Series1"
        Me.chtC.Series.Add(Series9)
        Me.chtC.Size = New System.Drawing.Size(517, 150)
        Me.chtC.TabIndex = 13
        Me.chtC.Text = "Chart2"
        '
        'btnC
        '
        Me.btnC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnC.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnC.Location = New System.Drawing.Point(263, 312)
        Me.btnC.Name = "btnC"
        Me.btnC.Size = New System.Drawing.Size(443, 37)
        Me.btnC.TabIndex = 14
        Me.btnC.Text = "水圧データと大気圧データを選択して下さい"
        Me.btnC.UseVisualStyleBackColor = True
        '
        'gpbW
        '
        Me.gpbW.Controls.Add(Me.rdbTogetherOW)
        Me.gpbW.Controls.Add(Me.rdbTogetherWW)
        Me.gpbW.Controls.Add(Me.btnPutTogetherW)
        Me.gpbW.Controls.Add(Me.btnPrintW)
        Me.gpbW.Controls.Add(Me.btnPngSaveW)
        Me.gpbW.Controls.Add(Me.btnCsvSaveW)
        Me.gpbW.Controls.Add(Me.btnDelW)
        Me.gpbW.Controls.Add(Me.btnAddW)
        Me.gpbW.Location = New System.Drawing.Point(853, 25)
        Me.gpbW.Name = "gpbW"
        Me.gpbW.Size = New System.Drawing.Size(146, 116)
        Me.gpbW.TabIndex = 17
        Me.gpbW.TabStop = False
        Me.gpbW.Text = "水圧ﾃﾞｰﾀ　　　　　　　　　(ctrl+ｸﾘｯｸで複数選択可)"
        '
        'rdbTogetherOW
        '
        Me.rdbTogetherOW.AutoSize = True
        Me.rdbTogetherOW.Location = New System.Drawing.Point(76, 90)
        Me.rdbTogetherOW.Name = "rdbTogetherOW"
        Me.rdbTogetherOW.Size = New System.Drawing.Size(47, 16)
        Me.rdbTogetherOW.TabIndex = 32
        Me.rdbTogetherOW.Text = "温度"
        Me.rdbTogetherOW.UseVisualStyleBackColor = True
        Me.rdbTogetherOW.Visible = False
        '
        'rdbTogetherWW
        '
        Me.rdbTogetherWW.AutoSize = True
        Me.rdbTogetherWW.Checked = True
        Me.rdbTogetherWW.Location = New System.Drawing.Point(19, 90)
        Me.rdbTogetherWW.Name = "rdbTogetherWW"
        Me.rdbTogetherWW.Size = New System.Drawing.Size(47, 16)
        Me.rdbTogetherWW.TabIndex = 31
        Me.rdbTogetherWW.TabStop = True
        Me.rdbTogetherWW.Text = "水圧"
        Me.rdbTogetherWW.UseVisualStyleBackColor = True
        Me.rdbTogetherWW.Visible = False
        '
        'btnPutTogetherW
        '
        Me.btnPutTogetherW.Location = New System.Drawing.Point(6, 28)
        Me.btnPutTogetherW.Name = "btnPutTogetherW"
        Me.btnPutTogetherW.Size = New System.Drawing.Size(134, 56)
        Me.btnPutTogetherW.TabIndex = 30
        Me.btnPutTogetherW.Text = "複数のデータを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1つの表にまとめて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "csv保存"
        Me.btnPutTogetherW.UseVisualStyleBackColor = True
        Me.btnPutTogetherW.Visible = False
        '
        'btnPrintW
        '
        Me.btnPrintW.Location = New System.Drawing.Point(74, 87)
        Me.btnPrintW.Name = "btnPrintW"
        Me.btnPrintW.Size = New System.Drawing.Size(62, 23)
        Me.btnPrintW.TabIndex = 20
        Me.btnPrintW.Text = "印刷"
        Me.btnPrintW.UseVisualStyleBackColor = True
        '
        'btnPngSaveW
        '
        Me.btnPngSaveW.Location = New System.Drawing.Point(74, 56)
        Me.btnPngSaveW.Name = "btnPngSaveW"
        Me.btnPngSaveW.Size = New System.Drawing.Size(62, 23)
        Me.btnPngSaveW.TabIndex = 19
        Me.btnPngSaveW.Text = "画像保存"
        Me.btnPngSaveW.UseVisualStyleBackColor = True
        '
        'btnCsvSaveW
        '
        Me.btnCsvSaveW.Location = New System.Drawing.Point(74, 27)
        Me.btnCsvSaveW.Name = "btnCsvSaveW"
        Me.btnCsvSaveW.Size = New System.Drawing.Size(62, 23)
        Me.btnCsvSaveW.TabIndex = 18
        Me.btnCsvSaveW.Text = "csv保存"
        Me.btnCsvSaveW.UseVisualStyleBackColor = True
        '
        'btnDelW
        '
        Me.btnDelW.Location = New System.Drawing.Point(6, 56)
        Me.btnDelW.Name = "btnDelW"
        Me.btnDelW.Size = New System.Drawing.Size(62, 23)
        Me.btnDelW.TabIndex = 17
        Me.btnDelW.Text = "削除"
        Me.btnDelW.UseVisualStyleBackColor = True
        '
        'btnAddW
        '
        Me.btnAddW.Location = New System.Drawing.Point(6, 28)
        Me.btnAddW.Name = "btnAddW"
        Me.btnAddW.Size = New System.Drawing.Size(62, 22)
        Me.btnAddW.TabIndex = 16
        Me.btnAddW.Text = "追加"
        Me.btnAddW.UseVisualStyleBackColor = True
        '
        'gpbA
        '
        Me.gpbA.Controls.Add(Me.rdbTogetherOA)
        Me.gpbA.Controls.Add(Me.rdbTogetherWA)
        Me.gpbA.Controls.Add(Me.btnPutTogetherA)
        Me.gpbA.Controls.Add(Me.btnPrintA)
        Me.gpbA.Controls.Add(Me.btnPngSaveA)
        Me.gpbA.Controls.Add(Me.btnCsvSaveA)
        Me.gpbA.Controls.Add(Me.btnDelA)
        Me.gpbA.Controls.Add(Me.btnAddA)
        Me.gpbA.Location = New System.Drawing.Point(853, 179)
        Me.gpbA.Name = "gpbA"
        Me.gpbA.Size = New System.Drawing.Size(146, 116)
        Me.gpbA.TabIndex = 18
        Me.gpbA.TabStop = False
        Me.gpbA.Text = "大気圧ﾃﾞｰﾀ　　　　　　　　(ctrl+ｸﾘｯｸで複数選択可)"
        '
        'rdbTogetherOA
        '
        Me.rdbTogetherOA.AutoSize = True
        Me.rdbTogetherOA.Location = New System.Drawing.Point(78, 90)
        Me.rdbTogetherOA.Name = "rdbTogetherOA"
        Me.rdbTogetherOA.Size = New System.Drawing.Size(47, 16)
        Me.rdbTogetherOA.TabIndex = 29
        Me.rdbTogetherOA.Text = "温度"
        Me.rdbTogetherOA.UseVisualStyleBackColor = True
        Me.rdbTogetherOA.Visible = False
        '
        'rdbTogetherWA
        '
        Me.rdbTogetherWA.AutoSize = True
        Me.rdbTogetherWA.Checked = True
        Me.rdbTogetherWA.Location = New System.Drawing.Point(19, 90)
        Me.rdbTogetherWA.Name = "rdbTogetherWA"
        Me.rdbTogetherWA.Size = New System.Drawing.Size(59, 16)
        Me.rdbTogetherWA.TabIndex = 28
        Me.rdbTogetherWA.TabStop = True
        Me.rdbTogetherWA.Text = "大気圧"
        Me.rdbTogetherWA.UseVisualStyleBackColor = True
        Me.rdbTogetherWA.Visible = False
        '
        'btnPutTogetherA
        '
        Me.btnPutTogetherA.Location = New System.Drawing.Point(6, 29)
        Me.btnPutTogetherA.Name = "btnPutTogetherA"
        Me.btnPutTogetherA.Size = New System.Drawing.Size(134, 55)
        Me.btnPutTogetherA.TabIndex = 27
        Me.btnPutTogetherA.Text = "複数のデータを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1つの表にまとめて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "csv保存"
        Me.btnPutTogetherA.UseVisualStyleBackColor = True
        Me.btnPutTogetherA.Visible = False
        '
        'btnPrintA
        '
        Me.btnPrintA.Location = New System.Drawing.Point(74, 87)
        Me.btnPrintA.Name = "btnPrintA"
        Me.btnPrintA.Size = New System.Drawing.Size(62, 23)
        Me.btnPrintA.TabIndex = 21
        Me.btnPrintA.Text = "印刷"
        Me.btnPrintA.UseVisualStyleBackColor = True
        '
        'btnPngSaveA
        '
        Me.btnPngSaveA.Location = New System.Drawing.Point(74, 58)
        Me.btnPngSaveA.Name = "btnPngSaveA"
        Me.btnPngSaveA.Size = New System.Drawing.Size(62, 23)
        Me.btnPngSaveA.TabIndex = 19
        Me.btnPngSaveA.Text = "画像保存"
        Me.btnPngSaveA.UseVisualStyleBackColor = True
        '
        'btnCsvSaveA
        '
        Me.btnCsvSaveA.Location = New System.Drawing.Point(74, 29)
        Me.btnCsvSaveA.Name = "btnCsvSaveA"
        Me.btnCsvSaveA.Size = New System.Drawing.Size(62, 23)
        Me.btnCsvSaveA.TabIndex = 18
        Me.btnCsvSaveA.Text = "csv保存"
        Me.btnCsvSaveA.UseVisualStyleBackColor = True
        '
        'btnDelA
        '
        Me.btnDelA.Location = New System.Drawing.Point(6, 58)
        Me.btnDelA.Name = "btnDelA"
        Me.btnDelA.Size = New System.Drawing.Size(62, 23)
        Me.btnDelA.TabIndex = 17
        Me.btnDelA.Text = "削除"
        Me.btnDelA.UseVisualStyleBackColor = True
        '
        'btnAddA
        '
        Me.btnAddA.Location = New System.Drawing.Point(6, 29)
        Me.btnAddA.Name = "btnAddA"
        Me.btnAddA.Size = New System.Drawing.Size(62, 23)
        Me.btnAddA.TabIndex = 16
        Me.btnAddA.Text = "追加"
        Me.btnAddA.UseVisualStyleBackColor = True
        '
        'gpbC
        '
        Me.gpbC.Controls.Add(Me.rdbTogetherOC)
        Me.gpbC.Controls.Add(Me.rdbTogetherWC)
        Me.gpbC.Controls.Add(Me.btnPutTogetherC)
        Me.gpbC.Controls.Add(Me.btnCofs)
        Me.gpbC.Controls.Add(Me.btnPrintC)
        Me.gpbC.Controls.Add(Me.btnPngSaveC)
        Me.gpbC.Controls.Add(Me.btnCsvSaveC)
        Me.gpbC.Controls.Add(Me.btnDelC)
        Me.gpbC.Controls.Add(Me.btnAddC)
        Me.gpbC.Location = New System.Drawing.Point(853, 381)
        Me.gpbC.Name = "gpbC"
        Me.gpbC.Size = New System.Drawing.Size(146, 124)
        Me.gpbC.TabIndex = 19
        Me.gpbC.TabStop = False
        Me.gpbC.Text = "補正後ﾃﾞｰﾀ　　　　　　　　(ctrl+ｸﾘｯｸで複数選択可)"
        '
        'rdbTogetherOC
        '
        Me.rdbTogetherOC.AutoSize = True
        Me.rdbTogetherOC.Location = New System.Drawing.Point(78, 92)
        Me.rdbTogetherOC.Name = "rdbTogetherOC"
        Me.rdbTogetherOC.Size = New System.Drawing.Size(47, 16)
        Me.rdbTogetherOC.TabIndex = 26
        Me.rdbTogetherOC.Text = "温度"
        Me.rdbTogetherOC.UseVisualStyleBackColor = True
        Me.rdbTogetherOC.Visible = False
        '
        'rdbTogetherWC
        '
        Me.rdbTogetherWC.AutoSize = True
        Me.rdbTogetherWC.Checked = True
        Me.rdbTogetherWC.Location = New System.Drawing.Point(19, 92)
        Me.rdbTogetherWC.Name = "rdbTogetherWC"
        Me.rdbTogetherWC.Size = New System.Drawing.Size(47, 16)
        Me.rdbTogetherWC.TabIndex = 25
        Me.rdbTogetherWC.TabStop = True
        Me.rdbTogetherWC.Text = "水位"
        Me.rdbTogetherWC.UseVisualStyleBackColor = True
        Me.rdbTogetherWC.Visible = False
        '
        'btnPutTogetherC
        '
        Me.btnPutTogetherC.Location = New System.Drawing.Point(6, 26)
        Me.btnPutTogetherC.Name = "btnPutTogetherC"
        Me.btnPutTogetherC.Size = New System.Drawing.Size(134, 52)
        Me.btnPutTogetherC.TabIndex = 24
        Me.btnPutTogetherC.Text = "複数のデータを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1つの表にまとめて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "csv保存"
        Me.btnPutTogetherC.UseVisualStyleBackColor = True
        Me.btnPutTogetherC.Visible = False
        '
        'btnCofs
        '
        Me.btnCofs.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCofs.Location = New System.Drawing.Point(6, 81)
        Me.btnCofs.Name = "btnCofs"
        Me.btnCofs.Size = New System.Drawing.Size(62, 37)
        Me.btnCofs.TabIndex = 23
        Me.btnCofs.Text = "水位ｵﾌｾｯﾄ"
        Me.btnCofs.UseVisualStyleBackColor = True
        '
        'btnPrintC
        '
        Me.btnPrintC.Location = New System.Drawing.Point(74, 81)
        Me.btnPrintC.Name = "btnPrintC"
        Me.btnPrintC.Size = New System.Drawing.Size(62, 23)
        Me.btnPrintC.TabIndex = 22
        Me.btnPrintC.Text = "印刷"
        Me.btnPrintC.UseVisualStyleBackColor = True
        '
        'btnPngSaveC
        '
        Me.btnPngSaveC.Location = New System.Drawing.Point(74, 52)
        Me.btnPngSaveC.Name = "btnPngSaveC"
        Me.btnPngSaveC.Size = New System.Drawing.Size(62, 23)
        Me.btnPngSaveC.TabIndex = 19
        Me.btnPngSaveC.Text = "画像保存"
        Me.btnPngSaveC.UseVisualStyleBackColor = True
        '
        'btnCsvSaveC
        '
        Me.btnCsvSaveC.Location = New System.Drawing.Point(74, 23)
        Me.btnCsvSaveC.Name = "btnCsvSaveC"
        Me.btnCsvSaveC.Size = New System.Drawing.Size(62, 23)
        Me.btnCsvSaveC.TabIndex = 18
        Me.btnCsvSaveC.Text = "csv保存"
        Me.btnCsvSaveC.UseVisualStyleBackColor = True
        '
        'btnDelC
        '
        Me.btnDelC.Location = New System.Drawing.Point(6, 52)
        Me.btnDelC.Name = "btnDelC"
        Me.btnDelC.Size = New System.Drawing.Size(62, 23)
        Me.btnDelC.TabIndex = 17
        Me.btnDelC.Text = "削除"
        Me.btnDelC.UseVisualStyleBackColor = True
        '
        'btnAddC
        '
        Me.btnAddC.Location = New System.Drawing.Point(6, 23)
        Me.btnAddC.Name = "btnAddC"
        Me.btnAddC.Size = New System.Drawing.Size(62, 23)
        Me.btnAddC.TabIndex = 16
        Me.btnAddC.Text = "追加"
        Me.btnAddC.UseVisualStyleBackColor = True
        '
        'lblWSer
        '
        Me.lblWSer.AutoSize = True
        Me.lblWSer.Location = New System.Drawing.Point(522, 9)
        Me.lblWSer.Name = "lblWSer"
        Me.lblWSer.Size = New System.Drawing.Size(53, 12)
        Me.lblWSer.TabIndex = 21
        Me.lblWSer.Text = "製造番号"
        '
        'pgbW
        '
        Me.pgbW.Location = New System.Drawing.Point(59, 43)
        Me.pgbW.Name = "pgbW"
        Me.pgbW.Size = New System.Drawing.Size(329, 53)
        Me.pgbW.TabIndex = 24
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'lblWRange
        '
        Me.lblWRange.AutoSize = True
        Me.lblWRange.Location = New System.Drawing.Point(593, 9)
        Me.lblWRange.Name = "lblWRange"
        Me.lblWRange.Size = New System.Drawing.Size(37, 12)
        Me.lblWRange.TabIndex = 25
        Me.lblWRange.Text = "レンジ "
        '
        'lblWTiten1
        '
        Me.lblWTiten1.AutoSize = True
        Me.lblWTiten1.Location = New System.Drawing.Point(644, 9)
        Me.lblWTiten1.Name = "lblWTiten1"
        Me.lblWTiten1.Size = New System.Drawing.Size(61, 12)
        Me.lblWTiten1.TabIndex = 26
        Me.lblWTiten1.Text = "地点１情報"
        '
        'lblWStart
        '
        Me.lblWStart.AutoSize = True
        Me.lblWStart.Location = New System.Drawing.Point(723, 9)
        Me.lblWStart.Name = "lblWStart"
        Me.lblWStart.Size = New System.Drawing.Size(57, 12)
        Me.lblWStart.TabIndex = 27
        Me.lblWStart.Text = "測定開始 "
        '
        'lblWStop
        '
        Me.lblWStop.AutoSize = True
        Me.lblWStop.Location = New System.Drawing.Point(794, 9)
        Me.lblWStop.Name = "lblWStop"
        Me.lblWStop.Size = New System.Drawing.Size(53, 12)
        Me.lblWStop.TabIndex = 28
        Me.lblWStop.Text = "測定停止"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(573, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "┃"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(626, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "┃"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(706, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 12)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "┃"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(776, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "～"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(776, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "～"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(706, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "┃"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(626, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "┃"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(573, 164)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 12)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "┃"
        '
        'lblAStop
        '
        Me.lblAStop.AutoSize = True
        Me.lblAStop.Location = New System.Drawing.Point(794, 164)
        Me.lblAStop.Name = "lblAStop"
        Me.lblAStop.Size = New System.Drawing.Size(53, 12)
        Me.lblAStop.TabIndex = 37
        Me.lblAStop.Text = "測定停止"
        '
        'lblAStart
        '
        Me.lblAStart.AutoSize = True
        Me.lblAStart.Location = New System.Drawing.Point(723, 164)
        Me.lblAStart.Name = "lblAStart"
        Me.lblAStart.Size = New System.Drawing.Size(57, 12)
        Me.lblAStart.TabIndex = 36
        Me.lblAStart.Text = "測定開始 "
        '
        'lblATiten1
        '
        Me.lblATiten1.AutoSize = True
        Me.lblATiten1.Location = New System.Drawing.Point(644, 164)
        Me.lblATiten1.Name = "lblATiten1"
        Me.lblATiten1.Size = New System.Drawing.Size(61, 12)
        Me.lblATiten1.TabIndex = 35
        Me.lblATiten1.Text = "地点１情報"
        '
        'lblARange
        '
        Me.lblARange.AutoSize = True
        Me.lblARange.Location = New System.Drawing.Point(593, 164)
        Me.lblARange.Name = "lblARange"
        Me.lblARange.Size = New System.Drawing.Size(37, 12)
        Me.lblARange.TabIndex = 34
        Me.lblARange.Text = "レンジ "
        '
        'lblASer
        '
        Me.lblASer.AutoSize = True
        Me.lblASer.Location = New System.Drawing.Point(522, 164)
        Me.lblASer.Name = "lblASer"
        Me.lblASer.Size = New System.Drawing.Size(53, 12)
        Me.lblASer.TabIndex = 33
        Me.lblASer.Text = "製造番号"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(776, 367)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(17, 12)
        Me.Label14.TabIndex = 50
        Me.Label14.Text = "～"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(706, 366)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(17, 12)
        Me.Label15.TabIndex = 49
        Me.Label15.Text = "┃"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(626, 367)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(17, 12)
        Me.Label16.TabIndex = 48
        Me.Label16.Text = "┃"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(573, 367)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(17, 12)
        Me.Label17.TabIndex = 47
        Me.Label17.Text = "┃"
        '
        'lblCStop
        '
        Me.lblCStop.AutoSize = True
        Me.lblCStop.Location = New System.Drawing.Point(794, 367)
        Me.lblCStop.Name = "lblCStop"
        Me.lblCStop.Size = New System.Drawing.Size(53, 12)
        Me.lblCStop.TabIndex = 46
        Me.lblCStop.Text = "測定停止"
        '
        'lblCStart
        '
        Me.lblCStart.AutoSize = True
        Me.lblCStart.Location = New System.Drawing.Point(723, 367)
        Me.lblCStart.Name = "lblCStart"
        Me.lblCStart.Size = New System.Drawing.Size(57, 12)
        Me.lblCStart.TabIndex = 45
        Me.lblCStart.Text = "測定開始 "
        '
        'lblCTiten1
        '
        Me.lblCTiten1.AutoSize = True
        Me.lblCTiten1.Location = New System.Drawing.Point(644, 367)
        Me.lblCTiten1.Name = "lblCTiten1"
        Me.lblCTiten1.Size = New System.Drawing.Size(61, 12)
        Me.lblCTiten1.TabIndex = 44
        Me.lblCTiten1.Text = "地点１情報"
        '
        'lblCRange
        '
        Me.lblCRange.AutoSize = True
        Me.lblCRange.Location = New System.Drawing.Point(593, 367)
        Me.lblCRange.Name = "lblCRange"
        Me.lblCRange.Size = New System.Drawing.Size(37, 12)
        Me.lblCRange.TabIndex = 43
        Me.lblCRange.Text = "レンジ "
        '
        'lblCSer
        '
        Me.lblCSer.AutoSize = True
        Me.lblCSer.Location = New System.Drawing.Point(522, 367)
        Me.lblCSer.Name = "lblCSer"
        Me.lblCSer.Size = New System.Drawing.Size(53, 12)
        Me.lblCSer.TabIndex = 42
        Me.lblCSer.Text = "製造番号"
        '
        'pgbA
        '
        Me.pgbA.Location = New System.Drawing.Point(59, 199)
        Me.pgbA.Name = "pgbA"
        Me.pgbA.Size = New System.Drawing.Size(329, 53)
        Me.pgbA.TabIndex = 51
        '
        'pgbC
        '
        Me.pgbC.Location = New System.Drawing.Point(59, 397)
        Me.pgbC.Name = "pgbC"
        Me.pgbC.Size = New System.Drawing.Size(329, 53)
        Me.pgbC.TabIndex = 52
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1007, 514)
        Me.Controls.Add(Me.lstW)
        Me.Controls.Add(Me.pgbC)
        Me.Controls.Add(Me.pgbA)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblCStop)
        Me.Controls.Add(Me.lblCStart)
        Me.Controls.Add(Me.lblCTiten1)
        Me.Controls.Add(Me.lblCRange)
        Me.Controls.Add(Me.lblCSer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblAStop)
        Me.Controls.Add(Me.lblAStart)
        Me.Controls.Add(Me.lblATiten1)
        Me.Controls.Add(Me.lblARange)
        Me.Controls.Add(Me.lblASer)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblWStop)
        Me.Controls.Add(Me.lblWStart)
        Me.Controls.Add(Me.lblWTiten1)
        Me.Controls.Add(Me.lblWRange)
        Me.Controls.Add(Me.pgbW)
        Me.Controls.Add(Me.lblWSer)
        Me.Controls.Add(Me.gpbC)
        Me.Controls.Add(Me.gpbA)
        Me.Controls.Add(Me.gpbW)
        Me.Controls.Add(Me.btnC)
        Me.Controls.Add(Me.chtC)
        Me.Controls.Add(Me.lstC)
        Me.Controls.Add(Me.lstA)
        Me.Controls.Add(Me.chtA)
        Me.Controls.Add(Me.chtW)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.chtW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chtC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbW.ResumeLayout(False)
        Me.gpbW.PerformLayout()
        Me.gpbA.ResumeLayout(False)
        Me.gpbA.PerformLayout()
        Me.gpbC.ResumeLayout(False)
        Me.gpbC.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
