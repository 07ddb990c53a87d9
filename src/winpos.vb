''' <summary>
''' Saves and restores each form's window state, border style, size and position in the settings
''' file, under a section named after the form.
''' </summary>
Module WinPos


    Public Sub loadWinPos(ByRef iForm As Form)
        With iForm
            ' Saved strings convert implicitly to numbers or enums; a missing key falls back to
            ' the current value.
            .Size = New Size(getIniData(getIniPath, .Name, "Width", .Width), getIniData(getIniPath, .Name, "Height", .Height))
            .Location = New Point(getIniData(getIniPath, .Name, "Left", .Left), getIniData(getIniPath, .Name, "Top", .Top))
            .WindowState = getIniData(getIniPath, .Name, "WindowsState", .WindowState)
            .FormBorderStyle = getIniData(getIniPath, .Name, "FormBorderStyle", .FormBorderStyle)
        End With
    End Sub


    Public Sub saveWinPos(ByRef iForm As Form)
        'WindowsState, FormBorderStyle은 일반모드에서만 가능
        '왼쪽메뉴서치, 직접검색창 숨김 메뉴에 따라, 윈도우 크기 변경을 위해
        With iForm
            setIniData(getIniPath, .Name, "WindowsState", .WindowState)
            setIniData(getIniPath, .Name, "FormBorderStyle", .FormBorderStyle)
            ' State and border are saved before this reset, so the stored bounds belong to a
            ' normal sizable window, which the form then remains.
            .WindowState = FormWindowState.Normal
            .FormBorderStyle = FormBorderStyle.Sizable
            setIniData(getIniPath, .Name, "Width", .Width)
            setIniData(getIniPath, .Name, "Height", .Height)
            setIniData(getIniPath, .Name, "Left", .Left)
            setIniData(getIniPath, .Name, "Top", .Top)
        End With
    End Sub

End Module
