Partial Public Class YFSearchTests
    <Fact>
    Public Sub ShortcutTarget()
        ' Builds a minimal link file: a 0x4C-byte header, then a 0x1C-byte LinkInfo block, then
        ' two null-ended strings. As WshShortcut reads it, the flags at 0x14 equal 2, so there is
        ' no ID list and LinkInfo is present, and i stays at 0x4C. The offset at i+16, 0x1C,
        ' points at "C:\Data\" just past the block. The offset at i+24, 0x1C+9, skips those 8
        ' characters and their null to reach "report.txt". The two joined give
        ' "C:\Data\report.txt".
        Dim aByte(&H4C + &H1C - 1) As Byte
        aByte(0) = &H4C
        aByte(&H14) = 2
        aByte(&H4C + 16) = &H1C
        aByte(&H4C + 24) = &H1C + 9
        Dim strLink As String = IO.Path.Combine(strTempDir, "report.lnk")
        IO.File.WriteAllBytes(strLink, aByte.Concat(Text.Encoding.ASCII.GetBytes("C:\Data\" & vbNullChar & "report.txt" & vbNullChar)).ToArray)
        Assert.Equal("C:\Data\report.txt", GetSubstance(strLink))
        ' A path that does not exist gives an empty string.
        Assert.Equal("", GetSubstance(IO.Path.Combine(strTempDir, "new.lnk")))
    End Sub

    <Fact>
    Public Sub FileLocations()
        ' The expected paths use the entry assembly's name under strTempDir, which the shared
        ' constructor made AppData; the readme sits beside the assembly file instead.
        Dim iEntry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly
        Dim strDir As String = IO.Path.Combine(strTempDir, iEntry.GetName.Name)
        Assert.Equal(IO.Path.Combine(strDir, iEntry.GetName.Name & ".ini"), getIniPath)
        Assert.Equal(IO.Path.Combine(strDir, "Favorite1.lst"), getFavoritePath)
        Assert.Equal(IO.Path.Combine(strDir, "KeywordLog1.lst"), getKeywordLogPath)
        ' Passing 2 selects the second keyword log.
        Assert.Equal(IO.Path.Combine(strDir, "KeywordLog2.lst"), getKeywordLogPath(2))
        Assert.Equal(IO.Path.Combine(IO.Path.GetDirectoryName(iEntry.Location), "readme.pdf"), getReadmePath)
        ' Neither a nor b exists, so the expected result is the nearest existing parent,
        ' strTempDir.
        Assert.Equal(strTempDir, getValidlDir(IO.Path.Combine(strTempDir, "a", "b")))
    End Sub

    <Fact>
    Public Sub FileIcons()
        Dim iImageList As New ImageList
        iImageList.Images.Add(New Bitmap(16, 16))
        ' One image is already in the list, so the expected indexes below start at 1.
        DEFAULT_IMAGE_COUNT = iImageList.Images.Count
        For Each strName In {"a.txt", "b.TXT", "x.exe", "y.exe", "noext"}
            IO.File.WriteAllText(IO.Path.Combine(strTempDir, strName), "")
        Next
        ' Both .txt files share index 1 whatever the case of the extension, and the file with no
        ' extension also gets 1. Each .exe gets its own index, 2 and 3, which leaves four images
        ' in all.
        Assert.Equal(1, getIconIndex(IO.Path.Combine(strTempDir, "a.txt"), iImageList))
        Assert.Equal(1, getIconIndex(IO.Path.Combine(strTempDir, "b.TXT"), iImageList))
        Assert.Equal(2, getIconIndex(IO.Path.Combine(strTempDir, "x.exe"), iImageList))
        Assert.Equal(3, getIconIndex(IO.Path.Combine(strTempDir, "y.exe"), iImageList))
        Assert.Equal(1, getIconIndex(IO.Path.Combine(strTempDir, "noext"), iImageList))
        Assert.Equal(4, iImageList.Images.Count)
    End Sub

    <Fact>
    Public Sub AutoComplete()
        Dim iCombobox As New ComboBox
        iCombobox.Items.AddRange({"apple", "banana"})
        ' With no file argument, the custom source is filled from the combo box's own items.
        setAutoComplete(iCombobox)
        Assert.Equal(AutoCompleteMode.SuggestAppend, iCombobox.AutoCompleteMode)
        Assert.Equal(AutoCompleteSource.CustomSource, iCombobox.AutoCompleteSource)
        Assert.Equal({"apple", "banana"}, iCombobox.AutoCompleteCustomSource.Cast(Of String))
        Dim strFile As String = IO.Path.Combine(strTempDir, "keywords.lst")
        ' Korean text in UTF-8 checks that the lines are read back with every character intact.
        IO.File.WriteAllLines(strFile, {"검색어", "two"}, Text.Encoding.UTF8)
        setAutoComplete(iCombobox, strFile)
        Assert.Equal({"검색어", "two"}, iCombobox.AutoCompleteCustomSource.Cast(Of String))
        ' A missing file leaves the custom source empty instead of keeping the earlier entries.
        setAutoComplete(iCombobox, strFile & ".missing")
        Assert.Empty(iCombobox.AutoCompleteCustomSource)
    End Sub
End Class
