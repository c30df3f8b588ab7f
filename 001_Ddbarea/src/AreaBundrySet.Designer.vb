<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AreaBundrySet
#Region "Windows フォーム デザイナで必要です。"
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents optType0 As System.Windows.Forms.RadioButton
    Public WithEvents optType1 As System.Windows.Forms.RadioButton
    Public WithEvents optType2 As System.Windows.Forms.RadioButton
    Public WithEvents chkClose As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtStartGyo As System.Windows.Forms.NumericUpDown
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtStartRetsu As System.Windows.Forms.NumericUpDown
    Public WithEvents chkZdata0 As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtIndexKeta As System.Windows.Forms.NumericUpDown
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents txtDataKeta As System.Windows.Forms.NumericUpDown
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.optType0 = New System.Windows.Forms.RadioButton()
        Me.optType1 = New System.Windows.Forms.RadioButton()
        Me.optType2 = New System.Windows.Forms.RadioButton()
        Me.chkClose = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStartGyo = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStartRetsu = New System.Windows.Forms.NumericUpDown()
        Me.chkZdata0 = New System.Windows.Forms.CheckBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIndexKeta = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDataKeta = New System.Windows.Forms.NumericUpDown()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.txtStartGyo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStartRetsu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIndexKeta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDataKeta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.optType0)
        Me.Frame1.Controls.Add(Me.optType1)
        Me.Frame1.Controls.Add(Me.optType2)
        Me.Frame1.Controls.Add(Me.chkClose)
        Me.Frame1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame1.Location = New System.Drawing.Point(12, 9)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(160, 120)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "作図形式"
        '
        'optType0
        '
        Me.optType0.Location = New System.Drawing.Point(12, 18)
        Me.optType0.Name = "optType0"
        Me.optType0.Size = New System.Drawing.Size(140, 20)
        Me.optType0.TabIndex = 0
        Me.optType0.Text = "線分"
        '
        'optType1
        '
        Me.optType1.Location = New System.Drawing.Point(12, 42)
        Me.optType1.Name = "optType1"
        Me.optType1.Size = New System.Drawing.Size(140, 20)
        Me.optType1.TabIndex = 1
        Me.optType1.Text = "ﾗｲﾄｳｪｲﾄﾎﾟﾘｺﾝ"
        '
        'optType2
        '
        Me.optType2.Location = New System.Drawing.Point(12, 66)
        Me.optType2.Name = "optType2"
        Me.optType2.Size = New System.Drawing.Size(140, 20)
        Me.optType2.TabIndex = 2
        Me.optType2.Text = "3Dﾎﾟﾘｺﾝ"
        '
        'chkClose
        '
        Me.chkClose.Location = New System.Drawing.Point(12, 92)
        Me.chkClose.Name = "chkClose"
        Me.chkClose.Size = New System.Drawing.Size(140, 20)
        Me.chkClose.TabIndex = 3
        Me.chkClose.Text = "閉合"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.txtStartGyo)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.txtStartRetsu)
        Me.Frame2.Controls.Add(Me.chkZdata0)
        Me.Frame2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame2.Location = New System.Drawing.Point(184, 9)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(180, 120)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "ﾃﾞｰﾀ読込"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "開始行"
        '
        'txtStartGyo
        '
        Me.txtStartGyo.Location = New System.Drawing.Point(100, 18)
        Me.txtStartGyo.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.txtStartGyo.Name = "txtStartGyo"
        Me.txtStartGyo.Size = New System.Drawing.Size(66, 19)
        Me.txtStartGyo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "開始列(1～18)"
        '
        'txtStartRetsu
        '
        Me.txtStartRetsu.Location = New System.Drawing.Point(100, 48)
        Me.txtStartRetsu.Maximum = New Decimal(New Integer() {18, 0, 0, 0})
        Me.txtStartRetsu.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtStartRetsu.Name = "txtStartRetsu"
        Me.txtStartRetsu.Size = New System.Drawing.Size(66, 19)
        Me.txtStartRetsu.TabIndex = 3
        Me.txtStartRetsu.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkZdata0
        '
        Me.chkZdata0.Location = New System.Drawing.Point(12, 82)
        Me.chkZdata0.Name = "chkZdata0"
        Me.chkZdata0.Size = New System.Drawing.Size(160, 20)
        Me.chkZdata0.TabIndex = 4
        Me.chkZdata0.Text = "Z座標を0にする"
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.txtIndexKeta)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.txtDataKeta)
        Me.Frame3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame3.Location = New System.Drawing.Point(12, 135)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(352, 50)
        Me.Frame3.TabIndex = 2
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "ﾘｽﾄ表示桁数"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "No.桁数"
        '
        'txtIndexKeta
        '
        Me.txtIndexKeta.Location = New System.Drawing.Point(76, 18)
        Me.txtIndexKeta.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtIndexKeta.Name = "txtIndexKeta"
        Me.txtIndexKeta.Size = New System.Drawing.Size(66, 19)
        Me.txtIndexKeta.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(184, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "ﾃﾞｰﾀ桁数"
        '
        'txtDataKeta
        '
        Me.txtDataKeta.Location = New System.Drawing.Point(264, 18)
        Me.txtDataKeta.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtDataKeta.Name = "txtDataKeta"
        Me.txtDataKeta.Size = New System.Drawing.Size(66, 19)
        Me.txtDataKeta.TabIndex = 3
        '
        'OK
        '
        Me.OK.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OK.Location = New System.Drawing.Point(204, 194)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(70, 24)
        Me.OK.TabIndex = 3
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cancel.Location = New System.Drawing.Point(294, 194)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(70, 24)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "ｷｬﾝｾﾙ"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'AreaBundrySet
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(376, 230)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AreaBundrySet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "詳細設定"
        Me.Frame1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        CType(Me.txtStartGyo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStartRetsu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIndexKeta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDataKeta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
