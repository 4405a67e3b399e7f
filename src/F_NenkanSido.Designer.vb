<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_NenkanSido
    Inherits ComControl.ComHimaFormC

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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTangen = New ComControl.ComHimaSubPanel()
        Me.chkJisuu = New ComControl.ComCheckBox()
        Me.btnTukiJisuu = New ComControl.ComHimaButton()
        Me.btnGyojiYotei = New ComControl.ComHimaButton()
        Me.btnGakkiSet = New ComControl.ComHimaButton()
        Me.btnKamoku = New ComControl.ComHimaButton()
        Me.btnBunrui = New ComControl.ComHimaButton()
        Me.ComHimaSubPanel1 = New ComControl.ComHimaSubPanel()
        Me.rdbColor2 = New ComControl.ComRadioButton()
        Me.rdbColor1 = New ComControl.ComRadioButton()
        Me.cmbColor = New PRJ_NenkanSido.NenkanSidoCombo()
        Me.ComButton1 = New ComControl.ComButton()
        Me.btnInit = New ComControl.ComHimaButton()
        Me.btnZoomDown = New ComControl.ComHimaButton()
        Me.btnZoomUp = New ComControl.ComHimaButton()
        Me.pnlSido = New PRJ_NenkanSido.NenkanSidoBase()
        Me.ttpSido = New PRJ_NenkanSido.NenkanSidoToolTip()
        Me.verScroll = New System.Windows.Forms.VScrollBar()
        Me.horScroll = New System.Windows.Forms.HScrollBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pnlRight.SuspendLayout()
        Me.pnlOther.SuspendLayout()
        Me.pnlFill.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        CType(Me.picSubject6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubject5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTangen.SuspendLayout()
        Me.ComHimaSubPanel1.SuspendLayout()
        Me.pnlSido.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRight
        '
        Me.pnlRight.ArrangeValue = 10
        Me.pnlRight.Controls.Add(Me.Button1)
        Me.pnlRight.Controls.Add(Me.btnInit)
        Me.pnlRight.Controls.Add(Me.ComButton1)
        Me.pnlRight.Controls.Add(Me.btnBunrui)
        Me.pnlRight.Controls.Add(Me.btnKamoku)
        Me.pnlRight.Controls.Add(Me.btnTukiJisuu)
        Me.pnlRight.Controls.Add(Me.btnGyojiYotei)
        Me.pnlRight.Controls.Add(Me.ComHimaSubPanel1)
        Me.pnlRight.Controls.Add(Me.btnGakkiSet)
        Me.pnlRight.Controls.Add(Me.pnlTangen)
        '
        'pnlOther
        '
        Me.pnlOther.Controls.Add(Me.btnZoomUp)
        Me.pnlOther.Controls.Add(Me.btnZoomDown)
        Me.pnlOther.Visible = True
        '
        'btnClose
        '
        Me.btnClose.ImageName = "メニューに戻る"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(850, 12)
        '
        'pnlFill
        '
        Me.pnlFill.Controls.Add(Me.pnlSido)
        '
        'cmbSubject
        '
        Me.cmbSubject.Location = New System.Drawing.Point(129, 7)
        '
        'cmbGaki
        '
        Me.cmbGaki.Location = New System.Drawing.Point(129, 7)
        '
        'cmbNen
        '
        Me.cmbNen.Location = New System.Drawing.Point(32, 7)
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'pnlTangen
        '
        Me.pnlTangen.ArrangeValue = 1
        Me.pnlTangen.BackColor = System.Drawing.Color.White
        Me.pnlTangen.Controls.Add(Me.chkJisuu)
        Me.pnlTangen.Font = New System.Drawing.Font("メイリオ", 11.0!, System.Drawing.FontStyle.Bold)
        Me.pnlTangen.Location = New System.Drawing.Point(0, 0)
        Me.pnlTangen.Name = "pnlTangen"
        Me.pnlTangen.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlTangen.Size = New System.Drawing.Size(212, 72)
        Me.pnlTangen.TabIndex = 2025
        Me.pnlTangen.Title = "表示設定"
        '
        'chkJisuu
        '
        Me.chkJisuu.AutoSize = True
        Me.chkJisuu.Location = New System.Drawing.Point(14, 35)
        Me.chkJisuu.Name = "chkJisuu"
        Me.chkJisuu.Size = New System.Drawing.Size(134, 27)
        Me.chkJisuu.TabIndex = 0
        Me.chkJisuu.Text = "時数を表示する"
        Me.chkJisuu.UseVisualStyleBackColor = True
        '
        'btnTukiJisuu
        '
        Me.btnTukiJisuu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTukiJisuu.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.btnTukiJisuu.BackColor = System.Drawing.Color.Transparent
        Me.btnTukiJisuu.ImageName = "B_標準時数の設定"
        Me.btnTukiJisuu.Location = New System.Drawing.Point(14, 534)
        Me.btnTukiJisuu.Margin = New System.Windows.Forms.Padding(11, 12, 11, 12)
        Me.btnTukiJisuu.Name = "btnTukiJisuu"
        Me.btnTukiJisuu.Size = New System.Drawing.Size(185, 33)
        Me.btnTukiJisuu.TabIndex = 5
        '
        'btnGyojiYotei
        '
        Me.btnGyojiYotei.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGyojiYotei.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.btnGyojiYotei.BackColor = System.Drawing.Color.Transparent
        Me.btnGyojiYotei.ImageName = "B_行事予定表_週案"
        Me.btnGyojiYotei.Location = New System.Drawing.Point(13, 448)
        Me.btnGyojiYotei.Margin = New System.Windows.Forms.Padding(11, 12, 11, 12)
        Me.btnGyojiYotei.Name = "btnGyojiYotei"
        Me.btnGyojiYotei.Size = New System.Drawing.Size(185, 33)
        Me.btnGyojiYotei.TabIndex = 3
        '
        'btnGakkiSet
        '
        Me.btnGakkiSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGakkiSet.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.btnGakkiSet.BackColor = System.Drawing.Color.Transparent
        Me.btnGakkiSet.ImageName = "B_学期の設定"
        Me.btnGakkiSet.Location = New System.Drawing.Point(13, 491)
        Me.btnGakkiSet.Margin = New System.Windows.Forms.Padding(11, 12, 11, 12)
        Me.btnGakkiSet.Name = "btnGakkiSet"
        Me.btnGakkiSet.Size = New System.Drawing.Size(185, 33)
        Me.btnGakkiSet.TabIndex = 4
        '
        'btnKamoku
        '
        Me.btnKamoku.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnKamoku.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.btnKamoku.BackColor = System.Drawing.Color.Transparent
        Me.btnKamoku.Caption = "科目の登録"
        Me.btnKamoku.CaptionPosition = 12
        Me.btnKamoku.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnKamoku.ForeColor = System.Drawing.Color.White
        Me.btnKamoku.ImageName = "B_blue"
        Me.btnKamoku.Location = New System.Drawing.Point(13, 362)
        Me.btnKamoku.Margin = New System.Windows.Forms.Padding(18, 23, 18, 23)
        Me.btnKamoku.Name = "btnKamoku"
        Me.btnKamoku.Size = New System.Drawing.Size(185, 33)
        Me.btnKamoku.TabIndex = 1
        '
        'btnBunrui
        '
        Me.btnBunrui.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBunrui.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.btnBunrui.BackColor = System.Drawing.Color.Transparent
        Me.btnBunrui.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnBunrui.ForeColor = System.Drawing.Color.White
        Me.btnBunrui.ImageName = "カテゴリーの設定20230726"
        Me.btnBunrui.Location = New System.Drawing.Point(14, 405)
        Me.btnBunrui.Margin = New System.Windows.Forms.Padding(18, 23, 18, 23)
        Me.btnBunrui.Name = "btnBunrui"
        Me.btnBunrui.Size = New System.Drawing.Size(185, 33)
        Me.btnBunrui.TabIndex = 2
        '
        'ComHimaSubPanel1
        '
        Me.ComHimaSubPanel1.ArrangeValue = 1
        Me.ComHimaSubPanel1.BackColor = System.Drawing.Color.White
        Me.ComHimaSubPanel1.Controls.Add(Me.rdbColor2)
        Me.ComHimaSubPanel1.Controls.Add(Me.rdbColor1)
        Me.ComHimaSubPanel1.Controls.Add(Me.cmbColor)
        Me.ComHimaSubPanel1.Font = New System.Drawing.Font("メイリオ", 11.0!, System.Drawing.FontStyle.Bold)
        Me.ComHimaSubPanel1.Location = New System.Drawing.Point(0, 82)
        Me.ComHimaSubPanel1.Name = "ComHimaSubPanel1"
        Me.ComHimaSubPanel1.Padding = New System.Windows.Forms.Padding(10)
        Me.ComHimaSubPanel1.Size = New System.Drawing.Size(212, 110)
        Me.ComHimaSubPanel1.TabIndex = 2025
        Me.ComHimaSubPanel1.Title = "関連付けを色で確認"
        '
        'rdbColor2
        '
        Me.rdbColor2.AutoSize = True
        Me.rdbColor2.Location = New System.Drawing.Point(124, 35)
        Me.rdbColor2.Name = "rdbColor2"
        Me.rdbColor2.Size = New System.Drawing.Size(58, 27)
        Me.rdbColor2.TabIndex = 2
        Me.rdbColor2.Text = "道徳"
        Me.rdbColor2.UseVisualStyleBackColor = True
        '
        'rdbColor1
        '
        Me.rdbColor1.AutoSize = True
        Me.rdbColor1.Checked = True
        Me.rdbColor1.Location = New System.Drawing.Point(14, 35)
        Me.rdbColor1.Name = "rdbColor1"
        Me.rdbColor1.Size = New System.Drawing.Size(103, 27)
        Me.rdbColor1.TabIndex = 1
        Me.rdbColor1.TabStop = True
        Me.rdbColor1.Text = "カテゴリー"
        Me.rdbColor1.UseVisualStyleBackColor = True
        '
        'cmbColor
        '
        Me.cmbColor.DropDownHeight = 400
        Me.cmbColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColor.DropDownWidth = 280
        Me.cmbColor.FirstBrank = False
        Me.cmbColor.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbColor.FormattingEnabled = True
        Me.cmbColor.IntegralHeight = False
        Me.cmbColor.Location = New System.Drawing.Point(3, 69)
        Me.cmbColor.MaxDropDownItems = 20
        Me.cmbColor.Name = "cmbColor"
        Me.cmbColor.Size = New System.Drawing.Size(203, 26)
        Me.cmbColor.TabIndex = 3
        Me.cmbColor.Value = ""
        '
        'ComButton1
        '
        Me.ComButton1.BackColor = System.Drawing.SystemColors.Control
        Me.ComButton1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.ComButton1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.ComButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComButton1.ForeColor = System.Drawing.Color.Black
        Me.ComButton1.Location = New System.Drawing.Point(145, 319)
        Me.ComButton1.Name = "ComButton1"
        Me.ComButton1.Size = New System.Drawing.Size(67, 35)
        Me.ComButton1.TabIndex = 2030
        Me.ComButton1.Text = "ComButton1"
        Me.ComButton1.UseVisualStyleBackColor = False
        '
        'btnInit
        '
        Me.btnInit.BackColor = System.Drawing.Color.Transparent
        Me.btnInit.ImageName = "初期値に戻す"
        Me.btnInit.Location = New System.Drawing.Point(13, 202)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Size = New System.Drawing.Size(185, 33)
        Me.btnInit.TabIndex = 0
        '
        'btnZoomDown
        '
        Me.btnZoomDown.BackColor = System.Drawing.Color.Transparent
        Me.btnZoomDown.ImageName = "年計縮小ボタン"
        Me.btnZoomDown.Location = New System.Drawing.Point(112, 2)
        Me.btnZoomDown.Name = "btnZoomDown"
        Me.btnZoomDown.Size = New System.Drawing.Size(90, 43)
        Me.btnZoomDown.TabIndex = 1
        '
        'btnZoomUp
        '
        Me.btnZoomUp.BackColor = System.Drawing.Color.Transparent
        Me.btnZoomUp.ImageName = "年計拡大ボタン"
        Me.btnZoomUp.Location = New System.Drawing.Point(13, 2)
        Me.btnZoomUp.Name = "btnZoomUp"
        Me.btnZoomUp.Size = New System.Drawing.Size(90, 43)
        Me.btnZoomUp.TabIndex = 0
        '
        'pnlSido
        '
        Me.pnlSido.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSido.Controls.Add(Me.ttpSido)
        Me.pnlSido.Controls.Add(Me.verScroll)
        Me.pnlSido.Controls.Add(Me.horScroll)
        Me.pnlSido.Location = New System.Drawing.Point(5, 8)
        Me.pnlSido.Name = "pnlSido"
        Me.pnlSido.P_CB = Nothing
        Me.pnlSido.P_HS = Nothing
        Me.pnlSido.P_T1 = Nothing
        Me.pnlSido.P_VS = Nothing
        Me.pnlSido.Size = New System.Drawing.Size(866, 544)
        Me.pnlSido.TabIndex = 0
        '
        'ttpSido
        '
        Me.ttpSido.BackColor = System.Drawing.Color.LightYellow
        Me.ttpSido.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ttpSido.Location = New System.Drawing.Point(330, 193)
        Me.ttpSido.Name = "ttpSido"
        Me.ttpSido.Size = New System.Drawing.Size(60, 28)
        Me.ttpSido.TabIndex = 3
        Me.ttpSido.Visible = False
        '
        'verScroll
        '
        Me.verScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.verScroll.Location = New System.Drawing.Point(603, 173)
        Me.verScroll.Name = "verScroll"
        Me.verScroll.Size = New System.Drawing.Size(18, 92)
        Me.verScroll.TabIndex = 2
        '
        'horScroll
        '
        Me.horScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.horScroll.Location = New System.Drawing.Point(251, 425)
        Me.horScroll.Name = "horScroll"
        Me.horScroll.Size = New System.Drawing.Size(176, 18)
        Me.horScroll.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(17, 270)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 32)
        Me.Button1.TabIndex = 2031
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'F_NenkanSido
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1140, 689)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.IconImage = ComControl.ComHimaForm.タイトルアイコン.カレンダー_ICON
        Me.MenuNo = CType(39, ComShare.CS.clsCst.メニューNO)
        Me.Name = "F_NenkanSido"
        Me.Tag = ""
        Me.Title = "年間指導計画"
        Me.全校学年コンボ使用 = True
        Me.全校年度コンボ使用 = False
        Me.全校管理 = True
        Me.学期コンボ種類 = ComControl.ComHimaFormB.学期種類.なし
        Me.学級コンボ使用 = False
        Me.戻るボタン = ComControl.ComHimaFormB.クローズ種類.戻る
        Me.教科コンボ使用 = False
        Me.教科フレーム = ComControl.ComHimaFormB.教科フレーム種類.教科コン枠表示
        Me.pnlRight.ResumeLayout(False)
        Me.pnlOther.ResumeLayout(False)
        Me.pnlFill.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        CType(Me.picSubject6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubject5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTangen.ResumeLayout(False)
        Me.pnlTangen.PerformLayout()
        Me.ComHimaSubPanel1.ResumeLayout(False)
        Me.ComHimaSubPanel1.PerformLayout()
        Me.pnlSido.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents XlsCreator1 As ExcelUtility
    Friend WithEvents pnlSido As PRJ_NenkanSido.NenkanSidoBase
    Friend WithEvents horScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents verScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents ttpSido As PRJ_NenkanSido.NenkanSidoToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlTangen As ComControl.ComHimaSubPanel
    Friend WithEvents btnTukiJisuu As ComControl.ComHimaButton
    Friend WithEvents btnGyojiYotei As ComControl.ComHimaButton
    Friend WithEvents btnGakkiSet As ComControl.ComHimaButton
    Friend WithEvents btnKamoku As ComControl.ComHimaButton
    Friend WithEvents chkJisuu As ComControl.ComCheckBox
    Friend WithEvents btnBunrui As ComControl.ComHimaButton
    Friend WithEvents ComHimaSubPanel1 As ComControl.ComHimaSubPanel
    Friend WithEvents cmbColor As PRJ_NenkanSido.NenkanSidoCombo
    Friend WithEvents ComButton1 As ComControl.ComButton
    Friend WithEvents btnInit As ComControl.ComHimaButton
    Friend WithEvents rdbColor2 As ComControl.ComRadioButton
    Friend WithEvents rdbColor1 As ComControl.ComRadioButton
    Friend WithEvents btnZoomDown As ComControl.ComHimaButton
    Friend WithEvents btnZoomUp As ComControl.ComHimaButton
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
