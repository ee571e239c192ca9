Module pj_util

    Function utl_replace(ByRef s As String, ByRef f As String, ByRef t As String) As String
        'replaces f with t in s ,  VB:Replace
        On Error GoTo err_main
        Dim sl As Short, i As Short
        Dim fl As Short, f1 As Short
        Dim tmp As String
        sl = Len(s) : fl = Len(f) : tmp = ""
        i = 1
        Do While i <= sl
            f1 = InStr(i, s, f)
            If (f1 = 0) Then
                tmp = tmp + Mid(s, i)
                Exit Do
            Else
                tmp = tmp + Mid(s, i, f1 - i) + t
                i = f1 + fl
            End If
        Loop

        utl_replace = tmp
        Exit Function

err_main:
        utl_replace = ""
        Exit Function
    End Function

    Function utl_trim(ByRef s As String) As String
        Dim i, j As Short
        Dim sl As Object
        Dim a As Short
        sl = Len(s)
        For i = 1 To sl
            a = Asc(Mid(s, i, 1))
            If (a > 32 And a <> 160) Then Exit For
        Next i
        For j = sl To i + 1 Step -1
            a = Asc(Mid(s, j, 1))
            If (a > 32 And a <> 160) Then Exit For
        Next j
        If (i = 0 Or i > sl) Then
            utl_trim = ""
        Else
            utl_trim = Mid(s, i, j - i + 1)
        End If

    End Function

    Function utl_str2int(ByRef s As String) As Short
        On Error GoTo err_main
        utl_str2int = s
        Exit Function

err_main:
        utl_str2int = -1
        Exit Function
    End Function

    Function utl_decsep() As String
        On Error GoTo err_main
        Dim s As String, v As Object
        s = ".1"
        v = CDbl(s)
        utl_decsep = "."
        Exit Function

err_main:
        utl_decsep = ","
        Exit Function
    End Function
    Function utl_trimx(ByRef s As String) As String
        ' function removes white space multiplicity from string s

        Dim i, j As Short
        Dim sl As Object
        Dim a As Short
        Dim c As String, sa As String

        sl = Len(s) : sa = "" : j = 0
        For i = 1 To sl
            c = Mid(s, i, 1)
            a = Asc(c)
            If (a = 30 Or a = 150 Or a = 151) Then
                sa = sa + "-" : j = True
            Else
                If (a > 32 And a <> 160) Then
                    sa = sa + c : j = True
                Else
                    If (j) Then
                        sa = sa + " " : j = False
                    End If
                End If
            End If

        Next i

        If (sa = "") Then
            utl_trimx = ""
        Else
            If (Not j) Then sa = Mid(sa, 1, Len(sa) - 1)

            utl_trimx = sa

        End If

    End Function

End Module
