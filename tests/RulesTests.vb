Imports System.IO
Imports Xunit

''' <summary>The rules that the checks rest on.</summary>
Public Class RulesTests

    <Fact>
    Sub FileNames()
        Using u As New Ui()
            ' The "-we" suffix is expected to give ru 0 and "-wr" ru 1; prefixes such as KZ- and
            ' B-, and suffixes such as .5 or .1F, are also accepted.
            Assert.True(parse_fn("C:\p\1234-we.docx"))
            Assert.Equal({"1234", "C:\p\"}, {prjno, src_dir})
            Assert.Equal(0, ru)
            Assert.True(parse_fn("1234-wr.doc"))
            Assert.Equal(1, ru)
            Assert.True(parse_fn("KZ-1234.5-we.doc"))
            Assert.Equal("KZ-1234.5", prjno)
            Assert.True(parse_fn("1234.1F-we.doc"))
            Assert.Equal("1234.1F", prjno)
            Assert.True(parse_fn("B-1234-we.doc"))
            Assert.Equal("B-1234", prjno)
            Assert.True(parse_fn("TI-123-we.doc"))
            ' A TI- name with three digits sets pgm and clears chk_part and chk_cat1.
            Assert.Equal({True, False, False}, {pgm, chk_part, chk_cat1})
            For Each bad In {"KZ-1234.A-we.doc", "1234.123-we.doc", "KZ-5000-we.doc", "123.5-we.doc", "TI-1234-we.doc", "1234-wx.doc", "report.docx", "1234-we.txt"}
                Assert.False(parse_fn(bad), bad)
            Next
            ' Each of the eight rejected names shows one message, and the last one is for the
            ' extension.
            Assert.Equal(8, u.Seen.Count)
            Assert.Equal(vbLf & "Incorrect file name:" & vbLf & "1234-we.txt" & vbLf & "File extension must be .doc or .docx", u.Seen(7))
        End Using
    End Sub

    <Fact>
    Sub QuarterLists()
        Dim q() As Boolean = Nothing
        ' With 11 quarters, quarter 12 is out of range.
        vQuarters = 11
        ' "1-4,6" gives quarters 1, 2, 3, 4 and 6, a count of 5; q is indexed by quarter number,
        ' so q(5) stays False.
        Assert.Equal(5, get_qts("1-4,6", q))
        Assert.Equal({True, True, False, True}, {q(4), q(6), q(5), q(1)})
        ' An en dash works as a range sign too: 10–11 gives two quarters.
        Assert.Equal(2, get_qts("10–11", q))
        For Each bad In {"1-4,3-5", "1-4,3", "3-3", "0", "12", "9-12", "", "a"}
            ' Overlapping quarters, a range of one quarter, 0, quarters past 11, empty text and
            ' letters each give -1.
            Assert.Equal(-1, get_qts(bad, q))
        Next
    End Sub

    <Fact>
    Sub MessageOverflow()
        Dim m As New msg_handler
        m.Init(2, "Too many")
        ' With a limit of 2, the first two Add calls return -1, the third returns 0 and stores the
        ' overflow text instead of "c", and any further Add returns 0 without storing anything, so
        ' Count stops at 3.
        Assert.Equal({-1, -1, 0, 0}, {m.Add("a"), m.Add("b"), m.Add("c"), m.Add("d")})
        Assert.Equal(3, m.Count)
        Assert.Equal("a" & vbLf & "b" & vbLf & "Too many", m.Text)
        Dim f = Ui.Folder() & "/m.err"
        m.file(f)
        Assert.Equal({"a", "b", "Too many"}, File.ReadAllLines(f))
        m.Init(2, "")
        m.Add("a") : m.Add("b") : m.Add("c")
        ' With empty overflow text nothing is added past the limit, so Count stays at 2.
        Assert.Equal(2, m.Count)
    End Sub

    <Fact>
    Sub GrantsShareOfFunding()
        init_const(False)
        exc_init(0)
        init_data()
        erfl(3) = -1
        chk_part = True
        ' 30000 / 100000 is 30% of total funding, below the 50% that the expected warning names.
        vGp = 30000 : vFp = 100000 : vFm = 0
        norms()
        Assert.Contains("Grants less than 50% of total funding (30000 / 100000)", wrns.Text.Split(vbLf))
        exc_init(0)
        vGp = 0
        norms()
        ' With vGp 0 the warning line is expected without the figures; Assert.Contains compares
        ' whole lines here.
        Assert.Contains("Grants less than 50% of total funding", wrns.Text.Split(vbLf))
    End Sub

    <Fact>
    Sub DurationGivesQuartersAndYearsAndAsksAboutShortProjects()
        Dim l = WorkPlan.Lines(0)
        WorkPlan.Change(l, "33 months", "9 months")
        ' The "Yes" reply answers the short-project question; 9 months then gives ptype "2", 3
        ' quarters and 1 year.
        Dim u = WorkPlan.Check(l, 0, {"Yes"})
        Assert.Equal("Duration<9 months" & vbLf & "Is this a Project Development Grant?", u.Seen(0))
        Assert.Equal({"2", "3", "1"}, {ptype, CStr(vQuarters), CStr(vYears)})
        WorkPlan.Change(l, "9 months", "thirty months")
        WorkPlan.Check(l)
        Assert.Equal("Project duration incorrect: thirty months", errs.Message(1))
    End Sub

    <Fact>
    Sub WordDocumentIsReadWalkedAndMarked()
        Dim dir = Ui.Folder()
        ' Lines starting with "|" become table rows, as the later cell reads show; the tab and the
        ' two spaces test the white-space handling.
        WorkPlan.Save(dir & "/a.docx", {"Title", "3.2.  Other" & vbTab & "Participating Institutions", "|a|b|c", "|1 234,50|1,234.50|42", "|12.345||x"})
        File.WriteAllText(dir & "/b.doc", "not a document")
        ' msw_open returns 0 for a file that is not a document and for a missing one, and -1 once
        ' a document opens.
        Assert.Equal({0, 0}, {msw_open(dir & "/b.doc"), msw_open(dir & "/none.docx")})
        Assert.Equal(-1, msw_open(dir & "/a.docx"))
        ' In the search, each ^w matches a run of spaces or tabs, such as the two spaces after
        ' "3.2.".
        Assert.Equal(-1, msw_find(-1, "3.2.^wOther^wParticipating^wInstitutions"))
        ms_word.Application.Selection.HomeKey(Unit:=wdStory)
        ' Starting from the top, the first msw_down gives the second line, with white-space runs
        ' reduced to one space; a table row comes back as its cells joined by spaces.
        Assert.Equal({"3.2. Other Participating Institutions", "a b c"}, {msw_down(), msw_down()})
        Assert.True(msw_tbl)
        ' The empty text matches the paragraph the document always has after a closing table.
        Assert.Equal("", msw_down())
        Assert.True(msw_eof)
        ms_word.Application.Selection.HomeKey(Unit:=wdStory)
        Assert.Equal({"3.2. Other Participating Institutions", ""}, {msw_next(), msw_next()})

        ms_word.Application.Selection.HomeKey(Unit:=wdStory)
        ms_word.Application.Selection.GoTo(wdGoToTable)
        Table = ms_word.Application.Selection.Tables(1)
        ' The table has three rows, so row 4 gives "<error>".
        Assert.Equal({"a", "<error>"}, {msw_txtc(1, 1), msw_txtc(4, 1)})
        ' "1 234,50" and "1,234.50" both read as 1234.5, "12.345" reads as 12345, an empty cell as
        ' 0, and text as -1.
        Assert.Equal({1234.5, 1234.5, 12345, 0, -1}, {msw_dblc(2, 1), msw_dblc(2, 2), msw_dblc(3, 1), msw_dblc(3, 2), msw_dblc(1, 1)})
        ' msw_intc reads "42" but gives -1 for a number with separators.
        Assert.Equal({42, -1}, {msw_intc(2, 3), msw_intc(2, 1)})
        ' The location names the row by its first cell and the column by the header cell, and the
        ' marked cell is left with colour index 6.
        Assert.Equal(" row (1 234,50) column (c)", msw_markc(2, 3, CLR_BAD))
        Assert.Equal(6, ms_word.Application.Selection.Cells.Shading.BackgroundPatternColorIndex)
        init_const(False) : exc_init(0)
        Assert.Equal(" row (1 234,50) column (a)", exc_cell(WP_TECH_DAYSFLOAT, -1, "", 2, 1))
        msw_close()
        ' Once msw_close has run, ms_word.Application is Nothing.
        Assert.Null(ms_word.Application)
    End Sub

End Class
