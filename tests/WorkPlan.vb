Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' Builds work plan documents for the tests: a line that starts with "|" is a table row (cells
''' split at "|", paragraphs in a cell at "~"), and consecutive rows make one table.
''' </summary>
Friend Module WorkPlan

    ''' <summary>Financial table rows of an institution: row: values of columns 4 to 11, that is
    ''' (1) and (2) for quarters 1-2 and for years 1 to 3.</summary>
    Public LeadFin As String = "4:,2500,,5000,,5000,,4000;5:,700,,1500,,1500,,1000;6:,200,,400,,300,,300;7:,100,,200,,200,,100;" &
        "10:,3000,,3000,,,,;13:,,,500,,,,;14:,50,,100,,100,,50;17:,300,,600,,,,;23:,,,,1000,,,"
    ''' <summary>
    ''' Each entry is row:values, and the eight comma-separated values go to columns 4 to 11; row 4
    ''' here gives Total (2) 3000 + 2500 + 2000 = 7500, the same as the second institution's
    ''' personnel payments.
    ''' </summary>
    Public PartFin As String = "4:,1500,,3000,,2500,,2000;5:,500,,1000,,1000,,1000;11:,,,,1000,,,;13:,,,,,,400,;" &
        "14:,25,,50,,50,,50;16:,,,,800,,,;24:,,,,,,,1000"

    ''' <summary>Saves the plan as 1234-we.docx (1234-wr.docx for ru) in a new folder and starts the
    ''' program on it.</summary>
    Function Check(ByVal lines As List(Of String), Optional ByVal ru As Short = 0, Optional ByVal replies() As String = Nothing) As Ui
        ' ru = 0 picks the -we name and any other value the -wr name, the two forms the program
        ' accepts.
        Dim f = Ui.Folder() & If(ru = 0, "/1234-we.docx", "/1234-wr.docx")
        Save(f, lines)
        ' Nothing becomes an empty array, so the Ui reply queue starts empty.
        Return Ui.Run(f, If(replies, {}))
    End Function

    ''' <summary>Replaces the line that reads old.</summary>
    Sub Change(ByVal lines As List(Of String), ByVal old As String, ByVal [new] As String)
        ' Only the first line equal to old is replaced, and a missing line throws, so a test
        ' cannot pass while changing nothing.
        Dim i = lines.IndexOf(old)
        If i < 0 Then Throw New ArgumentException("No line " & old)
        lines(i) = [new]
    End Sub

    ''' <summary>The colour index of a cell in the first table after the heading.</summary>
    Function Shade(ByVal heading As String, ByVal r As Short, ByVal c As Short) As Integer
        ' Reads the shading from the Word application's selection, not from the saved file.
        msw_find(-1, heading)
        ' GoTo moves the selection to a table and Expand widens it to the whole table, so Cell
        ' takes that table's 1-based row and column.
        ms_word.Application.Selection.GoTo(wdGoToTable)
        ms_word.Application.Selection.Expand(wdTable)
        ms_word.Application.Selection.Tables(1).Cell(r, c).Select()
        Return ms_word.Application.Selection.Cells.Shading.BackgroundPatternColorIndex
    End Function

    Sub Save(ByVal path As String, ByVal lines As IEnumerable(Of String))
        Using d = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document)
            Dim body As New W.Body, t As W.Table = Nothing
            For Each l In lines
                If l.StartsWith("|") Then
                    ' Consecutive | lines share t; any other line resets it below, so a paragraph
                    ' between rows starts a new table.
                    If t Is Nothing Then t = body.AppendChild(New W.Table)
                    Dim tr = t.AppendChild(New W.TableRow)
                    ' Substring(1) drops the leading |; a line of just | gives a row with one
                    ' empty cell.
                    For Each c In l.Substring(1).Split("|"c)
                        Dim tc = tr.AppendChild(New W.TableCell)
                        ' Split always yields at least one item, so even an empty cell gets the
                        ' paragraph a Word cell needs.
                        For Each p In c.Split("~"c)
                            tc.AppendChild(Para(p))
                        Next
                    Next
                Else
                    t = Nothing
                    body.AppendChild(Para(l))
                End If
            Next
            ' The body is attached only once it is complete; leaving the Using block saves and
            ' closes the package.
            d.AddMainDocumentPart().Document = New W.Document(body)
        End Using
    End Sub

    Private Function Para(ByVal s As String) As W.Paragraph
        ' Preserve keeps leading and trailing spaces in the text.
        Return New W.Paragraph(New W.Run(New W.Text(s) With {.Space = SpaceProcessingModeValues.Preserve}))
    End Function

    ''' <summary>
    ''' A correct work plan of project 1234 in the language of ru: 33 months, a leading and one
    ''' other participating institution; texts from the program's own constants.
    ''' </summary>
    Function Lines(ByVal ru As Short, Optional ByVal lead As String = Nothing, Optional ByVal part As String = Nothing) As List(Of String)
        ' The program's constants are set for the language of ru before any of them is read below.
        init_const(ru <> 0)
        init_const_sec()
        init_const_kwd()
        ' Only constants used as paragraph text pass through msw_unesc; the others are used as
        ' they stand.
        Dim u = Function(s As String) msw_unesc(s)
        Dim l As New List(Of String) From {"|ISTC|Project #1234", hdr(ru, h_a1), hdr(ru, h_wp), u(cPart1), u(cTitle), "Title",
            u(cPM), "Manager", u(cInsts), u(cInstLead), "|" & cLead & "|Lead Institute", u(cInstOth), cInst & "1",
            "|" & cInst & "1|Partner Institute", u(cCps), u(cCols), cNone, u(cPtns), cNone, u(cDur), "33 months", u(cLoq), "Site",
            u(cPart2), u(cIntro), "Text", u(cRes), "Text", u(cGoals), "Text", u(cScope), "Text", u(cRole), "Text", u(cMeth), "Text",
            u(cTech), "|Task/Subtask|1|2|3|4|5|6|7|8|9|10|11|Total", "|" & cTask & "1", "|" & cTechSubtask & "1.1||||||||||||600",
            "|" & cTechSubtask & "1.2||||||||||||650"}
        ' Eleven period columns, then the total: 7 × 110 + 4 × 120 = 1250, equal to the subtask
        ' totals 600 + 650.
        Dim q = "|110|110|110|110|110|110|110|120|120|120|120|1250"
        l.Add("|" & cTechDays & q)
        l.Add("|" & cTechTotal & q)
        l.AddRange({u(cPers), u(cPersInd), cLead & ":", cPersCat1, "|Name|Born|Post|Code|Function|Rate|Days|Payment",
            "|Name A|1960|Head|1.1|Manager|30|300|9000", "|Name B|1970|Lead|2.1, 4.2|Engineer|25|200|5000", "|Total|500|14000",
            cPersCat2, "|Name|Born|Post|Function|Rate|Days|Payment", "|Name C|1980|Fellow|Analyst|20|200|4000", "|Total|200|4000",
            cPersCat3, "|Name|Born|Function|Rate|Days|Payment", "|Name D|1985|Technician|10|100|1000", "|Total|100|1000",
            cPersCat4, "|Number|Function|Rate|Days|Payment", "|2|Workers|10|50|500", "|Total|50|500",
            cInst & "1:", cPersCat1, "|Name|Born|Post|Code|Function|Rate|Days|Payment", "|Name E|1965|Head|3.1|Chemist|30|250|7500",
            "|Total|250|7500", cPersCat2, "|Name|Born|Post|Function|Rate|Days|Payment", "|Name F|1975|Fellow|Physicist|20|150|3000",
            "|Total|150|3000", u(cPersOrg), "Text", u(cExp)})
        lead = If(lead, LeadFin)
        part = If(part, PartFin)
        ' The overall table sums both institutions with overheads 1000 and 600; the -1 and -2
        ' tables each hold one institution alone.
        l.AddRange(FinTable(u(cExpTbl), u(cExpAll), {lead, part}, {1000, 600}))
        l.AddRange(FinTable(u(cExpTbl) & "-1", u(cExpLead), {lead}, {1000}))
        l.AddRange(FinTable(u(cExpTbl) & "-2", u(cExpInst) & "1", {part}, {600}))
        l.Add(u(cEqm))
        l.Add(u(cEqu))
        l.AddRange(EmTable(cEquTbk, cEquh, cEqukx, cEqurb, cLead, "1|X|Spectrometer|1-2|1|3000|3000"))
        l.AddRange(EmTable(cEquTbr, cEquh, cEqukb, cEqurx, cInst & "1", "1||Computer|5|2|500|1000"))
        l.Add(u(cMat))
        l.AddRange(EmTable(cMatTbk, cMath, cMatkx, cMatrb, cLead, "1||Reagents|3-4|10|50|500"))
        l.AddRange(EmTable(cMatTbr, cMath, cMatkb, cMatrx, cInst & "1", "1||Samples|9|4|100|400"))
        l.AddRange({u(cItems), cEquSingle, "Spectrometer", u(cOdc)})
        l.AddRange(EmTable(cOdcTbk, cOdch, cOdckx, cOdcrb, cLead, "1|5.2|Internet|1-4|1|600|600"))
        l.AddRange(EmTable(cOdcTbr, cOdch, cOdckb, cOdcrx, cInst & "1", "1|5.1|Power|5-8|1|800|800"))
        Return l
    End Function

    ''' <summary>A procurement or ODC table of one group: its caption, 5 heading rows, the group, one
    ''' item, its subtotal and the total, then a note.</summary>
    Private Function EmTable(ByVal caption As String, ByVal head As String, ByVal key1 As String, ByVal key2 As String, ByVal group As String, ByVal item As String) As String()
        ' The seventh field of item is its total, 3000 for the spectrometer; an item with fewer
        ' than seven fields throws here.
        Dim total = item.Split("|"c)(6)
        ' The heading cell holds four paragraphs split at ~, and both the subtotal and the total
        ' repeat the one item's total.
        Return {caption, "|No.|X|Item|Quarters|Quantity|Unit price|Total", "|" & head & "~" & cEmh & "1234~" & key1 & "~" & key2,
            "|(1)|(2)|(3)|(4)|(5)|(6)|(7)", "|US$", "|", "|" & group, "|" & item, "|" & cEqSubtotal & "|" & total, "|" & cEqTotal & "|" & total, "Note"}
    End Function

    ''' <summary>A financial table (28 rows, 13 columns) holding the sum of the institutions given.</summary>
    Private Function FinTable(ByVal caption As String, ByVal title As String, ByVal specs() As String, ByVal overhead() As Double) As List(Of String)
        ' Bounds are inclusive, so rows 0 to 28 and columns 0 to 13 exist; indexes below 4 stay
        ' unused so that indexes match the table's row and column numbers.
        Dim v(28, 13) As Double
        For k = 0 To specs.Length - 1
            For Each row In specs(k).Split(";"c)
                ' Value c goes to column c + 4, so in LeadFin row 4 value 1 (2500) lands in column
                ' 5, Q1-2 (2); += adds up the institutions.
                Dim r = CInt(row.Split(":"c)(0)), x = row.Split(":"c)(1).Split(","c)
                For c = 0 To 7
                    If x(c) <> "" Then v(r, c + 4) += CDbl(x(c))
                Next
            Next
            ' Overhead goes only into row 26's Total (1); the loop below stops at row 25, so this
            ' value is not overwritten.
            v(26, 12) += overhead(k)
        Next
        ' Totals take the three years only and leave out Q1-2; LeadFin row 4 gives Total (2) 5000
        ' + 5000 + 4000 = 14000.
        For r = 4 To 25
            v(r, 12) = v(r, 6) + v(r, 8) + v(r, 10)
            v(r, 13) = v(r, 7) + v(r, 9) + v(r, 11)
        Next
        ' Subtotal rows 8, 12, 21 and 25 are set before row 27 in the same column pass, because
        ' the grand total adds them, plus rows 13, 14 and 26, instead of their component rows.
        For c = 4 To 13
            v(8, c) = v(4, c) + v(5, c) + v(6, c) + v(7, c)
            v(12, c) = v(10, c) + v(11, c)
            v(21, c) = v(16, c) + v(17, c) + v(18, c) + v(19, c) + v(20, c)
            v(25, c) = v(23, c) + v(24, c)
            v(27, c) = v(8, c) + v(12, c) + v(13, c) + v(14, c) + v(21, c) + v(25, c) + v(26, c)
        Next
        ' Caption and title are paragraphs; the heading row and two one-cell rows begin the table.
        Dim l As New List(Of String) From {caption, title, "|Expenditures|Code|Unit|Q1-2 (1)|Q1-2 (2)|Y1 (1)|Y1 (2)|Y2 (1)|Y2 (2)|Y3 (1)|Y3 (2)|Total (1)|Total (2)", "|", "|"}
        For r = 4 To 27
            ' Each row has a label, then empty code and unit cells, then columns 4 to 13; a zero
            ' shows as an empty cell.
            Dim s = "|Row " & r & "||"
            For c = 4 To 13
                s &= "|" & If(v(r, c) = 0, "", CStr(v(r, c)))
            Next
            l.Add(s)
        Next
        ' The grand-total row gives one sum of (1) and (2) per period, then the overall sum, so
        ' this row has five values.
        l.Add("|Total (1)+(2)||" & String.Concat(Enumerable.Range(0, 4).Select(Function(y) "|" & (v(27, 4 + 2 * y) + v(27, 5 + 2 * y)))) & "|" & (v(27, 12) + v(27, 13)))
        l.Add("Note")
        Return l
    End Function

End Module
