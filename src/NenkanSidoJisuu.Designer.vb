<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NenkanSidoJisuu
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.lblJisuu = New System.Windows.Forms.Label()
        Me.picP = New System.Windows.Forms.PictureBox()
        Me.picM = New System.Windows.Forms.PictureBox()
        CType(Me.picP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblJisuu
        '
        Me.lblJisuu.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblJisuu.Location = New System.Drawing.Point(21, 0)
        Me.lblJisuu.Name = "lblJisuu"
        Me.lblJisuu.Size = New System.Drawing.Size(19, 20)
        Me.lblJisuu.TabIndex = 1
        Me.lblJisuu.Text = "1"
        Me.lblJisuu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picP
        '
        Me.picP.BackgroundImage = My.Resources.Resources.プラス
        Me.picP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picP.Location = New System.Drawing.Point(57, 0)
        Me.picP.Name = "picP"
        Me.picP.Size = New System.Drawing.Size(20, 20)
        Me.picP.TabIndex = 2
        Me.picP.TabStop = False
        '
        'picM
        '
        Me.picM.BackgroundImage = My.Resources.Resources.マイナス
        Me.picM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picM.Location = New System.Drawing.Point(0, 0)
        Me.picM.Name = "picM"
        Me.picM.Size = New System.Drawing.Size(20, 20)
        Me.picM.TabIndex = 2
        Me.picM.TabStop = False
        '
        'NenkanSidoJisuu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picP)
        Me.Controls.Add(Me.picM)
        Me.Controls.Add(Me.lblJisuu)
        Me.Name = "NenkanSidoJisuu"
        Me.Size = New System.Drawing.Size(150, 20)
        CType(Me.picP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblJisuu As System.Windows.Forms.Label
    Friend WithEvents picM As System.Windows.Forms.PictureBox
    Friend WithEvents picP As System.Windows.Forms.PictureBox

End Class
