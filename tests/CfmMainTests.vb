Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CfmMainTests

  <Fact>
  Public Sub StartsNarrowInManualMode()
    Using f As New CfmMain()
      f.Show()
      Application.DoEvents()
      Assert.Equal(184, f.Width)
      Assert.True(f.CrbMan.Checked)
      Assert.True(f.lblMsg.Visible)
      Assert.False(f.CcbAutoReplace.Visible)
    End Using
  End Sub

End Class
