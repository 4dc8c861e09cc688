Imports System.Diagnostics
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CfmMainTests
  Implements IDisposable

  ' Each test starts unscaled (UseMyScale 0); the user's own setting comes back afterwards.
  Private ReadOnly vSetting As String = GetSetting("Obritro", "TextHK", "UseMyScale", 0)

  Public Sub New()
    SaveSetting("Obritro", "TextHK", "UseMyScale", 0)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    SaveSetting("Obritro", "TextHK", "UseMyScale", vSetting)
  End Sub

  ''' <summary>
  ''' Copies text as another program does, with xsel; Nothing clears the clipboard.
  ''' </summary>
  Private Shared Sub Xsel(vText As String)
    Dim vInfo As New ProcessStartInfo("xsel", If(vText Is Nothing, "-b -c", "-b -i")) With {.UseShellExecute = False, .RedirectStandardInput = True}
    Using p As Process = Process.Start(vInfo)
      p.StandardInput.Write(vText)
      p.StandardInput.Close()
      p.WaitForExit()
    End Using
    ' xsel -i serves the text from a child that takes the clipboard after the parent has exited.
    Dim vLimit As Date = Now.AddSeconds(5)
    While vText IsNot Nothing AndAlso Clipboard.GetText() <> vText AndAlso Now < vLimit
      Threading.Thread.Sleep(50)
    End While
  End Sub

  ''' <summary>
  ''' Runs xdotool, e.g. to right-click a control at its place on the screen.
  ''' </summary>
  Private Shared Sub Xdotool(vArgs As String)
    Process.Start("xdotool", vArgs).WaitForExit()
  End Sub

  Private Shared Function At(c As Control) As String
    Dim p As Drawing.Point = c.PointToScreen(New Drawing.Point(c.Width \ 2, c.Height \ 2))
    Return " mousemove " & p.X & " " & p.Y
  End Function

  ''' <summary>
  ''' Pumps the form's messages until the condition holds, for 3 seconds at most.
  ''' </summary>
  Private Shared Function PumpUntil(vCondition As Func(Of Boolean)) As Boolean
    Dim vLimit As Date = Now.AddSeconds(3)
    Do
      Application.DoEvents()
      If vCondition() Then Return True
      Threading.Thread.Sleep(20)
    Loop While Now < vLimit
    Return False
  End Function

  ''' <summary>
  ''' The next viewer in the clipboard chain, as the form keeps it.
  ''' </summary>
  Private Shared Function NextViewerOf(f As CfmMain) As IntPtr
    Return CType(GetType(CfmMain).GetField("NextClipBoardViewerHWnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), IntPtr)
  End Function

  Private Shared Function ShownForm() As CfmMain
    Dim f As New CfmMain()
    f.Show()
    Application.DoEvents()
    Return f
  End Function

  <Fact>
  Public Sub StartsNarrowInManualMode()
    Using f As CfmMain = ShownForm()
      Assert.Equal(184, f.Width)
      Assert.True(f.CrbMan.Checked)
      Assert.True(f.lblMsg.Visible)
      Assert.False(f.CcbAutoReplace.Visible)
    End Using
  End Sub

  <Fact>
  Public Sub ButtonsConvertTheClipboardText()
    Using f As CfmMain = ShownForm()
      Xsel("简体中文 汉字 发展")
      f.CbtFull.PerformClick()
      Assert.Equal("簡體中文 漢字 發展", Clipboard.GetText())
      Xsel("漢字 發展 臺灣")
      f.CbtSim.PerformClick()
      Assert.Equal("汉字 发展 台湾", Clipboard.GetText())
      ' Narrow: no history.
      Assert.Equal(0, f.ClbOut.Items.Count)
    End Using
  End Sub

  <Fact>
  Public Sub WideWindowKeepsAtMost31ResultsNewestLast()
    Using f As CfmMain = ShownForm()
      f.Width = 700
      For i As Integer = 0 To 30
        f.ClbOut.Items.Add("old" & i)
      Next
      Xsel("头发 后来")
      f.CbtFull.PerformClick()
      Assert.Equal(31, f.ClbOut.Items.Count)
      Assert.Equal("old1", f.ClbOut.Items(0))
      Assert.Equal("頭髮 後來", f.ClbOut.Items(30))
      Assert.True(f.ClbOut.TopIndex > 0)
    End Using
  End Sub

  <Fact>
  Public Sub ClipboardWithoutTextIsLeftAlone()
    Using f As CfmMain = ShownForm()
      f.Width = 700
      Xsel(Nothing)
      f.CbtSim.PerformClick()
      Assert.False(Clipboard.ContainsText())
      Assert.Equal(0, f.ClbOut.Items.Count)
    End Using
  End Sub

  <Fact>
  Public Sub AutomaticModeConvertsEachCopyInBothDirections()
    Dim f As CfmMain = ShownForm()
    Try
      f.CrbFull.PerformClick()
      Assert.True(f.CcbAutoReplace.Visible)
      Assert.False(f.lblMsg.Visible)
      Assert.False(f.CbtFull.Enabled)
      Assert.Equal(Drawing.Color.Yellow, f.CbtFull.BackColor)
      Xsel("简体中文 汉字 发展")
      Assert.True(PumpUntil(Function() Clipboard.GetText() = "簡體中文 漢字 發展"))
      f.CrbSim.PerformClick()
      Assert.True(f.CbtFull.Enabled)
      Assert.False(f.CbtSim.Enabled)
      ' With the box checked the conversion ends in a paste, a plain Ctrl+V, into the focused box.
      Xdotool(At(f.CcbAutoReplace) & " click 1")
      Assert.True(PumpUntil(Function() f.CcbAutoReplace.Checked))
      Dim vTarget As New TextBox()
      Dim vPaste As Keys
      AddHandler vTarget.KeyDown, Sub(o, e) If e.KeyCode = Keys.V Then vPaste = e.KeyData
      f.Controls.Add(vTarget)
      ' Under Mono, SendKeys goes to the active window.
      Xdotool("windowfocus --sync " & f.Handle.ToInt64())
      PumpUntil(Function() Form.ActiveForm Is f)
      vTarget.Focus()
      Xsel("漢字 發展 臺灣")
      Assert.True(PumpUntil(Function() Clipboard.GetText() = "汉字 发展 台湾"))
      Assert.True(PumpUntil(Function() vTarget.Text = "汉字 发展 台湾"))
      Assert.Equal(Keys.Control Or Keys.V, vPaste)
    Finally
      f.Close()
    End Try
  End Sub

  <Fact>
  Public Sub HoveringAButtonUnchecksTheAutoReplaceBoxUntilLeft()
    Dim f As CfmMain = ShownForm()
    Try
      f.CrbFull.PerformClick()
      Xdotool(At(f.CcbAutoReplace) & " click 1")
      Assert.True(PumpUntil(Function() f.CcbAutoReplace.Checked))
      Xdotool(At(f.CbtSim))
      Assert.True(PumpUntil(Function() Not f.CcbAutoReplace.Checked))
      Xdotool(At(f.CcbAutoReplace))
      Assert.True(PumpUntil(Function() f.CcbAutoReplace.Checked))
    Finally
      f.Close()
    End Try
  End Sub

  <Fact>
  Public Sub BackToManualStopsTheConversion()
    Dim f As CfmMain = ShownForm()
    Try
      f.CrbSim.PerformClick()
      f.CrbMan.PerformClick()
      Assert.True(f.lblMsg.Visible)
      Assert.False(f.CcbAutoReplace.Visible)
      Assert.True(f.CbtSim.Enabled)
      Xsel("漢字 發展")
      Assert.False(PumpUntil(Function() Clipboard.GetText() <> "漢字 發展"))
    Finally
      f.Close()
    End Try
  End Sub

  <Fact>
  Public Sub ClosingLeavesTheViewerChain()
    Dim f As CfmMain = ShownForm()
    f.CrbFull.PerformClick()
    f.Close()
    ' A later viewer is then the first in the chain, with no next viewer to pass notices to.
    Dim f2 As CfmMain = ShownForm()
    Try
      f2.CrbFull.PerformClick()
      Assert.Equal(IntPtr.Zero, NextViewerOf(f2))
    Finally
      f2.Close()
    End Try
  End Sub

  <Fact>
  Public Sub ViewerKeepsItsNextViewerUntilThatOneLeaves()
    Dim f1 As CfmMain = ShownForm()
    Dim f2 As CfmMain = ShownForm()
    Try
      f1.CrbFull.PerformClick()
      f2.CrbFull.PerformClick()
      Assert.Equal(f1.Handle, NextViewerOf(f2))
      ' WM_CHANGECBCHAIN, as Windows sends it: wParam the window that leaves, lParam the one after it.
      Dim ChainChange = Sub(vRemoved As IntPtr, vAfter As IntPtr)
                          GetType(CfmMain).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f2, {Message.Create(f2.Handle, &H30D, vRemoved, vAfter)})
                        End Sub
      ' A window further down leaves: f2 still passes notices to f1.
      ChainChange(New IntPtr(&H1234), New IntPtr(&H5678))
      Assert.Equal(f1.Handle, NextViewerOf(f2))
      ' f1, the last, leaves: f2 has no next viewer then.
      ChainChange(f1.Handle, IntPtr.Zero)
      Assert.Equal(IntPtr.Zero, NextViewerOf(f2))
    Finally
      f2.Close()
      f1.Close()
    End Try
  End Sub

  <Fact>
  Public Sub RightClickOnManualTogglesTheWidthAtTheSetScale()
    Dim f As CfmMain = ShownForm()
    Try
      Dim RightClick = Function(vKey As String) As Integer
                         Dim vWidth As Integer = f.Width
                         Xdotool("windowfocus --sync " & f.Handle.ToInt64() & At(f.CrbMan) & If(vKey = "", "", " keydown " & vKey) & " click 3")
                         PumpUntil(Function() f.Width <> vWidth)
                         ' Released only once the click is handled: Mono reads the key state as the events come in.
                         If vKey <> "" Then Xdotool("keyup " & vKey)
                         Return f.Width
                       End Function
      Assert.Equal(700, RightClick(""))
      Assert.Equal(184, RightClick(""))
      ' Ctrl: 0 -> 2, scale 1.25, same narrow/wide state.
      Assert.Equal(230, RightClick("ctrl"))
      Assert.Equal("2", GetSetting("Obritro", "TextHK", "UseMyScale"))
      Assert.Equal(875, RightClick(""))
      ' Ctrl again: back to 0.
      Assert.Equal(700, RightClick("ctrl"))
      ' Shift: 0 -> 1, the screen's physical over logical height, 1 on an X screen.
      RightClick("shift")
      Assert.Equal("1", GetSetting("Obritro", "TextHK", "UseMyScale"))
      Assert.Equal(700, f.Width)
      Assert.Equal(184, RightClick(""))
    Finally
      f.Close()
    End Try
  End Sub

End Class
