<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_TangenDelete
    Inherits ComControl.ComHimaSubFormA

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_TangenDelete))
        Me.lblHeader1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTangenNm = New System.Windows.Forms.Label()
        Me.lblJisuu = New System.Windows.Forms.Label()
        Me.lblHeader2 = New System.Windows.Forms.Label()
        Me.lblHeader3 = New System.Windows.Forms.Label()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Location = New System.Drawing.Point(4, 232)
        Me.pnlBottom.Size = New System.Drawing.Size(513, 63)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(124, 17)
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(277, 17)
        '
        'lblHeader1
        '
        Me.lblHeader1.AutoSize = True
        Me.lblHeader1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHeader1.Location = New System.Drawing.Point(39, 66)
        Me.lblHeader1.Name = "lblHeader1"
        Me.lblHeader1.Size = New System.Drawing.Size(217, 40)
        Me.lblHeader1.TabIndex = 1
        Me.lblHeader1.Text = "以下の教科書単元を削除しますか？" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "後から復元することも可能です。"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(56, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "単元名："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(43, 173)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "配当時間："
        '
        'lblTangenNm
        '
        Me.lblTangenNm.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTangenNm.Location = New System.Drawing.Point(123, 124)
        Me.lblTangenNm.Name = "lblTangenNm"
        Me.lblTangenNm.Size = New System.Drawing.Size(364, 37)
        Me.lblTangenNm.TabIndex = 7
        Me.lblTangenNm.Text = "単元名："
        '
        'lblJisuu
        '
        Me.lblJisuu.AutoSize = True
        Me.lblJisuu.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblJisuu.Location = New System.Drawing.Point(123, 173)
        Me.lblJisuu.Name = "lblJisuu"
        Me.lblJisuu.Size = New System.Drawing.Size(74, 20)
        Me.lblJisuu.TabIndex = 6
        Me.lblJisuu.Text = "配当時間："
        '
        'lblHeader2
        '
        Me.lblHeader2.AutoSize = True
        Me.lblHeader2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHeader2.Location = New System.Drawing.Point(277, 51)
        Me.lblHeader2.Name = "lblHeader2"
        Me.lblHeader2.Size = New System.Drawing.Size(217, 40)
        Me.lblHeader2.TabIndex = 1
        Me.lblHeader2.Text = "以下の自作単元を削除しますか？" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "後から復元することはできません。"
        '
        'lblHeader3
        '
        Me.lblHeader3.AutoSize = True
        Me.lblHeader3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHeader3.Location = New System.Drawing.Point(236, 173)
        Me.lblHeader3.Name = "lblHeader3"
        Me.lblHeader3.Size = New System.Drawing.Size(204, 40)
        Me.lblHeader3.TabIndex = 1
        Me.lblHeader3.Text = "分割した単元を元に戻しますか？" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "時数は元の単元に加算されます。"
        '
        'F_TangenDelete
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(521, 299)
        Me.Controls.Add(Me.lblTangenNm)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblJisuu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblHeader3)
        Me.Controls.Add(Me.lblHeader2)
        Me.Controls.Add(Me.lblHeader1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "F_TangenDelete"
        Me.Text = "F_TangenDelete"
        Me.TitleBackColor = ComControl.ComHimaSubForm.タイトルカラー.変更不可
        Me.Controls.SetChildIndex(Me.pnlBottom, 0)
        Me.Controls.SetChildIndex(Me.lblHeader1, 0)
        Me.Controls.SetChildIndex(Me.lblHeader2, 0)
        Me.Controls.SetChildIndex(Me.lblHeader3, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.lblJisuu, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblTangenNm, 0)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHeader1 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblTangenNm As Label
    Friend WithEvents lblJisuu As Label
    Friend WithEvents lblHeader2 As Label
    Friend WithEvents lblHeader3 As Label
End Class
