<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfmMain
  Inherits System.Windows.Forms.Form

  'Form 覆寫 Dispose 以清除元件清單。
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

  '為 Windows Form 設計工具的必要項
  Private components As System.ComponentModel.IContainer

  '注意: 以下為 Windows Form 設計工具所需的程序
  '可以使用 Windows Form 設計工具進行修改。
  '請不要使用程式碼編輯器進行修改。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfmMain))
    Me.CbtFull = New System.Windows.Forms.Button()
    Me.CrbFull = New System.Windows.Forms.RadioButton()
    Me.CbtSim = New System.Windows.Forms.Button()
    Me.CrbMan = New System.Windows.Forms.RadioButton()
    Me.CrbSim = New System.Windows.Forms.RadioButton()
    Me.CcbAutoReplace = New System.Windows.Forms.CheckBox()
    Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.ClbOut = New System.Windows.Forms.ListBox()
    Me.lblMsg = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'CbtFull
    '
    Me.CbtFull.Cursor = System.Windows.Forms.Cursors.Hand
    Me.CbtFull.Location = New System.Drawing.Point(0, 33)
    Me.CbtFull.Name = "CbtFull"
    Me.CbtFull.Size = New System.Drawing.Size(81, 37)
    Me.CbtFull.TabIndex = 0
    Me.CbtFull.TabStop = False
    Me.CbtFull.Text = "轉至 繁 體"
    Me.CbtFull.UseVisualStyleBackColor = True
    '
    'CrbFull
    '
    Me.CrbFull.AutoSize = True
    Me.CrbFull.Location = New System.Drawing.Point(5, 8)
    Me.CrbFull.Name = "CrbFull"
    Me.CrbFull.Size = New System.Drawing.Size(59, 16)
    Me.CrbFull.TabIndex = 1
    Me.CrbFull.Text = "自動↓"
    Me.CrbFull.UseVisualStyleBackColor = True
    '
    'CbtSim
    '
    Me.CbtSim.Cursor = System.Windows.Forms.Cursors.Hand
    Me.CbtSim.Location = New System.Drawing.Point(87, 33)
    Me.CbtSim.Name = "CbtSim"
    Me.CbtSim.Size = New System.Drawing.Size(81, 37)
    Me.CbtSim.TabIndex = 2
    Me.CbtSim.TabStop = False
    Me.CbtSim.Text = "轉至 簡 體"
    Me.CbtSim.UseVisualStyleBackColor = True
    '
    'CrbMan
    '
    Me.CrbMan.AutoSize = True
    Me.CrbMan.Checked = True
    Me.CrbMan.Location = New System.Drawing.Point(65, 8)
    Me.CrbMan.Name = "CrbMan"
    Me.CrbMan.Size = New System.Drawing.Size(47, 16)
    Me.CrbMan.TabIndex = 3
    Me.CrbMan.TabStop = True
    Me.CrbMan.Text = "手動"
    Me.CrbMan.UseVisualStyleBackColor = True
    '
    'CrbSim
    '
    Me.CrbSim.AutoSize = True
    Me.CrbSim.Location = New System.Drawing.Point(113, 8)
    Me.CrbSim.Name = "CrbSim"
    Me.CrbSim.Size = New System.Drawing.Size(59, 16)
    Me.CrbSim.TabIndex = 4
    Me.CrbSim.Text = "自動↓"
    Me.CrbSim.UseVisualStyleBackColor = True
    '
    'CcbAutoReplace
    '
    Me.CcbAutoReplace.AutoSize = True
    Me.CcbAutoReplace.Location = New System.Drawing.Point(5, 76)
    Me.CcbAutoReplace.Name = "CcbAutoReplace"
    Me.CcbAutoReplace.Size = New System.Drawing.Size(159, 16)
    Me.CcbAutoReplace.TabIndex = 5
    Me.CcbAutoReplace.TabStop = False
    Me.CcbAutoReplace.Text = " 轉換後一併取代原有文字"
    Me.CcbAutoReplace.UseVisualStyleBackColor = True
    Me.CcbAutoReplace.Visible = False
    '
    'ToolTip
    '
    Me.ToolTip.AutoPopDelay = 5000
    Me.ToolTip.InitialDelay = 1000
    Me.ToolTip.ReshowDelay = 100
    '
    'ClbOut
    '
    Me.ClbOut.AllowDrop = True
    Me.ClbOut.FormattingEnabled = True
    Me.ClbOut.HorizontalScrollbar = True
    Me.ClbOut.ItemHeight = 12
    Me.ClbOut.Location = New System.Drawing.Point(178, 10)
    Me.ClbOut.Name = "ClbOut"
    Me.ClbOut.SelectionMode = System.Windows.Forms.SelectionMode.None
    Me.ClbOut.Size = New System.Drawing.Size(498, 76)
    Me.ClbOut.TabIndex = 6
    Me.ClbOut.TabStop = False
    '
    'lblMsg
    '
    Me.lblMsg.AutoSize = True
    Me.lblMsg.ForeColor = System.Drawing.Color.Blue
    Me.lblMsg.Location = New System.Drawing.Point(9, 77)
    Me.lblMsg.Name = "lblMsg"
    Me.lblMsg.Size = New System.Drawing.Size(155, 12)
    Me.lblMsg.TabIndex = 7
    Me.lblMsg.Text = "把要轉換文字, 複製在剪貼薄"
    Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'CfmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(684, 95)
    Me.Controls.Add(Me.ClbOut)
    Me.Controls.Add(Me.CcbAutoReplace)
    Me.Controls.Add(Me.CrbSim)
    Me.Controls.Add(Me.CrbMan)
    Me.Controls.Add(Me.CbtSim)
    Me.Controls.Add(Me.CrbFull)
    Me.Controls.Add(Me.CbtFull)
    Me.Controls.Add(Me.lblMsg)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "CfmMain"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "TextHK - 繁簡互通"
    Me.TopMost = True
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents CbtFull As System.Windows.Forms.Button
  Friend WithEvents CrbFull As System.Windows.Forms.RadioButton
  Friend WithEvents CbtSim As System.Windows.Forms.Button
  Friend WithEvents CrbMan As System.Windows.Forms.RadioButton
  Friend WithEvents CrbSim As System.Windows.Forms.RadioButton
  Friend WithEvents CcbAutoReplace As System.Windows.Forms.CheckBox
  Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
  Friend WithEvents ClbOut As System.Windows.Forms.ListBox
  Friend WithEvents lblMsg As System.Windows.Forms.Label

End Class
