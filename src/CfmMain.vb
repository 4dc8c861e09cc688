' Converts clipboard text between Traditional and Simplified Chinese with StrConv, either once per
' button click or automatically on every clipboard change. Auto mode joins the Win32 clipboard
' viewer chain, and WndProc then runs P_conv on each WM_DRAWCLIPBOARD notice.
' CcbAutoReplace.Visible is the shared flag for whether auto mode is on, and P_conv clears it
' around its own SetText. vAutoReplace keeps the user's paste-back choice while code changes the
' checkbox. The form toggles between a narrow width and a wide width, and the conversion history
' list is filled only in the wide state.
Imports System.Runtime.InteropServices

Public Class CfmMain

  Private Const cVERTRES = 10
  Private Const cDESKTOPVERTRES = 117
  Private Const WM_DRAWCLIPBOARD As Integer = &H308
  Private Const WM_CHANGECBCHAIN As Integer = &H30D
  ''' <summary>
  ''' Holds the window that SetClipboardViewer returned. IntPtr.Zero means this form is not
  ''' registered in the chain.
  ''' </summary>
  Private NextClipBoardViewerHWnd As IntPtr
  ''' <summary>
  ''' Holds the user's own auto-replace choice. It changes only in CcbAutoReplace_Click and
  ''' CrbMan_Click, so the checkbox can be unchecked for a while and restored later.
  ''' </summary>
  Private vAutoReplace As Boolean

  Private Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer

  <DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Private Shared Function SetClipboardViewer(ByVal HWnd As IntPtr) As IntPtr
  End Function

  <DllImport("User32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Private Shared Function SendMessage(ByVal HWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
  End Function

  <DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Private Shared Function ChangeClipboardChain(ByVal HWnd As IntPtr, ByVal HWndNext As IntPtr) As Boolean
  End Function

  Protected Overrides Sub WndProc(ByRef m As Message)
    ' Visible doubles as the "registered as clipboard viewer" flag; every notice is still passed
    ' on to the next viewer in the chain, that of our own SetText too (P_conv hides the box then).
    If CcbAutoReplace.Visible = True Then
      If m.Msg = WM_DRAWCLIPBOARD Then
        If CrbFull.Checked = True Then
          P_conv(True)
        ElseIf CrbSim.Checked = True Then
          P_conv(False)
        End If
      ElseIf m.Msg = WM_CHANGECBCHAIN Then
        SendMessage(NextClipBoardViewerHWnd, m.Msg, m.WParam, m.LParam)
        ' When the window being removed is our next viewer, its successor in LParam becomes the
        ' one we forward to.
        If m.WParam = NextClipBoardViewerHWnd Then NextClipBoardViewerHWnd = m.LParam
      End If
    End If
    If m.Msg = WM_DRAWCLIPBOARD Then SendMessage(NextClipBoardViewerHWnd, m.Msg, m.WParam, m.LParam)
    MyBase.WndProc(m)
  End Sub

  Private Sub CfmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    ' Passing False flips the width from the designer size.
    P_WinSize(False)
    CrbMan.Checked = True
    lblMsg.Visible = True
    ' Hiding the checkbox starts the form in manual mode, so WndProc ignores clipboard notices.
    CcbAutoReplace.Visible = False
    NextClipBoardViewerHWnd = IntPtr.Zero
    ToolTip.SetToolTip(CrbMan, "右按這裡, 以顯示轉換後的文字")
    ToolTip.SetToolTip(CrbFull, "當在其他程式複製文字後, 會馬上自動把轉換後的文字存回剪貼薄上")
    ToolTip.SetToolTip(CrbSim, "當在其他程式複製文字後, 會馬上自動把轉換後的文字存回剪貼薄上")
    ToolTip.SetToolTip(CcbAutoReplace, "注意! 自動轉換後 .... 會用新文字取代原有的文字")
    ToolTip.SetToolTip(CbtFull, "剪貼薄上的文字轉換後, 再存回剪貼薄上")
    ToolTip.SetToolTip(CbtSim, "剪貼薄上的文字轉換後, 再存回剪貼薄上")
  End Sub

  Private Sub CfmMain_Closed(sender As Object, e As System.EventArgs) Handles MyBase.Closed
    ' Leaves the clipboard viewer chain so later notices are not sent to a window that has closed.
    ChangeClipboardChain(Handle, NextClipBoardViewerHWnd)
    NextClipBoardViewerHWnd = IntPtr.Zero
  End Sub

  Private Sub CcbAutoReplace_Click(sender As System.Object, e As System.EventArgs) Handles CcbAutoReplace.Click
    ' Click fires only when the user clicks, not when code sets Checked, so only user choices are
    ' stored here.
    vAutoReplace = CcbAutoReplace.Checked
  End Sub

  Private Sub CbtFullSim_MouseEnter(sender As Object, e As EventArgs) Handles CbtFull.MouseEnter, CbtSim.MouseEnter
    ' Keeps a manual button click from pasting back automatically. The saved choice comes back on
    ' MouseLeave.
    CcbAutoReplace.Checked = False
  End Sub

  Private Sub CbtFullSim_MouseLeave(sender As Object, e As EventArgs) Handles CbtFull.MouseLeave, CbtSim.MouseLeave
    CcbAutoReplace.Checked = vAutoReplace
  End Sub

  Private Sub CbtFullSim_Click(sender As System.Object, e As System.EventArgs) Handles CbtFull.Click, CbtSim.Click
    CcbAutoReplace.Checked = False                           '先關閉自動取代
    P_conv(CType(sender, Button).Name = "CbtFull")          '點擊後立刻轉換
    CcbAutoReplace.Checked = vAutoReplace
  End Sub

  Private Sub P_conv(vToFull As Boolean)
    If Clipboard.ContainsText Then
      Dim vNew As String
      If vToFull = True Then
        vNew = StrConv(Clipboard.GetText, vbTraditionalChinese, 2052)
      Else
        vNew = StrConv(Clipboard.GetText, vbSimplifiedChinese, 2052)
      End If
      ' Hiding the checkbox makes WndProc only pass on the clipboard notice our own SetText raises,
      ' which would otherwise convert again in an endless loop.
      CcbAutoReplace.Visible = False                         '防止之下, 清除剪貼板時, 不會一起被觸發先
      Clipboard.SetText(vNew)
      ' Shows the checkbox again only in auto mode, which turns WndProc conversion back on. In
      ' manual mode it stays hidden.
      CcbAutoReplace.Visible = Not CrbMan.Checked
      If Me.Width > 400 Then
        ' Drops the oldest entry first, so the list peaks at 31 items. At 31 items one is removed
        ' and one is added.
        If ClbOut.Items.Count > 30 Then ClbOut.Items.RemoveAt(0)
        ClbOut.Items.Add(vNew)
        ClbOut.TopIndex = ClbOut.Items.Count - 1
      End If
      If CcbAutoReplace.Checked = True Then                  '可能在轉換时, 剛巧, 用家放開了 ctrl 鍵
        ' Polls every 100 ms on the UI thread, which blocks the form until Ctrl is released.
        While My.Computer.Keyboard.CtrlKeyDown
          System.Threading.Thread.Sleep(100)
        End While
        System.Threading.Thread.Sleep(100)                    '確保原剪貼板文字, 已清除
        ' Sends Ctrl+V to whichever window has focus, pasting the converted text in place of the
        ' copied text.
        SendKeys.Send("^v")
      End If
    End If
  End Sub

  Private Sub CrbMan_Click(sender As System.Object, e As System.EventArgs) Handles CrbMan.Click
    If CcbAutoReplace.Visible = True Then                   '解除自動模式
      vAutoReplace = False
      CcbAutoReplace.Checked = False
      lblMsg.Visible = True
      CcbAutoReplace.Visible = False
      CbtFull.Enabled = True
      CbtSim.Enabled = True
      CbtFull.BackColor = DefaultBackColor
      CbtSim.BackColor = DefaultBackColor
      CrbFull.BackColor = DefaultBackColor
      CrbSim.BackColor = DefaultBackColor
      ' Leaves the chain, and zeroing the handle lets CrbFullSim_Click register again later.
      ChangeClipboardChain(Handle, NextClipBoardViewerHWnd)
      NextClipBoardViewerHWnd = IntPtr.Zero
    End If
  End Sub

  Private Sub CrbFullSim_Click(sender As System.Object, e As System.EventArgs) Handles CrbFull.Click, CrbSim.Click
    If CcbAutoReplace.Visible = False Then
      ' Registers only once, so switching between the two auto modes does not add this form to the
      ' chain twice.
      If NextClipBoardViewerHWnd = IntPtr.Zero Then NextClipBoardViewerHWnd = SetClipboardViewer(Handle)
      lblMsg.Visible = False
      CcbAutoReplace.Visible = True
    End If
    ' Greys out and highlights the button for the active direction, because auto mode already
    ' converts that way.
    If sender.name = "CrbFull" Then
      CbtFull.Enabled = False
      CbtFull.BackColor = Color.Yellow
      CbtSim.Enabled = True
      CbtSim.BackColor = DefaultBackColor
      CrbFull.BackColor = Color.Yellow
      CrbSim.BackColor = DefaultBackColor
    Else
      CbtSim.Enabled = False
      CbtSim.BackColor = Color.Yellow
      CbtFull.Enabled = True
      CbtFull.BackColor = DefaultBackColor
      CrbSim.BackColor = Color.Yellow
      CrbFull.BackColor = DefaultBackColor
    End If

  End Sub

  Private Sub CrbMan_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CrbMan.MouseUp
    ' The checks need exact modifier equality. Shift alone toggles UseMyScale between 0 and 1, and
    ' Ctrl alone toggles it between 0 and 2.
    If e.Button = Windows.Forms.MouseButtons.Right And Control.ModifierKeys = Keys.Shift Then
      If GetSetting("Obritro", "TextHK", "UseMyScale", 0) <> 0 Then
        SaveSetting("Obritro", "TextHK", "UseMyScale", 0)
      Else
        SaveSetting("Obritro", "TextHK", "UseMyScale", 1)
      End If
      ' Passing True keeps the current narrow or wide state and reapplies the width with the new
      ' scale.
      P_WinSize(True)
    ElseIf e.Button = Windows.Forms.MouseButtons.Right And Control.ModifierKeys = Keys.Control Then
      If GetSetting("Obritro", "TextHK", "UseMyScale", 0) <> 0 Then
        SaveSetting("Obritro", "TextHK", "UseMyScale", 0)
      Else
        SaveSetting("Obritro", "TextHK", "UseMyScale", 2)
      End If
      P_WinSize(True)
    ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
      ' A plain right-click switches between the narrow and wide widths.
      P_WinSize(False)
    End If
  End Sub

  Private Sub P_WinSize(vSameStatu As Boolean)
    ' A width over 400 counts as wide. At a factor of 1.25, the wide width is 875 and the narrow
    ' width is 230.
    If Me.Width > 400 Then
      Me.Width = IIf(vSameStatu, 700, 184) * GetScreenFactor()
    Else
      Me.Width = IIf(vSameStatu, 184, 700) * GetScreenFactor()
    End If
  End Sub

  Private Function GetScreenFactor() As Single
    ' A setting of 0 means no scaling, and 2 means a fixed 1.25. Any other value measures the
    ' display.
    If GetSetting("Obritro", "TextHK", "UseMyScale", 0) = 0 Then
      Return 1
    ElseIf GetSetting("Obritro", "TextHK", "UseMyScale", 0) = 2 Then
      Return 1.25
    Else
      Dim g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
      Dim desktop As IntPtr = g.GetHdc()
      Dim LogicalScreenHeight As Integer = GetDeviceCaps(desktop, cVERTRES)
      Dim PhysicalScreenHeight As Integer = GetDeviceCaps(desktop, cDESKTOPVERTRES)
      g.ReleaseHdc(desktop)
      g.Dispose()
      ' Divides the GDI DESKTOPVERTRES height by the VERTRES height. For example, 1080 physical
      ' over 864 logical gives 1.25.
      Return PhysicalScreenHeight / LogicalScreenHeight
    End If
  End Function

End Class
