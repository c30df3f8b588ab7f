<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AreaBundry
#Region "Windows フォーム デザイナで必要です。"
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdRefDatfile As System.Windows.Forms.Button
    Public WithEvents cmbDatFname As System.Windows.Forms.TextBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstBundryDat As System.Windows.Forms.ListBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cmdSetting As System.Windows.Forms.Button
    Public WithEvents nLayer As System.Windows.Forms.ComboBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmdRefDatfile = New System.Windows.Forms.Button()
        Me.cmbDatFname = New System.Windows.Forms.TextBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstBundryDat = New System.Windows.Forms.ListBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdSetting = New System.Windows.Forms.Button()
        Me.nLayer = New System.Windows.Forms.ComboBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdRefDatfile)
        Me.Frame1.Controls.Add(Me.cmbDatFname)
        Me.Frame1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 9)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(555, 51)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "境界線ﾃﾞｰﾀﾌｧｲﾙ(CSV形式)"
        '
        'cmdRefDatfile
        '
        Me.cmdRefDatfile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefDatfile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRefDatfile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefDatfile.Location = New System.Drawing.Point(11, 17)
        Me.cmdRefDatfile.Name = "cmdRefDatfile"
        Me.cmdRefDatfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRefDatfile.Size = New System.Drawing.Size(63, 24)
        Me.cmdRefDatfile.TabIndex = 0
        Me.cmdRefDatfile.Text = "参照(R)"
        Me.cmdRefDatfile.UseVisualStyleBackColor = True
        '
        'cmbDatFname
        '
        Me.cmbDatFname.AcceptsReturn = True
        Me.cmbDatFname.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDatFname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cmbDatFname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDatFname.Location = New System.Drawing.Point(80, 20)
        Me.cmbDatFname.MaxLength = 0
        Me.cmbDatFname.Name = "cmbDatFname"
        Me.cmbDatFname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDatFname.Size = New System.Drawing.Size(462, 19)
        Me.cmbDatFname.TabIndex = 1
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(484, 216)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(70, 24)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "ｷｬﾝｾﾙ"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.lstBundryDat)
        Me.Frame2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 66)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(366, 177)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "ﾃﾞｰﾀﾌｧｲﾙ内容"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(345, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "   No．    X座標       　　　　  Y座標       　　　　  Z座標"
        '
        'lstBundryDat
        '
        Me.lstBundryDat.BackColor = System.Drawing.SystemColors.Window
        Me.lstBundryDat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstBundryDat.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstBundryDat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstBundryDat.ItemHeight = 12
        Me.lstBundryDat.Location = New System.Drawing.Point(8, 32)
        Me.lstBundryDat.Name = "lstBundryDat"
        Me.lstBundryDat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstBundryDat.Size = New System.Drawing.Size(349, 136)
        Me.lstBundryDat.TabIndex = 1
        Me.lstBundryDat.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.cmdSetting)
        Me.Frame3.Controls.Add(Me.nLayer)
        Me.Frame3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(384, 66)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(183, 110)
        Me.Frame3.TabIndex = 5
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "作図設定"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(72, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "作図ﾚｲﾔ名"
        '
        'cmdSetting
        '
        Me.cmdSetting.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetting.Location = New System.Drawing.Point(10, 72)
        Me.cmdSetting.Name = "cmdSetting"
        Me.cmdSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSetting.Size = New System.Drawing.Size(160, 27)
        Me.cmdSetting.TabIndex = 2
        Me.cmdSetting.Text = "詳細設定"
        Me.cmdSetting.UseVisualStyleBackColor = True
        '
        'nLayer
        '
        Me.nLayer.BackColor = System.Drawing.SystemColors.Window
        Me.nLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.nLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nLayer.Location = New System.Drawing.Point(10, 40)
        Me.nLayer.Name = "nLayer"
        Me.nLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nLayer.Size = New System.Drawing.Size(160, 20)
        Me.nLayer.TabIndex = 1
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.SystemColors.Control
        Me.OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK.Location = New System.Drawing.Point(394, 216)
        Me.OK.Name = "OK"
        Me.OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK.Size = New System.Drawing.Size(70, 24)
        Me.OK.TabIndex = 0
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.Cursor = System.Windows.Forms.Cursors.Default
        Me.Help.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Help.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Help.Location = New System.Drawing.Point(384, 182)
        Me.Help.Name = "Help"
        Me.Help.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Help.Size = New System.Drawing.Size(60, 24)
        Me.Help.TabIndex = 2
        Me.Help.Text = "ﾍﾙﾌﾟ"
        Me.Help.UseVisualStyleBackColor = True
        Me.Help.Visible = False
        '
        'CommonDialog1
        '
        Me.CommonDialog1.FileName = "OpenFileDialog1"
        '
        'AreaBundry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(579, 255)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Help)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 15)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AreaBundry"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "境界線ﾃﾞｰﾀﾌｧｲﾙ(CSV形式)"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CommonDialog1 As System.Windows.Forms.OpenFileDialog
#End Region
End Class
