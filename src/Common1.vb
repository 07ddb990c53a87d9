''' <summary>
''' Builds paths beside the settings file, finds an existing folder for a path, reads shortcut
''' targets, fills combo box autocomplete and caches file icons in a caller's ImageList.
''' extensionList grows in step with the images added here, so a key's position in it plus
''' DEFAULT_IMAGE_COUNT is that icon's image index; this holds only while the ImageList starts with
''' DEFAULT_IMAGE_COUNT images and gains others only through getIconIndex.
''' </summary>
Module Common1
    Private extensionList As New List(Of String)
    Public DEFAULT_IMAGE_COUNT As Integer = 0
    Public Function getFavoritePath() As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(getIniPath()), "Favorite1.lst")
    End Function

    Public Function getKeywordLogPath(Optional ByVal iNum As Integer = 1) As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(getIniPath()), "KeywordLog" & iNum.ToString & ".lst")
    End Function

    ''' <summary>
    ''' Drops trailing parts until an existing folder remains, e.g. C:\a\b\c with only C:\a present
    ''' returns C:\a. If even the root is missing, returns iPath2, or the desktop path with a
    ''' trailing backslash when iPath2 is empty or absent.
    ''' </summary>
    Public Function getValidlDir(ByVal iPath1 As String, Optional ByVal iPath2 As String = "") As String
        Dim strValue1 As String = iPath1
        Dim strValue2 As String = iPath2
        If strValue2 = "" OrElse IO.Directory.Exists(strValue2) = False Then strValue2 = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
        While Not IO.Directory.Exists(strValue1)
            If IO.Path.GetPathRoot(strValue1) = strValue1 Then
                strValue1 = strValue2
                Exit While
            End If
            strValue1 = IO.Path.GetDirectoryName(strValue1)
        End While
        Return strValue1
    End Function

    Public Function GetSubstance(ByRef ShortCutFile As String) As String '문자열은 Ref로 해야본문이 변경된다.
        With CreateObject("WScript.shell")
            Return .CreateShortcut(ShortCutFile).TargetPath
        End With
    End Function

    Public Function getReadmePath() As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly.Location), "readme.pdf")
    End Function

    Public Function getIconIndex(ByVal iPath1 As String, ByVal iImageList As ImageList) As Integer
        ' Stays 1 for names without an extension, so such files never add an icon.
        Dim iIndex As Integer = 1
        Dim strExt As String = IO.Path.GetExtension(iPath1).ToLower.TrimStart("."c)
        Dim iExcludeList As New List(Of String)
        iExcludeList.Add("exe")
        iExcludeList.Add("icon")
        iExcludeList.Add("ico")
        iExcludeList.Add("sys")
        iExcludeList.Add("lnk")
        iExcludeList.Add("msi")
        iExcludeList.Add("dll")
        Dim iExtListIndex As Integer

        Dim bExcludeExt As Boolean = False
        ' These types are cached per full path, one image per file, while other files share one
        ' entry per lowercase extension.
        If iExcludeList.IndexOf(strExt) > -1 Then bExcludeExt = True
        If bExcludeExt Then
            iExtListIndex = extensionList.IndexOf(iPath1)
        Else
            iExtListIndex = extensionList.IndexOf(strExt)
        End If
        If strExt.Length > 0 Then
            If iExtListIndex > -1 Then
                iIndex = iExtListIndex + DEFAULT_IMAGE_COUNT
            Else
                If bExcludeExt Then
                    iImageList.Images.Add(Drawing.Icon.ExtractAssociatedIcon(iPath1).ToBitmap)
                    extensionList.Add(iPath1)
                Else
                    iImageList.Images.Add(Drawing.Icon.ExtractAssociatedIcon(iPath1).ToBitmap)
                    extensionList.Add(strExt)
                End If
                ' Example: with DEFAULT_IMAGE_COUNT 2 and an empty cache, the first .txt file adds
                ' an image and returns 0 + 2 = 2; later .txt files find index 0 and also get 2.
                iIndex = extensionList.Count - 1 + DEFAULT_IMAGE_COUNT
            End If
        End If
        Return iIndex
    End Function

    Public Sub setAutoComplete(ByVal iCombobox As ComboBox, Optional ByVal iPath As String = "")
        Dim isc As New AutoCompleteStringCollection
        With iCombobox
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            ' With no path the suggestions are the current items, which must all be strings for
            ' the cast; a missing file leaves the collection empty, replacing earlier suggestions.
            If iPath = "" Then
                isc.AddRange(.Items.Cast(Of String).ToArray)
            Else
                If IO.File.Exists(iPath) Then isc.AddRange(IO.File.ReadAllLines(iPath, System.Text.Encoding.UTF8))
            End If
            .AutoCompleteCustomSource = isc
        End With
    End Sub

End Module
