' Stand-in for the Windows Script Host's WScript.Shell COM object, which Mono does not have:
' CreateObject("WScript.shell") in Common1.GetSubstance makes this class instead. It reads the
' target path of a Shell Link (.lnk) file: header, LinkTargetIDList, then LinkInfo.
<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(ByVal iPath As String) As WshShortcut
        Return New WshShortcut(iPath)
    End Function
End Class

Public Class WshShortcut
    Public TargetPath As String = ""

    Public Sub New(ByVal iPath As String)
        If IO.File.Exists(iPath) = False Then Exit Sub
        Dim aByte() As Byte = IO.File.ReadAllBytes(iPath)
        Dim iFlags As Integer = BitConverter.ToInt32(aByte, &H14)
        Dim i As Integer = &H4C
        If (iFlags And 1) <> 0 Then i += 2 + BitConverter.ToUInt16(aByte, i)
        If (iFlags And 2) = 0 Then Exit Sub
        TargetPath = getString(aByte, i + BitConverter.ToInt32(aByte, i + 16)) & getString(aByte, i + BitConverter.ToInt32(aByte, i + 24))
    End Sub

    Private Function getString(ByVal aByte() As Byte, ByVal i As Integer) As String
        Return Text.Encoding.Default.GetString(aByte, i, Array.IndexOf(aByte, CByte(0), i) - i)
    End Function
End Class
