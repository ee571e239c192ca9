Module w32_file

    Public Function getFileOpen(ByRef path As Object, ByRef file As Object, ByVal filter As Object, ByRef ext As Object, ByRef title As Object) As String
        Dim result As String
        Dim a As Object
        Dim s As Object

        Dim f1 As String = file + Space(255 - Len(file)) + Chr(0)

        Dim i As Object = InStr(filter, "|")

        Do While i > 0
            filter = Trim(Left(filter, i - 1)) & Chr(0) & Trim(Mid(filter, i + 1))
            i = InStr(filter, "|")
        Loop

        filter = filter + New String(Chr(0), 2)
        If title = "" Then title = "Open file"
        title = title + Chr(0)
        ext = ext + Chr(0)
        path = path + Chr(0)

        s = Space(255) & Chr(0)

        fs.lStructSize = Len(fs)
        fs.hwndOwner = 0
        fs.lpstrFilter = filter
        fs.nFilterIndex = 1
        fs.lpstrTitle = title
        fs.lpstrFile = f1
        fs.nMaxFile = Len(f1)

        fs.lpstrFileTitle = s
        fs.nMaxFileTitle = Len(s)
        fs.lpstrInitialDir = path

        fs.flags = w32_file.OFN_EXPLORER + w32_file.OFN_ALLOWMULTISELECT + w32_file.OFN_NOCHANGEDIR + w32_file.OFN_HIDEREADONLY
        fs.lpstrDefExt = ext
        fs.hInstance = 0
        fs.lpstrCustomFilter = 0
        fs.nMaxCustFilter = 0
        fs.nFileOffset = 0
        fs.nFileExtension = 0
        fs.lCustData = 0

        fs.lpfnHook = 0
        fs.lpTemplateName = 0

        a = w32_file.GetOpenFileName(fs)
        If a = 1 Then
            result = fs.lpstrFile

            i = InStr(result, Chr(0))

            If i > 0 Then result = Left(result, i - 1)
        Else
            result = ""
        End If

        getFileOpen = result

    End Function
    Public Declare Function GetOpenFileName Lib "comdlg32.dll" Alias "GetOpenFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Integer

    Public Const OFN_READONLY As Integer = 1
    Public Const OFN_OVERWRITEPROMPT As Integer = 2
    Public Const OFN_HIDEREADONLY As Integer = 4
    Public Const OFN_NOCHANGEDIR As Integer = 8
    Public Const OFN_SHOWHELP As Integer = 16
    Public Const OFN_ENABLEHOOK As Integer = 32
    Public Const OFN_ENABLETEMPLATE As Integer = 64
    Public Const OFN_ENABLETEMPLATEHANDLE As Integer = 128
    Public Const OFN_NOVALIDATE As Integer = 256
    Public Const OFN_ALLOWMULTISELECT As Integer = 512
    Public Const OFN_EXTENSIONDIFFERENT As Integer = 1024
    Public Const OFN_PATHMUSTEXIST As Integer = 2048
    Public Const OFN_FILEMUSTEXIST As Integer = 4096
    Public Const OFN_CREATEPROMPT As Integer = 8192
    Public Const OFN_SHAREAWARE As Integer = 16384
    Public Const OFN_NOREADONLYRETURN As Integer = 32768
    Public Const OFN_NOTESTFILECREATE As Integer = 65536
    Public Const OFN_NONETWORKBUTTON As Integer = 131072
    Public Const OFN_NOLONGNAMES As Integer = 262144
    'OFN fore NT5....
    Public Const OFN_EXPLORER As Integer = 524288
    Public Const OFN_NODEREFERENCELINKS As Integer = 1048576
    Public Const OFN_LONGNAMES As Integer = 2097152

    Public Const OFS_MAXPATHNAME As Short = 128
    Public Const OFN_SHAREFALLTHROUGH As Short = 2
    Public Const OFN_SHARENOWARN As Short = 1
    Public Const OFN_SHAREWARN As Short = 0

    Structure OPENFILENAME
        Dim lStructSize As Integer
        Dim hwndOwner As Integer
        Dim hInstance As Integer
        Dim lpstrFilter As String
        Dim lpstrCustomFilter As Integer
        Dim nMaxCustFilter As Integer
        Dim nFilterIndex As Integer
        Dim lpstrFile As String
        Dim nMaxFile As Integer
        Dim lpstrFileTitle As String
        Dim nMaxFileTitle As Integer
        Dim lpstrInitialDir As String
        Dim lpstrTitle As String
        Dim flags As Integer
        Dim nFileOffset As Short
        Dim nFileExtension As Short
        Dim lpstrDefExt As String
        Dim lCustData As Integer
        Dim lpfnHook As Integer
        Dim lpTemplateName As Integer
    End Structure

    Dim fs As OPENFILENAME


    Public Function getFileSave(ByRef path As Object, ByRef file As Object, ByVal filter As Object, ByRef ext As Object, ByRef title As Object) As String
        Dim result As String
        Dim a As Object
        Dim s As Object

        Dim f1 As String = file + Space(255 - Len(file)) + Chr(0)

        Dim i As Object = InStr(filter, "|")

        Do While i > 0
            filter = Trim(Left(filter, i - 1)) & Chr(0) & Trim(Mid(filter, i + 1))
            i = InStr(filter, "|")
        Loop

        filter = filter + New String(Chr(0), 2)
        If title = "" Then title = "Save file"
        title = title + Chr(0)
        ext = ext + Chr(0)
        path = path + Chr(0)

        s = Space(255) & Chr(0)

        fs.lStructSize = Len(fs)
        fs.hwndOwner = 0
        fs.lpstrFilter = filter
        fs.nFilterIndex = 1
        fs.lpstrTitle = title
        fs.lpstrFile = f1
        fs.nMaxFile = Len(f1)

        fs.lpstrFileTitle = s
        fs.nMaxFileTitle = Len(s)
        fs.lpstrInitialDir = path

        fs.flags = w32_file.OFN_EXPLORER + w32_file.OFN_ALLOWMULTISELECT + w32_file.OFN_NOCHANGEDIR + w32_file.OFN_HIDEREADONLY
        fs.lpstrDefExt = ext
        fs.hInstance = 0
        fs.lpstrCustomFilter = 0
        fs.nMaxCustFilter = 0
        fs.nFileOffset = 0
        fs.nFileExtension = 0
        fs.lCustData = 0

        fs.lpfnHook = 0
        fs.lpTemplateName = 0

        a = w32_file.GetSaveFileName(fs)
        If a = 1 Then
            result = fs.lpstrFile

            i = InStr(result, Chr(0))

            If i > 0 Then result = Left(result, i - 1)
        Else
            result = ""
        End If

        getFileSave = result

    End Function
    Public Declare Function GetSaveFileName Lib "comdlg32.dll" Alias "GetSaveFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Integer

End Module
