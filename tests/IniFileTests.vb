Partial Public Class YFSearchTests
    ''' <summary>
    ''' A new random directory under the system temp path, created once for the whole test class.
    ''' </summary>
    Private Shared ReadOnly strTempDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)).FullName

    Shared Sub New()
        ' Paths built from AppData then resolve inside the temp directory.
        Environment.SetEnvironmentVariable("AppData", strTempDir)
    End Sub

    <Fact>
    Public Sub IniSettings()
        Dim strFile As String = IO.Path.Combine(strTempDir, "settings.ini")
        Assert.True(setIniData(strFile, "Main", "Keyword", "검색어 one"))
        setIniData(strFile, "Main", "Path", "C:\Data")
        setIniData(strFile, "Other", "Path", "D:\")
        ' The file begins with FF FE, the UTF-16 little-endian byte order mark.
        Assert.Equal(New Byte() {&HFF, &HFE}, IO.File.ReadAllBytes(strFile).Take(2))
        ' Section and key lookups ignore case: "main" and "KEYWORD" find the value written under
        ' "Main" and "Keyword".
        Assert.Equal("검색어 one", getIniData(strFile, "main", "KEYWORD", ""))
        Assert.Equal("none", getIniData(strFile, "Main", "Missing", "none"))

        ' Deleting one key leaves the section's other keys in place.
        delIniKey(strFile, "Main", "Keyword")
        Assert.Equal("none", getIniData(strFile, "Main", "Keyword", "none"))
        Assert.Equal("C:\Data", getIniData(strFile, "Main", "Path", ""))
        ' Removing section Main leaves section Other intact.
        delIniSection(strFile, "Main", "", "")
        Assert.Equal("none", getIniData(strFile, "Main", "Path", "none"))
        Assert.Equal("D:\", getIniData(strFile, "Other", "Path", ""))
    End Sub

    <Fact>
    Public Sub IniValueOver1023CharactersComesBackCut()
        Dim strFile As String = IO.Path.Combine(strTempDir, "long.ini")
        ' 1500 characters are written, but only the first 1023 are read back.
        setIniData(strFile, "Main", "Long", New String("a"c, 1500))
        Assert.Equal(New String("a"c, 1023), getIniData(strFile, "Main", "Long", ""))
    End Sub

    <Fact>
    Public Sub RefreshIniFileDropsLineBreaksAtTheStart()
        Dim strFile As String = IO.Path.Combine(strTempDir, "refresh.ini")
        ' The bytes are the mark, then CR LF in UTF-16 (13 0 10 0), then "[" (91 0); the refresh
        ' keeps the mark and drops the leading line break.
        IO.File.WriteAllBytes(strFile, New Byte() {&HFF, &HFE, 13, 0, 10, 0, 91, 0})
        refreshIniFile(strFile)
        Assert.Equal(New Byte() {&HFF, &HFE, 91, 0}, IO.File.ReadAllBytes(strFile))
        Dim aByte() As Byte = {&HFF, &HFE, 91, 0, 65, 0, 93, 0, 13, 0, 10, 0}
        IO.File.WriteAllBytes(strFile, aByte)
        refreshIniFile(strFile)
        ' A file that does not start with a line break, "[A]" plus CR LF, is written back
        ' unchanged byte for byte.
        Assert.Equal(aByte, IO.File.ReadAllBytes(strFile))
    End Sub
End Class
