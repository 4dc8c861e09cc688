Imports System.Diagnostics
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CfmMainTests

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

End Class
