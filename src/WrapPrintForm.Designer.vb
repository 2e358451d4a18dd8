<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WrapPrintForm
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WrapPrintForm))
        Me.ImageSetupButton = New System.Windows.Forms.Button
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument
        Me.PageSetupDlg = New System.Windows.Forms.PageSetupDialog
        Me.PageCountLabel = New System.Windows.Forms.Label
        Me.SplitCountLabel = New System.Windows.Forms.Label
        Me.PrintButton = New System.Windows.Forms.Button
        Me.PageSetupButton = New System.Windows.Forms.Button
        Me.FrameCountLabel = New System.Windows.Forms.Label
        Me.GoRoundCheck = New System.Windows.Forms.CheckBox
        Me.PrintOptionCombo = New System.Windows.Forms.ComboBox
        Me.OverlapWidthLabel = New System.Windows.Forms.Label
        Me.WrapPrinterMenuStrip = New System.Windows.Forms.MenuStrip
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.PageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ツールTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MinimizeMarginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfirmCollateSplitMenuItem = New System.Windows.Forms.ToolStripSeparator
        Me.ConfirmCollateOptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintDlg = New System.Windows.Forms.PrintDialog
        Me.OverlapWidthInput = New wrap_printer.LimitedNumericInputBox
        Me.FrameCountInput = New wrap_printer.LimitedNumericInputBox
        Me.SplitCountInput = New wrap_printer.LimitedNumericInputBox
        Me.PageCountInput = New wrap_printer.LimitedNumericInputBox
        Me.WrapPrinter = New wrap_printer.WrapPrintImageControl
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.RegistrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WrapPrinterMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageSetupButton
        '
        Me.ImageSetupButton.Location = New System.Drawing.Point(8, 32)
        Me.ImageSetupButton.Name = "ImageSetupButton"
        Me.ImageSetupButton.Size = New System.Drawing.Size(85, 24)
        Me.ImageSetupButton.TabIndex = 0
        Me.ImageSetupButton.Text = "画像設定..."
        Me.ImageSetupButton.UseVisualStyleBackColor = True
        '
        'PrintDoc
        '
        Me.PrintDoc.OriginAtMargins = True
        '
        'PageSetupDlg
        '
        Me.PageSetupDlg.Document = Me.PrintDoc
        Me.PageSetupDlg.EnableMetric = True
        '
        'PageCountLabel
        '
        Me.PageCountLabel.AutoSize = True
        Me.PageCountLabel.Enabled = False
        Me.PageCountLabel.Location = New System.Drawing.Point(13, 73)
        Me.PageCountLabel.Name = "PageCountLabel"
        Me.PageCountLabel.Size = New System.Drawing.Size(31, 12)
        Me.PageCountLabel.TabIndex = 1
        Me.PageCountLabel.Text = "枚数:"
        '
        'SplitCountLabel
        '
        Me.SplitCountLabel.AutoSize = True
        Me.SplitCountLabel.Enabled = False
        Me.SplitCountLabel.Location = New System.Drawing.Point(102, 73)
        Me.SplitCountLabel.Name = "SplitCountLabel"
        Me.SplitCountLabel.Size = New System.Drawing.Size(43, 12)
        Me.SplitCountLabel.TabIndex = 1
        Me.SplitCountLabel.Text = "分割数:"
        '
        'PrintButton
        '
        Me.PrintButton.Enabled = False
        Me.PrintButton.Location = New System.Drawing.Point(448, 32)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(85, 24)
        Me.PrintButton.TabIndex = 8
        Me.PrintButton.Text = "印刷..."
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'PageSetupButton
        '
        Me.PageSetupButton.Location = New System.Drawing.Point(101, 32)
        Me.PageSetupButton.Name = "PageSetupButton"
        Me.PageSetupButton.Size = New System.Drawing.Size(85, 24)
        Me.PageSetupButton.TabIndex = 1
        Me.PageSetupButton.Text = "ページ設定..."
        Me.PageSetupButton.UseVisualStyleBackColor = True
        '
        'FrameCountLabel
        '
        Me.FrameCountLabel.AutoSize = True
        Me.FrameCountLabel.Enabled = False
        Me.FrameCountLabel.Location = New System.Drawing.Point(202, 73)
        Me.FrameCountLabel.Name = "FrameCountLabel"
        Me.FrameCountLabel.Size = New System.Drawing.Size(36, 12)
        Me.FrameCountLabel.TabIndex = 10
        Me.FrameCountLabel.Text = "コマ数:"
        '
        'GoRoundCheck
        '
        Me.GoRoundCheck.AutoSize = True
        Me.GoRoundCheck.Enabled = False
        Me.GoRoundCheck.Location = New System.Drawing.Point(412, 71)
        Me.GoRoundCheck.Name = "GoRoundCheck"
        Me.GoRoundCheck.Size = New System.Drawing.Size(67, 16)
        Me.GoRoundCheck.TabIndex = 7
        Me.GoRoundCheck.Text = "一周する"
        Me.GoRoundCheck.UseVisualStyleBackColor = True
        '
        'PrintOptionCombo
        '
        Me.PrintOptionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrintOptionCombo.Enabled = False
        Me.PrintOptionCombo.FormattingEnabled = True
        Me.PrintOptionCombo.Location = New System.Drawing.Point(196, 34)
        Me.PrintOptionCombo.MaxDropDownItems = 20
        Me.PrintOptionCombo.Name = "PrintOptionCombo"
        Me.PrintOptionCombo.Size = New System.Drawing.Size(241, 20)
        Me.PrintOptionCombo.TabIndex = 2
        '
        'OverlapWidthLabel
        '
        Me.OverlapWidthLabel.AutoSize = True
        Me.OverlapWidthLabel.Enabled = False
        Me.OverlapWidthLabel.Location = New System.Drawing.Point(293, 73)
        Me.OverlapWidthLabel.Name = "OverlapWidthLabel"
        Me.OverlapWidthLabel.Size = New System.Drawing.Size(68, 12)
        Me.OverlapWidthLabel.TabIndex = 14
        Me.OverlapWidthLabel.Text = "オーバーラップ"
        '
        'WrapPrinterMenuStrip
        '
        Me.WrapPrinterMenuStrip.BackColor = System.Drawing.SystemColors.Control
        Me.WrapPrinterMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.ツールTToolStripMenuItem, Me.ヘルプHToolStripMenuItem})
        Me.WrapPrinterMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.WrapPrinterMenuStrip.Name = "WrapPrinterMenuStrip"
        Me.WrapPrinterMenuStrip.Size = New System.Drawing.Size(546, 26)
        Me.WrapPrinterMenuStrip.TabIndex = 15
        Me.WrapPrinterMenuStrip.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.toolStripSeparator, Me.ImageToolStripMenuItem, Me.toolStripSeparator1, Me.PageToolStripMenuItem, Me.PrintToolStripMenuItem, Me.toolStripSeparator2, Me.QuitToolStripMenuItem})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(85, 22)
        Me.ファイルFToolStripMenuItem.Text = "ファイル(&F)"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.NewToolStripMenuItem.Text = "新規作成(&N)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(188, 6)
        '
        'ImageToolStripMenuItem
        '
        Me.ImageToolStripMenuItem.Name = "ImageToolStripMenuItem"
        Me.ImageToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ImageToolStripMenuItem.Text = "画像設定(&I)..."
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(188, 6)
        '
        'PageToolStripMenuItem
        '
        Me.PageToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PageToolStripMenuItem.Name = "PageToolStripMenuItem"
        Me.PageToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.PageToolStripMenuItem.Text = "ページ設定(&U)..."
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Enabled = False
        Me.PrintToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.PrintToolStripMenuItem.Text = "印刷(&P)..."
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(188, 6)
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.QuitToolStripMenuItem.Text = "終了(&X)"
        '
        'ツールTToolStripMenuItem
        '
        Me.ツールTToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinimizeMarginToolStripMenuItem, Me.ConfirmCollateSplitMenuItem, Me.ConfirmCollateOptionToolStripMenuItem})
        Me.ツールTToolStripMenuItem.Name = "ツールTToolStripMenuItem"
        Me.ツールTToolStripMenuItem.Size = New System.Drawing.Size(74, 22)
        Me.ツールTToolStripMenuItem.Text = "ツール(&T)"
        '
        'MinimizeMarginToolStripMenuItem
        '
        Me.MinimizeMarginToolStripMenuItem.Name = "MinimizeMarginToolStripMenuItem"
        Me.MinimizeMarginToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.MinimizeMarginToolStripMenuItem.Text = "余白を最小にする(&M)..."
        '
        'ConfirmCollateSplitMenuItem
        '
        Me.ConfirmCollateSplitMenuItem.Name = "ConfirmCollateSplitMenuItem"
        Me.ConfirmCollateSplitMenuItem.Size = New System.Drawing.Size(205, 6)
        Me.ConfirmCollateSplitMenuItem.Visible = False
        '
        'ConfirmCollateOptionToolStripMenuItem
        '
        Me.ConfirmCollateOptionToolStripMenuItem.Enabled = False
        Me.ConfirmCollateOptionToolStripMenuItem.Name = "ConfirmCollateOptionToolStripMenuItem"
        Me.ConfirmCollateOptionToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ConfirmCollateOptionToolStripMenuItem.Text = "部単位印刷の確認設定..."
        Me.ConfirmCollateOptionToolStripMenuItem.Visible = False
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RegistrationToolStripMenuItem, Me.ToolStripMenuItem1, Me.AboutToolStripMenuItem})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.Size = New System.Drawing.Size(75, 22)
        Me.ヘルプHToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AboutToolStripMenuItem.Text = "バージョン情報(&A)..."
        '
        'PrintDlg
        '
        Me.PrintDlg.AllowSomePages = True
        Me.PrintDlg.Document = Me.PrintDoc
        Me.PrintDlg.UseEXDialog = True
        '
        'OverlapWidthInput
        '
        Me.OverlapWidthInput.AbnormalColor = System.Drawing.Color.Pink
        Me.OverlapWidthInput.AcceptFraction = True
        Me.OverlapWidthInput.BackColor = System.Drawing.Color.White
        Me.OverlapWidthInput.Enabled = False
        Me.OverlapWidthInput.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.OverlapWidthInput.Location = New System.Drawing.Point(366, 69)
        Me.OverlapWidthInput.LowerLimit = 0.0!
        Me.OverlapWidthInput.MaxLength = 5
        Me.OverlapWidthInput.Name = "OverlapWidthInput"
        Me.OverlapWidthInput.NormalColor = System.Drawing.Color.White
        Me.OverlapWidthInput.Size = New System.Drawing.Size(40, 19)
        Me.OverlapWidthInput.TabIndex = 6
        '
        'FrameCountInput
        '
        Me.FrameCountInput.AbnormalColor = System.Drawing.Color.Pink
        Me.FrameCountInput.AcceptFraction = True
        Me.FrameCountInput.BackColor = System.Drawing.Color.White
        Me.FrameCountInput.Enabled = False
        Me.FrameCountInput.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.FrameCountInput.Location = New System.Drawing.Point(241, 69)
        Me.FrameCountInput.LowerLimit = 0.0!
        Me.FrameCountInput.MaxLength = 5
        Me.FrameCountInput.Name = "FrameCountInput"
        Me.FrameCountInput.NormalColor = System.Drawing.Color.White
        Me.FrameCountInput.Size = New System.Drawing.Size(40, 19)
        Me.FrameCountInput.TabIndex = 5
        '
        'SplitCountInput
        '
        Me.SplitCountInput.AbnormalColor = System.Drawing.Color.Pink
        Me.SplitCountInput.BackColor = System.Drawing.Color.White
        Me.SplitCountInput.Enabled = False
        Me.SplitCountInput.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.SplitCountInput.Location = New System.Drawing.Point(149, 69)
        Me.SplitCountInput.LowerLimit = 1.0!
        Me.SplitCountInput.MaxLength = 2
        Me.SplitCountInput.Name = "SplitCountInput"
        Me.SplitCountInput.NormalColor = System.Drawing.Color.White
        Me.SplitCountInput.Size = New System.Drawing.Size(40, 19)
        Me.SplitCountInput.TabIndex = 4
        Me.SplitCountInput.UpperLimit = 10.0!
        '
        'PageCountInput
        '
        Me.PageCountInput.AbnormalColor = System.Drawing.Color.Pink
        Me.PageCountInput.BackColor = System.Drawing.Color.White
        Me.PageCountInput.Enabled = False
        Me.PageCountInput.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.PageCountInput.Location = New System.Drawing.Point(48, 70)
        Me.PageCountInput.LowerLimit = 1.0!
        Me.PageCountInput.MaxLength = 5
        Me.PageCountInput.Name = "PageCountInput"
        Me.PageCountInput.NormalColor = System.Drawing.Color.White
        Me.PageCountInput.Size = New System.Drawing.Size(40, 19)
        Me.PageCountInput.TabIndex = 3
        '
        'WrapPrinter
        '
        Me.WrapPrinter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrapPrinter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.WrapPrinter.Location = New System.Drawing.Point(3, 102)
        Me.WrapPrinter.Name = "WrapPrinter"
        Me.WrapPrinter.Size = New System.Drawing.Size(540, 300)
        Me.WrapPrinter.TabIndex = 10
        Me.WrapPrinter.TabStop = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(187, 6)
        '
        'RegistrationToolStripMenuItem
        '
        Me.RegistrationToolStripMenuItem.Name = "RegistrationToolStripMenuItem"
        Me.RegistrationToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.RegistrationToolStripMenuItem.Text = "ユーザ登録(&P)..."
        '
        'WrapPrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 418)
        Me.Controls.Add(Me.OverlapWidthInput)
        Me.Controls.Add(Me.FrameCountInput)
        Me.Controls.Add(Me.SplitCountInput)
        Me.Controls.Add(Me.PageCountInput)
        Me.Controls.Add(Me.OverlapWidthLabel)
        Me.Controls.Add(Me.PrintOptionCombo)
        Me.Controls.Add(Me.GoRoundCheck)
        Me.Controls.Add(Me.FrameCountLabel)
        Me.Controls.Add(Me.PageSetupButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.WrapPrinter)
        Me.Controls.Add(Me.SplitCountLabel)
        Me.Controls.Add(Me.PageCountLabel)
        Me.Controls.Add(Me.ImageSetupButton)
        Me.Controls.Add(Me.WrapPrinterMenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.WrapPrinterMenuStrip
        Me.MinimumSize = New System.Drawing.Size(554, 300)
        Me.Name = "WrapPrintForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "無題"
        Me.WrapPrinterMenuStrip.ResumeLayout(False)
        Me.WrapPrinterMenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageSetupButton As System.Windows.Forms.Button
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetupDlg As System.Windows.Forms.PageSetupDialog

    Friend WithEvents PageCountLabel As System.Windows.Forms.Label

    Friend WithEvents SplitCountLabel As System.Windows.Forms.Label

    Friend WithEvents PrintButton As System.Windows.Forms.Button

    Friend WithEvents PageSetupButton As System.Windows.Forms.Button

    Friend WithEvents FrameCountLabel As System.Windows.Forms.Label

    Friend WithEvents GoRoundCheck As System.Windows.Forms.CheckBox

    Friend WithEvents PrintOptionCombo As System.Windows.Forms.ComboBox

    Friend WithEvents OverlapWidthLabel As System.Windows.Forms.Label

    Friend WithEvents PageCountInput As wrap_printer.LimitedNumericInputBox

    Friend WithEvents SplitCountInput As wrap_printer.LimitedNumericInputBox

    Friend WithEvents FrameCountInput As wrap_printer.LimitedNumericInputBox

    Friend WithEvents OverlapWidthInput As wrap_printer.LimitedNumericInputBox

    Friend WithEvents WrapPrinterMenuStrip As System.Windows.Forms.MenuStrip

    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents ImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents PageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents QuitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents WrapPrinter As wrap_printer.WrapPrintImageControl
    Friend WithEvents PrintDlg As System.Windows.Forms.PrintDialog

    Friend WithEvents ツールTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ConfirmCollateOptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents MinimizeMarginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ConfirmCollateSplitMenuItem As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents RegistrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
End Class
