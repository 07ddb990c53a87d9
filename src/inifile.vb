' Reads and writes key values in an INI file through the Win32 profile functions, and places that
' file in a folder under AppData named after the assembly. setIniData prepares the file before
' each write: a missing file is created holding only a UTF-16 little-endian byte-order mark, while
' an existing one has stray line breaks near its start removed. getIniPath caches its result, so
' the folder is checked and created only on the first call.
Imports System.Runtime.InteropServices
Imports System.Text

Module IniFile

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32.dll" (ByVal lpApplicationName As String, _
ByVal lpKeyName As String, ByVal lpDefault As String, _
<MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As StringBuilder, _
ByVal nSize As UInt32, ByVal lpFileName As String) As UInt32

    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", CharSet:=CharSet.Auto)>
    Private Function WritePrivateProfileString(ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpString As String, _
    ByVal lpFilename As String) As Boolean
    End Function

    Private strIniPath As String = Nothing

    ''' <summary>
    ''' Values longer than 1023 characters are cut to fit the 1024-character buffer; a missing key
    ''' or file returns strDefault.
    ''' </summary>
    Public Function getIniData(ByRef strFileName As String, ByRef strSection As String, ByRef strKey As String, ByRef strDefault As String) As String
        ' Ini파일의 섹션 및 키에 대한 값을 읽는다.
        Dim stReturn As New StringBuilder(1024)

        Call GetPrivateProfileString(strSection, strKey, strDefault, stReturn, stReturn.Capacity, strFileName)

        Return stReturn.ToString
    End Function


    Public Function setIniData(ByRef strFileName As String, ByRef strSection As String, ByRef strKey As String, ByRef strValue As String) As Boolean
        ' Ini파일의 섹션 및 키()에 대한 값(strValue)을 쓴다.

        If System.IO.File.Exists(strFileName) = False Then
            createNewIniFile(strFileName)
        Else

            refreshIniFile(strFileName)
        End If

        Return WritePrivateProfileString(strSection, strKey, strValue, strFileName) 'Retruns Setion넣으면 해당 Key에 해당 Value를 corrrent ini File에 기록함
    End Function

    Public Sub createNewIniFile(ByVal iPath1 As String)
        'iPath1을 기준으로 ini 파일 생성
        Dim aByte() As Byte = {&HFF, &HFE}
        System.IO.File.WriteAllBytes(iPath1, aByte)
    End Sub

    Public Sub refreshIniFile(ByVal Path1 As String)
        '기존 ini file에 무분별하게 생성된 \n\0등을 제거한다.

        Dim readByte() As Byte = System.IO.File.ReadAllBytes(Path1)
        Dim writeByte() As Byte = {}
        Dim i As Long = 0

        ' Only the first five bytes are checked: a 10 or 13 there is dropped together with the
        ' byte after it. Example: FF FE 0D 00 0A 00 5B 00 becomes FF FE 5B 00.
        For j As Long = 0 To readByte.Length - 1
            If j < 5 Then
                If readByte(j) = 10 Or readByte(j) = 13 Then
                    '10는 \n 0x0a를 의미한다.
                    '13은 \0x0d를 의미한다.
                    j = j + 1
                    Continue For
                End If
            Else
                ' Reaching byte 5 with nothing dropped means the start is clean, so the file is
                ' left unwritten.
                If j = i Then Exit Sub
            End If

            ReDim Preserve writeByte(i) '동적 배열을 이동
            writeByte(i) = readByte(j) '새로 만들어진 배열의 i번째의 값을 읽어들인 배열의 j번째 값과 같게한다.

            i = i + 1
        Next

        System.IO.File.WriteAllBytes(Path1, writeByte)
    End Sub

    Public Sub delIniKey(ByRef strFileName As String, ByRef strSection As String, ByRef strKey As String)
        ' A Nothing value deletes the key; in delIniSection a Nothing key deletes the whole
        ' section.
        WritePrivateProfileString(strSection, strKey, Nothing, strFileName)
    End Sub


    Public Sub delIniSection(ByRef strFileName As String, ByRef strSection As String, ByRef strKey As String, ByRef strValue As String)
        WritePrivateProfileString(strSection, Nothing, Nothing, strFileName)
    End Sub

    Public Function getIniPath() As String
        ' Example result: %AppData%\Name\Name.ini, where Name is the assembly name.
        If strIniPath = Nothing Then
            strIniPath = System.Environment.GetEnvironmentVariable("AppData")
            strIniPath = IO.Path.Combine(strIniPath, My.Application.Info.AssemblyName)
            If (System.IO.Directory.Exists(strIniPath) = False) Then
                System.IO.Directory.CreateDirectory(strIniPath)
            End If
            strIniPath = IO.Path.Combine(strIniPath, My.Application.Info.AssemblyName) & ".ini" 'iniPAth 겟
        End If
        Return strIniPath
    End Function

End Module
