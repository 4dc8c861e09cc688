' Stand-in for Microsoft.VisualBasic's StrConv, whose Chinese conversions throw
' PlatformNotSupportedException under Mono. It has no Namespace, so it sits in the root namespace
' TextHK, where CfmMain's calls find it before the Microsoft.VisualBasic import. The text goes to
' OpenCC (Debian's libopencc1.1): s2t.json to Traditional, t2s.json to Simplified.
Imports System.Runtime.InteropServices
Imports System.Text

Friend Module StrConvStandIn

  <DllImport("libopencc.so.1.1")> Private Function opencc_open(ByVal configFileName As String) As IntPtr
  End Function

  <DllImport("libopencc.so.1.1")> Private Function opencc_convert_utf8(ByVal opencc As IntPtr, ByVal input As Byte(), ByVal length As IntPtr) As IntPtr
  End Function

  <DllImport("libopencc.so.1.1")> Private Sub opencc_convert_utf8_free(ByVal str As IntPtr)
  End Sub

  <DllImport("libopencc.so.1.1")> Private Function opencc_close(ByVal opencc As IntPtr) As Integer
  End Function

  ''' <summary>
  ''' Only the two Chinese conversions are served; OpenCC needs no LocaleID.
  ''' </summary>
  Friend Function StrConv(str As String, Conversion As VbStrConv, LocaleID As Integer) As String
    Dim vOpenCC As IntPtr = opencc_open(If(Conversion = VbStrConv.TraditionalChinese, "s2t.json", "t2s.json"))
    Dim vInput As Byte() = Encoding.UTF8.GetBytes(str)
    Dim vOutput As IntPtr = opencc_convert_utf8(vOpenCC, vInput, New IntPtr(vInput.Length))
    Dim vLength As Integer = 0
    While Marshal.ReadByte(vOutput, vLength) <> 0
      vLength += 1
    End While
    Dim vBytes(vLength - 1) As Byte
    Marshal.Copy(vOutput, vBytes, 0, vLength)
    opencc_convert_utf8_free(vOutput)
    opencc_close(vOpenCC)
    Return Encoding.UTF8.GetString(vBytes)
  End Function

End Module
