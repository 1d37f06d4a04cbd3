<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuORCASetting = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAccessDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHokenKubun = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.dtpKijyun = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.optAll = New System.Windows.Forms.RadioButton
        Me.optGairai = New System.Windows.Forms.RadioButton
        Me.optNyuin = New System.Windows.Forms.RadioButton
        Me.optSort1 = New System.Windows.Forms.RadioButton
        Me.optSort2 = New System.Windows.Forms.RadioButton
        Me.optSort3 = New System.Windows.Forms.RadioButton
        Me.chkKanyukin = New System.Windows.Forms.CheckBox
        Me.cmdSyukei = New System.Windows.Forms.Button
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.dgvList = New System.Windows.Forms.DataGridView
        Me.colKanjyaCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colGainyuu = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSeikyuDay = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colHokenSyurui = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSyukeiKubun = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSeikyu = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNyukin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colJihiNyukin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colHokenNyukin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colMisyuu = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.XlsReportCtrl1 = New VBReport.XlsReportCtrl.XlsReportCtrl
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOption, Me.mnuORCASetting, Me.mnuAccessDB, Me.mnuHokenKubun, Me.mnuUpdate, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(984, 26)
        Me.MenuStrip1.TabIndex = 0
        '
        'mnuOption
        '
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.Text = "オプション(&O)"
        '
        'mnuORCASetting
        '
        Me.mnuORCASetting.Name = "mnuORCASetting"
        Me.mnuORCASetting.Text = "ORCA接続設定(&C)"
        '
        'mnuAccessDB
        '
        Me.mnuAccessDB.Name = "mnuAccessDB"
        Me.mnuAccessDB.Text = "作業用データ設定(&D)"
        '
        'mnuHokenKubun
        '
        Me.mnuHokenKubun.Name = "mnuHokenKubun"
        Me.mnuHokenKubun.Text = "保険区分マスタ(&H)"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Text = "最新版に更新(&U)"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "終了(&X)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtpFrom)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtpTo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 60)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "期間"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dtpKijyun)
        Me.GroupBox2.Location = New System.Drawing.Point(350, 35)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(170, 60)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "基準日"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optAll)
        Me.GroupBox3.Controls.Add(Me.optGairai)
        Me.GroupBox3.Controls.Add(Me.optNyuin)
        Me.GroupBox3.Controls.Add(Me.chkKanyukin)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 100)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(508, 52)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "区分"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optSort1)
        Me.GroupBox4.Controls.Add(Me.optSort2)
        Me.GroupBox4.Controls.Add(Me.optSort3)
        Me.GroupBox4.Location = New System.Drawing.Point(530, 35)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(230, 117)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "発行順"
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "yyyy/MM/dd"
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(10, 24)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(140, 22)
        Me.dtpFrom.TabIndex = 2
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = "yyyy/MM/dd"
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(180, 24)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(140, 22)
        Me.dtpTo.TabIndex = 3
        '
        'dtpKijyun
        '
        Me.dtpKijyun.CustomFormat = "yyyy/MM/dd"
        Me.dtpKijyun.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpKijyun.Location = New System.Drawing.Point(10, 24)
        Me.dtpKijyun.Name = "dtpKijyun"
        Me.dtpKijyun.Size = New System.Drawing.Size(140, 22)
        Me.dtpKijyun.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(155, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "～"
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Checked = True
        Me.optAll.Location = New System.Drawing.Point(16, 22)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(60, 19)
        Me.optAll.TabIndex = 11
        Me.optAll.TabStop = True
        Me.optAll.Text = "全て"
        Me.optAll.UseVisualStyleBackColor = True
        '
        'optGairai
        '
        Me.optGairai.AutoSize = True
        Me.optGairai.Location = New System.Drawing.Point(86, 22)
        Me.optGairai.Name = "optGairai"
        Me.optGairai.Size = New System.Drawing.Size(60, 19)
        Me.optGairai.TabIndex = 12
        Me.optGairai.Text = "外来"
        Me.optGairai.UseVisualStyleBackColor = True
        '
        'optNyuin
        '
        Me.optNyuin.AutoSize = True
        Me.optNyuin.Location = New System.Drawing.Point(156, 22)
        Me.optNyuin.Name = "optNyuin"
        Me.optNyuin.Size = New System.Drawing.Size(60, 19)
        Me.optNyuin.TabIndex = 13
        Me.optNyuin.Text = "入院"
        Me.optNyuin.UseVisualStyleBackColor = True
        '
        'optSort1
        '
        Me.optSort1.AutoSize = True
        Me.optSort1.Location = New System.Drawing.Point(16, 22)
        Me.optSort1.Name = "optSort1"
        Me.optSort1.Size = New System.Drawing.Size(100, 19)
        Me.optSort1.TabIndex = 21
        Me.optSort1.Text = "患者番号"
        Me.optSort1.UseVisualStyleBackColor = True
        '
        'optSort2
        '
        Me.optSort2.AutoSize = True
        Me.optSort2.Location = New System.Drawing.Point(16, 47)
        Me.optSort2.Name = "optSort2"
        Me.optSort2.Size = New System.Drawing.Size(180, 19)
        Me.optSort2.TabIndex = 22
        Me.optSort2.Text = "氏名 (フリガナ順)"
        Me.optSort2.UseVisualStyleBackColor = True
        '
        'optSort3
        '
        Me.optSort3.AutoSize = True
        Me.optSort3.Location = New System.Drawing.Point(16, 72)
        Me.optSort3.Name = "optSort3"
        Me.optSort3.Size = New System.Drawing.Size(180, 19)
        Me.optSort3.TabIndex = 23
        Me.optSort3.Text = "未収金額 (大きい順)"
        Me.optSort3.UseVisualStyleBackColor = True
        '
        'chkKanyukin
        '
        Me.chkKanyukin.AutoSize = True
        Me.chkKanyukin.Location = New System.Drawing.Point(250, 22)
        Me.chkKanyukin.Name = "chkKanyukin"
        Me.chkKanyukin.Size = New System.Drawing.Size(130, 19)
        Me.chkKanyukin.TabIndex = 14
        Me.chkKanyukin.Text = "過入金を除く"
        Me.chkKanyukin.UseVisualStyleBackColor = True
        '
        'cmdSyukei
        '
        Me.cmdSyukei.Location = New System.Drawing.Point(780, 40)
        Me.cmdSyukei.Name = "cmdSyukei"
        Me.cmdSyukei.Size = New System.Drawing.Size(130, 34)
        Me.cmdSyukei.TabIndex = 30
        Me.cmdSyukei.Text = "集計(&A)"
        Me.cmdSyukei.UseVisualStyleBackColor = True
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(780, 80)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(130, 34)
        Me.cmdPreview.TabIndex = 31
        Me.cmdPreview.Text = "プレビュー(&V)"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(780, 120)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(130, 34)
        Me.cmdPrint.TabIndex = 32
        Me.cmdPrint.Text = "印刷(&P)"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'dgvList
        '
        Me.dgvList.AllowUserToAddRows = False
        Me.dgvList.AllowUserToDeleteRows = False
        Me.dgvList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKanjyaCode, Me.colName, Me.colGainyuu, Me.colSeikyuDay, Me.colHokenSyurui, Me.colSyukeiKubun, Me.colSeikyu, Me.colNyukin, Me.colJihiNyukin, Me.colHokenNyukin, Me.colMisyuu})
        Me.dgvList.Location = New System.Drawing.Point(12, 160)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.ReadOnly = True
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(960, 440)
        Me.dgvList.TabIndex = 40
        '
        'DataGridViewCellStyle1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        '
        'colKanjyaCode
        '
        Me.colKanjyaCode.HeaderText = "患者番号"
        Me.colKanjyaCode.Name = "colKanjyaCode"
        Me.colKanjyaCode.ReadOnly = True
        Me.colKanjyaCode.Width = 80
        '
        'colName
        '
        Me.colName.HeaderText = "氏名"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Width = 130
        '
        'colGainyuu
        '
        Me.colGainyuu.HeaderText = "外来入院"
        Me.colGainyuu.Name = "colGainyuu"
        Me.colGainyuu.ReadOnly = True
        Me.colGainyuu.Width = 75
        '
        'colSeikyuDay
        '
        Me.colSeikyuDay.HeaderText = "請求日"
        Me.colSeikyuDay.Name = "colSeikyuDay"
        Me.colSeikyuDay.ReadOnly = True
        Me.colSeikyuDay.Width = 95
        '
        'colHokenSyurui
        '
        Me.colHokenSyurui.HeaderText = "保険種類"
        Me.colHokenSyurui.Name = "colHokenSyurui"
        Me.colHokenSyurui.ReadOnly = True
        Me.colHokenSyurui.Width = 120
        '
        'colSyukeiKubun
        '
        Me.colSyukeiKubun.HeaderText = "集計区分"
        Me.colSyukeiKubun.Name = "colSyukeiKubun"
        Me.colSyukeiKubun.ReadOnly = True
        Me.colSyukeiKubun.Width = 75
        '
        'colSeikyu
        '
        Me.colSeikyu.DefaultCellStyle = DataGridViewCellStyle1
        Me.colSeikyu.HeaderText = "請求金額"
        Me.colSeikyu.Name = "colSeikyu"
        Me.colSeikyu.ReadOnly = True
        Me.colSeikyu.Width = 85
        '
        'colNyukin
        '
        Me.colNyukin.DefaultCellStyle = DataGridViewCellStyle1
        Me.colNyukin.HeaderText = "入金額計"
        Me.colNyukin.Name = "colNyukin"
        Me.colNyukin.ReadOnly = True
        Me.colNyukin.Width = 85
        '
        'colJihiNyukin
        '
        Me.colJihiNyukin.DefaultCellStyle = DataGridViewCellStyle1
        Me.colJihiNyukin.HeaderText = "自費入金相当分"
        Me.colJihiNyukin.Name = "colJihiNyukin"
        Me.colJihiNyukin.ReadOnly = True
        Me.colJihiNyukin.Width = 110
        '
        'colHokenNyukin
        '
        Me.colHokenNyukin.DefaultCellStyle = DataGridViewCellStyle1
        Me.colHokenNyukin.HeaderText = "保険入金相当分"
        Me.colHokenNyukin.Name = "colHokenNyukin"
        Me.colHokenNyukin.ReadOnly = True
        Me.colHokenNyukin.Width = 110
        '
        'colMisyuu
        '
        Me.colMisyuu.DefaultCellStyle = DataGridViewCellStyle1
        Me.colMisyuu.HeaderText = "未収金額"
        Me.colMisyuu.Name = "colMisyuu"
        Me.colMisyuu.ReadOnly = True
        Me.colMisyuu.Width = 85
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 612)
        Me.Controls.Add(Me.dgvList)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.cmdSyukei)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ORCA未収金 - 未収一覧表"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuORCASetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAccessDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHokenKubun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpKijyun As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    Friend WithEvents optGairai As System.Windows.Forms.RadioButton
    Friend WithEvents optNyuin As System.Windows.Forms.RadioButton
    Friend WithEvents optSort1 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort2 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort3 As System.Windows.Forms.RadioButton
    Friend WithEvents chkKanyukin As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSyukei As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents colKanjyaCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGainyuu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeikyuDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHokenSyurui As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSyukeiKubun As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeikyu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNyukin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colJihiNyukin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHokenNyukin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMisyuu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XlsReportCtrl1 As VBReport.XlsReportCtrl.XlsReportCtrl
End Class
