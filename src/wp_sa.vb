' Checks a Word file name and takes the project number, source folder and mode flags from it. It
' then reads the open document line by line through the Word selection, checking the heading text
' that comes before each table. parse_fn sets ptype, pgm, chk_part, chk_cat1, ru, src_dir and
' prjno; get_pc later reads and may overwrite ptype. get_ip advances vInst and stores each table
' value at ip(vInst).
Imports Word = Microsoft.Office.Interop.Word

Module wp_sa

    Public src_dir As String
    Public ip() As String

    ''' <summary>
    ''' Example: "C:\docs\AM-123.4-we.doc" has 23 characters and ends in .doc, so l = 17 and the
    ''' text from index 16 is "-we". This gives src_dir "C:\docs\" and pn "AM-123.4". Stripping AM-
    ''' leaves "123.4", so ps is "123" and the suffix is "4". prjno becomes "AM-123.4" and ru
    ''' becomes 0.
    ''' </summary>
    Public Function parse_fn(ByRef s As String) As Boolean
        Dim j As Integer
        Dim rc As String = "", ps As String = ""
        Dim pj As String, rp As String

        On Error GoTo L2

        ptype = ""
        pgm = False

        chk_cat1 = True
        chk_part = True
        ru = 0

        Dim pn As String
        Dim f As String, m As String = ""
        Dim l, k As Integer

        ' PARSE PROJECT NAME

        k = Len(s)

        ' Names under ten characters, such as "12-we.doc", are too short to hold a number plus the
        ' suffix; "123-we.doc" is the shortest form accepted.
        If k < 10 Then GoTo L0

        If s.Substring(Math.Max(s.Length - 4, 0)).ToLower <> ".doc" Then
            If s.Substring(Math.Max(s.Length - 5, 0)).ToLower <> ".docx" Then
                MessageBox.Show("Incorrect file name:" + Chr(10) + s + Chr(10) + _
                  "File extension must be .doc or .docx", rc, _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit Function
            End If

            ' l is the 1-based position of the hyphen before we or wr: "-we.docx" is eight
            ' characters long, while "-we.doc" is seven, which gives k - 6.
            l = k - 7
        Else
            l = k - 6
        End If

        f = s.Substring(l - 1, Math.Min(3, s.Length - (l - 1))).ToLower
        Select Case f
            Case "-we"
                m = ""
            Case "-wr"
                m = "r"
            Case Else

                GoTo L0
        End Select

        j = s.LastIndexOf("\", l - 1) + 1

        If j > 0 Then
            pn = s.Substring(j, Math.Min(l - j - 1, s.Length - j))
            pj = s.Substring(0, Math.Min(j, s.Length))
        Else
            pn = s.Substring(0, Math.Min(l - 1, s.Length))
            pj = ""
        End If

        pn = pn.ToUpper
        f = pn.Substring(0, Math.Min(3, pn.Length))
        k = Len(pn)
        ' B- is the one two-character prefix.
        If f.StartsWith("B-") Then f = "B-"

        ' Strips a known prefix from pn. f keeps that prefix so prjno can be rebuilt, or becomes
        ' "" when no prefix matches. TI- and CSP- names also set pgm and clear both check flags.
        Select Case f
            Case "AM-"
                pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
            Case "B-"
                pn = pn.Substring(2, Math.Min(k - 2, pn.Length - 2))
            Case "GE-"
                pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
            Case "KZ-"
                pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
            Case "TJ-"
                pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
            Case Else
                f = pn.Substring(0, Math.Min(3, pn.Length))

                Select Case f
                    Case "KG-"
                        pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
                    Case "AM-"
                        pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
                    Case "GE-"
                        pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
                        ptype = "s"
                        pgm = True
                        chk_part = False
                        chk_cat1 = False
                    Case "TI-"
                        pn = pn.Substring(3, Math.Min(k - 3, pn.Length - 3))
                        pgm = True
                        chk_part = False
                        chk_cat1 = False
                    Case Else
                        f = pn.Substring(0, Math.Min(4, pn.Length))

                        Select Case f
                            Case "CSP-"
                                pn = pn.Substring(4, Math.Min(k - 4, pn.Length - 4))

                                ptype = "s"
                                pgm = True
                                chk_part = False
                                chk_cat1 = False
                            Case Else
                                f = ""
                        End Select
                End Select
        End Select

        k = Len(pn)
        l = pn.IndexOf("."c) + 1 ' R-numbers

        If l > 0 Then
            ' The number before the separator must be three or four characters long, and three
            ' only when a prefix was stripped, so "123.4" needs a prefix but "1234.4" does not.
            If l > 5 OrElse l < 4 Then GoTo L0

            If l < 5 And f = "" Then GoTo L0

            ps = pn.Substring(0, Math.Min(l - 1, pn.Length))
        Else ' Special
            l = pn.IndexOf("-"c) + 1

            If l > 0 Then
                If l > 5 OrElse l < 4 Then GoTo L0

                If l < 5 And f = "" Then GoTo L0

                ps = pn.Substring(0, Math.Min(l - 1, pn.Length))
            Else
                ps = pn
            End If
        End If

        Dim P_No As Double

        If Not (Double.TryParse(ps, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture.NumberFormat, P_No)) Then GoTo L0
        ' TI- and CSP- names, which set pgm, must carry a number of exactly three characters.
        If pgm And Len(ps) <> 3 Then GoTo L0

        If f <> "" Then
            ' Prefixed numbers must be below 5000, and the prefix is put back, so "KG-123.4" stays
            ' "KG-123.4" in prjno.
            If CInt(ps) >= 5000 Then GoTo L0
            rp = f + pn
        Else
            rp = pn
        End If

        If l > 0 Then
            If l = k Then GoTo L0

            pn = pn.Substring(l, Math.Min(k - l, pn.Length - l))
            k = Len(pn)

            ' The suffix is one or two characters: a first digit from 1 to 9, then an optional hex
            ' digit, so "4" and "1F" pass while "0" and "123" fail.
            If k > 2 OrElse "123456789".IndexOf(pn.Substring(0, Math.Min(1, pn.Length))) + 1 = 0 Then GoTo L0
            If k = 2 AndAlso "0123456789ABCDEF".IndexOf(pn.Substring(1, Math.Min(1, pn.Length - 1))) + 1 = 0 Then GoTo L0
        End If

        src_dir = pj

        ' OK!

        prjno = rp

        If m = "" Then ru = 0 Else ru = 1

        Return True
' Bad names show the format message and then fall through to L2; runtime errors jump straight to
' L2 and return False with no message.
L0:
        MessageBox.Show("Incorrect file name:" + Chr(10) + s + Chr(10) + _
               "File name must be N-we.doc or N-wr.doc, where N stands for the project number", rc, _
               MessageBoxButtons.OK, MessageBoxIcon.Error)
L2:
        Return False
    End Function

    Public Function get_ip() As Boolean
        Dim errad_ttl As Object, pt As Object, ptn As Object

        On Error GoTo L1

        Dim r As String, s As String

        If pt = "" Then
            s = cInst
        Else
            s = ptn
        End If

        ' Because + binds tighter than &, the expected heading is the base text followed by vInst
        ' + 1, so vInst 2 appends "3".
        s = s & vInst + 1

        r = ms_word.msw_txt()

        While r = ""
            ms_word.Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)

            If ms_word.Application.Selection.Information(wdWithInTable) Then
                MsgBox(cErrTwh + s, MsgBoxStyle.Exclamation, errad_ttl)
                errad(cErrTwh + s)

                Exit Function
            End If

            r = ms_word.msw_txt()
        End While

        ' A different heading is not an error: control jumps to L0 and returns True with vInst and
        ' ip left unchanged.
        If LCase(r) <> LCase(s) Then GoTo L0

        ms_word.Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)

        ' Only blank lines may come between the heading and its table; any text there is reported
        ' and returns False.
        While Not ms_word.Application.Selection.Information(wdWithInTable)
            r = ms_word.msw_txt()

            If r <> "" Then
                MsgBox(cErrUxl + r + vbLf + s, MsgBoxStyle.Exclamation, errad_ttl)
                errad(cErrUxl + r)
                errad(s)

                Exit Function
            End If

            ms_word.Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)
        End While

        ms_word.Application.Selection.Expand(Unit:=Word.WdUnits.wdTable)
        ms_word.Table = ms_word.Application.Selection.Tables(1)

        r = ms_word.msw_txtc(1, 2)
        ms_word.msw_leave()

        ' Incrementing first stores the value under the same number that the matched heading
        ' carried.
        vInst = vInst + 1

        ip(vInst) = r
