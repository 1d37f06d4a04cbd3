<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbPrinter = New LanmeRen.RalroNor
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optSort3 = New System.Windows.Forms.RadioButton
        Me.optSort2 = New System.Windows.Forms.RadioButton
        Me.optSort1 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optSort25 = New System.Windows.Forms.RadioButton
        Me.optSort24 = New System.Windows.Forms.RadioButton
        Me.optSort23 = New System.Windows.Forms.RadioButton
        Me.optSort22 = New System.Windows.Forms.RadioButton
        Me.optSort21 = New System.Windows.Forms.RadioButton
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbPrinter)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(397, 67)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "印刷に使用するプリンタ"
        '
        'cmbPrinter
        '
        Me.cmbPrinter.BackColor = System.Drawing.Color.White
        Me.cmbPrinter.FormattingEnabled = True
        Me.cmbPrinter.Location = New System.Drawing.Point(6, 28)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbPrinter.OutBackColor = System.Drawing.Color.White
        Me.cmbPrinter.Size = New System.Drawing.Size(353, 23)
        Me.cmbPrinter.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optSort3)
        Me.GroupBox2.Controls.Add(Me.optSort2)
        Me.GroupBox2.Controls.Add(Me.optSort1)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 124)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(397, 112)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "未収一覧の発行順"
        '
        'optSort3
        '
        Me.optSort3.AutoSize = True
        Me.optSort3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort3.Location = New System.Drawing.Point(16, 75)
        Me.optSort3.Name = "optSort3"
        Me.optSort3.Size = New System.Drawing.Size(85, 19)
        Me.optSort3.TabIndex = 13
        Me.optSort3.Text = "未収金額"
        Me.optSort3.UseVisualStyleBackColor = True
        '
        'optSort2
        '
        Me.optSort2.AutoSize = True
        Me.optSort2.Checked = True
        Me.optSort2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort2.Location = New System.Drawing.Point(16, 50)
        Me.optSort2.Name = "optSort2"
        Me.optSort2.Size = New System.Drawing.Size(55, 19)
        Me.optSort2.TabIndex = 12
        Me.optSort2.TabStop = True
        Me.optSort2.Text = "氏名"
        Me.optSort2.UseVisualStyleBackColor = True
        '
        'optSort1
        '
        Me.optSort1.AutoSize = True
        Me.optSort1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort1.Location = New System.Drawing.Point(16, 25)
        Me.optSort1.Name = "optSort1"
        Me.optSort1.Size = New System.Drawing.Size(85, 19)
        Me.optSort1.TabIndex = 11
        Me.optSort1.Text = "患者番号"
        Me.optSort1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(369, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "この画面で初期値を指定します。発行画面で変更可能です。"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optSort25)
        Me.GroupBox3.Controls.Add(Me.optSort24)
        Me.GroupBox3.Controls.Add(Me.optSort23)
        Me.GroupBox3.Controls.Add(Me.optSort22)
        Me.GroupBox3.Controls.Add(Me.optSort21)
        Me.GroupBox3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 255)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(397, 153)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "未収一覧(個人内訳)の発行順"
        Me.GroupBox3.Visible = False
        '
        'optSort25
        '
        Me.optSort25.AutoSize = True
        Me.optSort25.Checked = True
        Me.optSort25.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort25.Location = New System.Drawing.Point(16, 128)
        Me.optSort25.Name = "optSort25"
        Me.optSort25.Size = New System.Drawing.Size(169, 19)
        Me.optSort25.TabIndex = 25
        Me.optSort25.TabStop = True
        Me.optSort25.Text = "外来/入院>保険>氏名"
        Me.optSort25.UseVisualStyleBackColor = True
        '
        'optSort24
        '
        Me.optSort24.AutoSize = True
        Me.optSort24.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort24.Location = New System.Drawing.Point(16, 100)
        Me.optSort24.Name = "optSort24"
        Me.optSort24.Size = New System.Drawing.Size(199, 19)
        Me.optSort24.TabIndex = 24
        Me.optSort24.Text = "外来/入院>保険>患者番号"
        Me.optSort24.UseVisualStyleBackColor = True
        '
        'optSort23
        '
        Me.optSort23.AutoSize = True
        Me.optSort23.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort23.Location = New System.Drawing.Point(16, 75)
        Me.optSort23.Name = "optSort23"
        Me.optSort23.Size = New System.Drawing.Size(85, 19)
        Me.optSort23.TabIndex = 23
        Me.optSort23.Text = "未収金額"
        Me.optSort23.UseVisualStyleBackColor = True
        '
        'optSort22
        '
        Me.optSort22.AutoSize = True
        Me.optSort22.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort22.Location = New System.Drawing.Point(16, 50)
        Me.optSort22.Name = "optSort22"
        Me.optSort22.Size = New System.Drawing.Size(55, 19)
        Me.optSort22.TabIndex = 22
        Me.optSort22.Text = "氏名"
        Me.optSort22.UseVisualStyleBackColor = True
        '
        'optSort21
        '
        Me.optSort21.AutoSize = True
        Me.optSort21.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optSort21.Location = New System.Drawing.Point(16, 25)
        Me.optSort21.Name = "optSort21"
        Me.optSort21.Size = New System.Drawing.Size(85, 19)
        Me.optSort21.TabIndex = 21
        Me.optSort21.Text = "患者番号"
        Me.optSort21.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(427, 46)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(105, 43)
        Me.cmdSave.TabIndex = 40
        Me.cmdSave.Text = "保存(&S)"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(427, 112)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 43)
        Me.cmdCancel.TabIndex = 41
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(545, 418)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ORCA未収金 - オプション"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbPrinter As LanmeRen.RalroNor
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optSort3 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort2 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optSort23 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort22 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort21 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort25 As System.Windows.Forms.RadioButton
    Friend WithEvents optSort24 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