L0:
        Return True
L1:
    End Function

    Public Function get_pc() As Boolean
        Dim errad_ttl As Object

        On Error GoTo L0

        Dim r As String, m As String

        r = ms_word.msw_txt()

        m = ms_word.msw_unesc(cPtns)

        If r <> m Then
            MsgBox(cErrPch + vbLf + r + vbLf + cErrPcx + vbLf + m, MsgBoxStyle.Exclamation, errad_ttl)
            errad(cErrPch)
            errad(r)
            errad(cErrPcx)
            errad(m)

            Exit Function
        End If

        ms_word.Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)

        r = ms_word.msw_txt()

        While r = ""
            ms_word.Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)

            r = ms_word.msw_txt()
        End While

        ' After blank lines are skipped, text outside a table gives vPtn 0, while a table gives
        ' vPtn 1 and forces ptype to "4".
        If Not ms_word.Application.Selection.Information(wdWithInTable) Then
            vPtn = 0

            ' Only "s" (set by parse_fn for CSP- names) and "2" are kept; any other value, such as
            ' "4" from an earlier call, is cleared.
            If ptype <> "s" And ptype <> "2" Then ptype = ""

            Return True
        Else
            vPtn = 1
            ptype = "4"

            Return True
        End If
L0:
    End Function

End Module
