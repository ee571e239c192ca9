''' <summary>
''' Holds the shared state and routines that read, cross-check and report cost tables for a lead and
''' up to 16 institution slots. Cells are read and marked through the msw_ helpers, and text goes
''' into Word through the print_word routines. The get_* functions read one table row or column into
''' Item and Profile values and append marked-cell strings to two caller-owned accumulators: the
''' first for refused cells, the second for sums that do not add up. chk_fins checks year columns
''' against total columns, the x* functions compare tables with each other, and norms applies
''' percentage limits; each returns -1 for a clean pass by comparing error counts before and after.
''' vXtbl and vXtot keep combined figures in slot 0 and institution k in slot k + 1, and init_data
''' must run first to zero them and size their year arrays to slots 0 to 3.
''' </summary>
Module wp_lib
    Public Structure eqm
        Public Total As Double
        Public Year As Short
        Public z As Short
        Public x As Short
    End Structure
    Public Sem() As Item
    ''' <summary>
    ''' The per-institution arrays are declared to maxInst + 1, giving 17 slots, 0 to 16. init_data
    ''' resets index i + 1 for i from -1 to maxInst. vXtbl uses slot 0 for the combined table and
    ''' slot k + 1 for institution k.
    ''' </summary>
    Public Const maxInst As Short = 15
    Public Const maxDur As Short = 60
    ''' <summary>
    ''' Bounds Item.Qtr and vMd. get_qts narrows what it accepts further, to vQuarters.
    ''' </summary>
    Public Const maxQtr As Short = 20
    ''' <summary>
    ''' The Initialize routines size Yr to slots 0 to maxYr, but init_data, init_tot and init_exp
    ''' resize the year arrays to slots 0 to 3, which are the slots the x* checks read.
    ''' </summary>
    Public Const maxYr As Short = 5
    ''' <summary>
    ''' For grants, get_prof stores Cat1 to Cat4 from rows 4 to 7 and Total from row 8, and compares
    ''' Total with the four parts.
    ''' </summary>
    Public Structure ByCat
        Public Total As Double
        Public Cat1 As Double
        Public Cat2 As Double
        Public Cat3 As Double
        Public Cat4 As Double
    End Structure
    Public Structure Travel
        Public Total As Double
        Public Cis As Double
        Public nonCis As Double
    End Structure
    Public Structure Equip
        Public Total As Double
        Public Cap As Double
        Public Noncap As Double
    End Structure
    Public Structure Direct
        Public Total As Double
        Public Terg As Double
        Public Comm As Double
        Public Subs As Double
        Public Logs As Double
        Public Other As Double
    End Structure
    ''' <summary>
    ''' get_prof fills one Profile from one funds-table column as follows. Rows 4 to 8 go into
    ''' Grants, rows 10 to 12 into Equ (Cap, Noncap, Total), row 13 into Mat and row 14 into Bank.
    ''' Rows 16 to 21 go into the five Odc parts and Odc.Total, rows 23 to 25 into Trav (Cis,
    ''' nonCis, Total), and row 27 into Total.
    ''' </summary>
    Public Structure Profile
        Public Total As Double
        Public Grants As ByCat
        Public Equ As Equip
        Public Mat As Double
        Public Bank As Double
        Public Odc As Direct
        Public Trav As Travel
    End Structure
    ''' <summary>
    ''' Yr holds one amount per year slot. init_data and init_tot replace the array sized by
    ''' Initialize with slots 0 to 3, which xequ reads.
    ''' </summary>
    Public Structure Totals
        <VBFixedArray(maxYr)> Public Yr() As Double
        Public Total As Double
        Sub Initialize()
            ReDim Yr(maxYr)
        End Sub
    End Structure
    ''' <summary>
    ''' Per-year breakdowns of the five direct-cost parts. xodc compares Odr and Odk slots 0 to 3
    ''' with the inst and DRAVANOR parts of vXtbl.
    ''' </summary>
    Public Structure Totodc
        <VBFixedArray(maxYr)> Public Yr() As Direct
        Public Total As Direct
        Sub Initialize()
            ReDim Yr(maxYr)
        End Sub
    End Structure
    ''' <summary>
    ''' inst is reported as part (1) and DRAVANOR as part (2) in the messages.
    ''' </summary>
    Public Structure Cash
        Public inst As Profile
        Public DRAVANOR As Profile
    End Structure
    ''' <summary>
    ''' One funds table. Yr(j) holds both parts for year slot j, where slot 0 is labelled cErrQ12 in
    ''' messages and slots 1 to 3 cErrYr plus the number. Total holds the total columns that
    ''' chk_fins checks against the sum of Yr(1) to Yr(vYears).
    ''' </summary>
    Public Structure Expend
        <VBFixedArray(maxYr)> Public Yr() As Cash
        Public Total As Cash
        Sub Initialize()
            ReDim Yr(maxYr)
        End Sub
    End Structure
    ''' <summary>
    ''' One row of an itemised table as read by get_eei, get_emi or get_odc. Qty, Unit and Total
    ''' come from columns 5 to 7, and Qtr from the quarter text in column 4, using indices 1 to
    ''' maxQtr. Qtr is Nothing until Initialize or get_qts allocates it.
    ''' </summary>
    Public Structure Item
        Public n As Short
        Public x As Short
        <VBFixedArray(maxQtr)> Public Qtr() As Boolean
        Public Qty As Double
        Public Unit As Double
        Public Total As Double
        Sub Initialize()
            ReDim Qtr(maxQtr)
        End Sub
    End Structure
    Public Tek As Double, Ter As Double
    Public Tmk As Double, Tmr As Double
    Public Tdk As Double, Tdr As Double
    Public Nsi As Short, Nit As Short, Ndi As Short
    Public vManDays As Integer, vManDaysW As Integer, vPar As Short, vParW As Short
    ''' <summary>
    ''' Per-institution year sums that xequ compares with the funds table. Ser and Sek are checked
    ''' against equipment totals, Smr and Smk against materials, and Cer and Cek against capital
    ''' equipment. The r arrays go with part (1) and the k arrays with part (2).
    ''' </summary>
    Public Sek(maxInst + 1) As Totals, Ser(maxInst + 1) As Totals, Smk(maxInst + 1) As Totals, Smr(maxInst + 1) As Totals
    Public Cek(maxInst + 1) As Totals, Cer(maxInst + 1) As Totals
    Public Nek(maxInst + 1) As Short, Nekx(maxInst + 1) As Short, Ner(maxInst + 1) As Short, Nerx(maxInst + 1) As Short
    Public Nmk(maxInst + 1) As Short, Nmkx(maxInst + 1) As Short, Nmr(maxInst + 1) As Short, Nmrx(maxInst + 1) As Short
    ''' <summary>
    ''' Odr and Odk hold the per-year direct-cost breakdowns that xodc checks. Odc is erased by
    ''' init_data, so it is Nothing until resized.
    ''' </summary>
    Public Odc(maxInst + 1) As Item, Odk(maxInst + 1) As Totodc, Odr(maxInst + 1) As Totodc, Ndk(maxInst + 1) As Short, Ndr(maxInst + 1) As Short
    ''' <summary>
    ''' xfunds sets vFp from vXtot(0).Total and vFm to 0. norms uses vFp - vFm as the base for its
    ''' travel and grants limits.
    ''' </summary>
    Public vFp As Double, vFm As Double

    ''' <summary>
    ''' Types the text in bold italic at the Word selection, then switches both off so later typing
    ''' is plain. It then moves the selection to the end of the main story and starts a new
    ''' paragraph.
    ''' </summary>
    Public Sub print_word_nl_bi(ByVal text As String)
        Dim Word As Microsoft.Office.Interop.Word.Application = ms_word.Application
        With Word.Selection.Font
            .Bold = True
            .Italic = True
        End With
        Word.Selection.TypeText(text)
        With Word.Selection.Font
            .Bold = False
            .Italic = False
        End With
        ' Jumping to the end of the story first makes the new paragraph follow all existing
        ' content, even when the selection was elsewhere.
        Word.Selection.EndKey(Unit:=Microsoft.Office.Interop.Word.WdUnits.wdStory)
        Word.Selection.TypeParagraph()
        Word = Nothing
    End Sub

    ''' <summary>
    ''' Same bold italic toggle as print_word_nl_bi, but without moving to the end or adding a
    ''' paragraph, so following text continues on the same line.
    ''' </summary>
    Public Sub print_word_bi(ByVal text As String)
        Dim Word As Microsoft.Office.Interop.Word.Application = ms_word.Application
        Word.Selection.Font.Bold = True
        Word.Selection.Font.Italic = True
        Word.Selection.TypeText(text)
        Word.Selection.Font.Bold = False
        Word.Selection.Font.Italic = False
        Word = Nothing
    End Sub

    ''' <summary>
    ''' Types at the current selection with whatever formatting is active there, and adds no
    ''' paragraph.
    ''' </summary>
    Public Sub print_word(ByVal text As String)
        Dim Word As Microsoft.Office.Interop.Word.Application = ms_word.Application
        Word.Selection.TypeText(text)
        Word = Nothing
    End Sub

    ''' <summary>
    ''' Plain-text counterpart of print_word_nl_bi: the text is typed, the selection goes to the end
    ''' of the story, and a new paragraph follows.
    ''' </summary>
    Public Sub print_word_nl(ByVal text As String)
        Dim Word As Microsoft.Office.Interop.Word.Application = ms_word.Application
        Word.Selection.TypeText(text)
        Word.Selection.EndKey(Unit:=Microsoft.Office.Interop.Word.WdUnits.wdStory)
        Word.Selection.TypeParagraph()
        Word = Nothing
    End Sub

    ''' <summary>
    ''' Adds one merged row carrying the no-values text under the current row. It writes into row 2
    ''' of the first table in the selection, which is the inserted row only when the selection sits
    ''' in row 1.
    ''' </summary>
    Public Sub print_word_nothing_found_row()
        ms_word.Application.Selection.InsertRowsBelow(1)
        ms_word.Application.Selection.Tables(1).Rows(2).Cells(1).Range.Text = "No values found"
        ms_word.Application.Selection.Tables(1).Rows(2).Cells.Merge()
    End Sub

    ''' <summary>
    ''' Follows a dotted property path by late binding. For "A.B.C", property A of Data is read, and
    ''' "B.C" is then resolved on that result until one name is left for the final CallByName. A
    ''' name with no dot is a single property read, and a failing step raises its exception to the
    ''' caller.
    ''' </summary>
    Public Function RecursiveGetValue(ByVal Name As String, ByVal Data As Object) As Object
        If (Name.Contains(".")) = True Then
            Return RecursiveGetValue(Name.Substring(Name.IndexOf(".") + 1), CallByName(Data, Name.Split(CChar(".")).GetValue(0), CallType.Get))
        Else
            Return CallByName(Data, Name, CallType.Get)
        End If
    End Function

    ''' <summary>
    ''' vInst is the highest institution number, since loops run 0 to vInst. vYears sets the year
    ''' columns used by chk_fins and get_prof, and vQuarters is the highest quarter get_qts accepts.
    ''' </summary>
    Public vInst As Short, vCol As Short, vPtn As Short, vDur As Short, vQuarters As Short, vYears As Short, vTasks As Short
    ''' <summary>
    ''' vMd(0) is compared by xmdays with the summed personnel totals. vGp is set by xgrants to the
    ''' sum of all grants totals and read by norms.
    ''' </summary>
    Public vMd(maxQtr) As Double, vGp As Double, vEt As Double, vMt As Double
    ''' <summary>
    ''' vGrants and vPers hold per-institution category sums at slot i + 1. xgrants compares vGrants
    ''' with the funds tables, and xmdays and norms sum vPers.
    ''' </summary>
    Public vGrants(maxInst + 1) As ByCat, vPers(maxInst + 1) As ByCat, vCnt(maxInst + 1) As Short, vCntw(maxInst + 1) As Short
    ''' <summary>
    ''' vXtbl holds each funds table, vXtot the row-28 totals that chk_fins accepts, and vXoh the
    ''' per-slot amount that norms tests against its 3% to 10% band.
    ''' </summary>
    Public vXtbl(maxInst + 1) As Expend, vXtot(maxInst + 1) As Totals, vXoh(maxInst + 1) As Double
    ''' <summary>
    ''' norms compares ptype with "2" to choose between its two rule sets.
    ''' </summary>
    Public fs As String, ptype As String

    ''' <summary>
    ''' Resets the accumulators before a new check run: counters, flags 1 to 10, vMd, every
    ''' per-institution slot from 0 to maxInst + 1, and the funds tables. Each year array is
    ''' redimensioned to slots 0 to 3, which discards its old contents.
    ''' </summary>
    Public Sub init_data()
        log.println("Initializing data...")
        vInst = 0 : vTasks = 0
        vPar = 0 : vParW = 0
        Dim i As Object, j As Object
        ' xmdays, xgrants, xfunds, xequ, xodc and norms each test erfl entries to decide which
        ' comparisons run, so clearing them here turns those comparisons off until something sets
        ' the flags again.
        For i = 1 To 10
            erfl(i) = 0
        Next
        For i = 0 To maxQtr
            vMd(i) = 0.0
        Next
        Tek = 0.0 : Ter = 0.0
        Tmk = 0.0 : Tmr = 0.0
        Tdk = 0.0 : Tdr = 0.0
        Nsi = 0 : Ndi = 0
        ' Starting at -1 makes i + 1 cover slot 0 as well as slots 1 to maxInst + 1.
        For i = -1 To maxInst
            init_cat(vPers(i + 1))
            init_cat(vGrants(i + 1))
            vCnt(i + 1) = 0
            Nek(i + 1) = 0 : Nekx(i + 1) = 0
            Ner(i + 1) = 0 : Nerx(i + 1) = 0
            Nmk(i + 1) = 0 : Nmkx(i + 1) = 0
            Nmr(i + 1) = 0 : Nmrx(i + 1) = 0
            Ndk(i + 1) = 0 : Ndr(i + 1) = 0
            Sek(i + 1).Total = 0.0 : Ser(i + 1).Total = 0.0
            Smk(i + 1).Total = 0.0 : Smr(i + 1).Total = 0.0
            Cek(i + 1).Total = 0.0 : Cer(i + 1).Total = 0.0
            init_dir(Odk(i + 1).Total)
            init_dir(Odr(i + 1).Total)
            ' ReDim without Preserve already yields zeros. The loop below sets the same values
            ' explicitly, and init_dir clears each Direct slot.
            ReDim Sek(i + 1).Yr(3)
            ReDim Ser(i + 1).Yr(3)
            ReDim Smk(i + 1).Yr(3)
            ReDim Smr(i + 1).Yr(3)
            ReDim Cek(i + 1).Yr(3)
            ReDim Cer(i + 1).Yr(3)
            ReDim Odk(i + 1).Yr(3)
            ReDim Odr(i + 1).Yr(3)
            For j = 0 To 3
                Sek(i + 1).Yr(j) = 0.0
                Ser(i + 1).Yr(j) = 0.0
                Smk(i + 1).Yr(j) = 0.0
                Smr(i + 1).Yr(j) = 0.0
                Cek(i + 1).Yr(j) = 0.0
                Cer(i + 1).Yr(j) = 0.0
                init_dir(Odk(i + 1).Yr(j))
                init_dir(Odr(i + 1).Yr(j))
            Next
        Next
        ' Erase leaves Sem and Odc as Nothing, so any later use must ReDim them before touching an
        ' element.
        Erase Sem
        ' Clears vXoh, the totals and both parts of every funds table at each slot, including slot
        ' 0 for the combined table.
        For i = -1 To maxInst
            vXoh(i + 1) = 0
            init_tot(vXtot(i + 1))
            init_exp(vXtbl(i + 1))
        Next
        Erase Odc
    End Sub

    ''' <summary>
    ''' Zeroes every amount in a Profile through the per-group init routines. xfunds relies on this
    ''' at each year so its running sums start from zero.
    ''' </summary>
    Public Sub init_prof(ByRef q As wp_lib.Profile)
        q.Total = 0.0
        init_cat(q.Grants)
        init_equ(q.Equ)
        q.Mat = 0.0 : q.Bank = 0.0
        init_dir(q.Odc)
        init_trav(q.Trav)
    End Sub

    Public Sub init_cat(ByRef q As wp_lib.ByCat)
        q.Total = 0.0
        q.Cat1 = 0.0
        q.Cat2 = 0.0
        q.Cat3 = 0.0
        q.Cat4 = 0.0
    End Sub

    Public Sub init_equ(ByRef q As wp_lib.Equip)
        q.Total = 0.0
        q.Cap = 0.0
        q.Noncap = 0.0
    End Sub

    Public Sub init_dir(ByRef q As wp_lib.Direct)
        q.Total = 0.0
        q.Terg = 0.0
        q.Comm = 0.0
        q.Subs = 0.0
        q.Logs = 0.0
        q.Other = 0.0
    End Sub

    Public Sub init_trav(ByRef q As wp_lib.Travel)
        q.Total = 0.0
        q.Cis = 0.0
        q.nonCis = 0.0
    End Sub

    ''' <summary>
    ''' Resizing Yr to slots 0 to 3 also zeroes it, because ReDim without Preserve allocates a new
    ''' array.
    ''' </summary>
    Public Sub init_tot(ByRef q As wp_lib.Totals)
        q.Total = 0.0
        ReDim q.Yr(3)
    End Sub

    ''' <summary>
    ''' Yr is resized to four Cash slots, 0 to 3, and each is cleared in both parts, together with
    ''' Total.
    ''' </summary>
    Public Sub init_exp(ByRef q As wp_lib.Expend)
        init_cash(q.Total)
        ReDim q.Yr(3)
        init_cash(q.Yr(0))
        init_cash(q.Yr(1))
        init_cash(q.Yr(2))
        init_cash(q.Yr(3))
    End Sub

    Public Sub init_cash(ByRef q As wp_lib.Cash)
        init_prof(q.inst)
        init_prof(q.DRAVANOR)
    End Sub

    ''' <summary>
    ''' Clears one Item for reuse. Qtr must already be allocated, by Item.Initialize or get_qts, or
    ''' indexing it throws; only indices 1 to maxQtr are cleared, the range get_qts marks.
    ''' </summary>
    Public Sub init_item(ByRef i As wp_lib.Item)
        i.n = 0
        i.x = 0
        Dim j As Object
        For j = 1 To maxQtr
            i.Qtr(j) = False
        Next
        i.Qty = 0.0
        i.Unit = 0.0
        i.Total = 0.0
    End Sub

    ''' <summary>
    ''' Reads column c of the funds table, rows 4 to 27, into p. Invalid or refused cells are marked
    ''' CLR_BAD and added to x1. Group sums that differ from their total row by more than 0.005 are
    ''' marked CLR_SUM and added to x2. Returns -1 when nothing was marked, otherwise 0.
    ''' </summary>
    Public Function get_prof(ByRef p As wp_lib.Profile, ByRef h As Double, ByRef c As Short, ByRef x1 As String, ByRef x2 As String) As Short
        '*  input:  p = profile
        '*          c = current cloumn
        '*          x1 = old string1
        '*          x2 = old string2
        '* output:  function = score
        '*          x1 = new string1
        '*          x2 = new string2
        On Error GoTo L0
        ' ch becomes -1 for an even column and 0 for an odd one. For c = 4, Int(4 / 2) = 2,
        ' doubled to 4, equals c, so ch = -1; for c = 5, Int(2.5) = 2, doubled to 4, differs, so
        ' ch = 0.
        Dim ch As Short = Int(c / 2)
        ch = ch + ch
        If ch = c Then ch = -1 Else ch = 0
        ' cj is -1 only for column 2 * vYears + 6, which is 12 when vYears is 3. That is the one
        ' column where row 26 may hold an amount.
        Dim cj As Short = 0
        If c = 2 * vYears + 6 Then cj = -1
        ' Sum collects the parts of the current group for comparison with its total row. Xacc
        ' collects the group totals, rows 13 and 14 and, in column cj, row 26, for comparison with
        ' row 27.
        Dim v As Object, Sum As Object, Xacc As Object
        Dim s1 As Object, s2 As Object
        s1 = "" : s2 = "" : Xacc = 0 : Sum = 0
        ' Every cell follows the same pattern: a negative reading is marked CLR_BAD into s1,
        ' otherwise the value is stored in p and added to Sum. A refused cell leaves the matching
        ' field of p unchanged.
        v = msw_dblc(4, c)
        If v < 0 Then
            s1 = msw_markc(4, c, CLR_BAD)
        ElseIf ch And v > 0 Then
            s1 = msw_markc(4, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Grants.Cat1 = v
        End If

        v = msw_dblc(5, c)
        If v < 0 Then
            s1 = s1 + msw_markc(5, c, CLR_BAD)
        ElseIf ch And v > 0 Then
            s1 = s1 + msw_markc(5, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Grants.Cat2 = v
        End If

        v = msw_dblc(6, c)
        If v < 0 Then
            s1 = s1 + msw_markc(6, c, CLR_BAD)
        ElseIf ch And v > 0 Then
            s1 = s1 + msw_markc(6, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Grants.Cat3 = v
        End If

        v = msw_dblc(7, c)
        If v < 0 Then
            s1 = s1 + msw_markc(7, c, CLR_BAD)
        ElseIf ch And v > 0 Then
            s1 = s1 + msw_markc(7, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Grants.Cat4 = v
        End If

        v = msw_dblc(8, c)
        If v < 0 Then
            s1 = s1 + msw_markc(8, c, CLR_BAD)
        ElseIf ch And v > 0 Then
            s1 = s1 + msw_markc(8, c, CLR_BAD)
        Else
            p.Grants.Total = v
            Xacc = Xacc + v
            ' The grants total is kept in p and Xacc even if it disagrees with Cat1 to Cat4. Parts
            ' adding to 1000.00 against a total of 1000.01 differ by 0.01, so the total is marked
            ' CLR_SUM into s2 but not refused.
            If Math.Abs(v - Sum) > 0.005 Then s2 = msw_markc(8, c, CLR_SUM)
        End If
        ' Sum restarts for the equipment group. The even-column refusal no longer applies, except
        ' for the travel rows below.
        Sum = 0

        v = msw_dblc(10, c)
        If v < 0 Then
            s1 = s1 + msw_markc(10, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Equ.Cap = v
        End If
        v = msw_dblc(11, c)
        If v < 0 Then
            s1 = s1 + msw_markc(11, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Equ.Noncap = v
        End If
        v = msw_dblc(12, c)
        If v < 0 Then
            s1 = s1 + msw_markc(12, c, CLR_BAD)
        Else
            p.Equ.Total = v
            Xacc = Xacc + v
            If Math.Abs(v - Sum) > 0.005 Then s2 = s2 + msw_markc(12, c, CLR_SUM)
        End If

        ' The materials and bank rows have no parts, so they only feed Xacc.
        v = msw_dblc(13, c)
        If v < 0 Then
            s1 = s1 + msw_markc(13, c, CLR_BAD)
        Else
            p.Mat = v
            Xacc = Xacc + v
        End If

        v = msw_dblc(14, c)
        If v < 0 Then
            s1 = s1 + msw_markc(14, c, CLR_BAD)
        Else
            p.Bank = v
            Xacc = Xacc + v
        End If

        Sum = 0

        v = msw_dblc(16, c)
        If v < 0 Then
            s1 = s1 + msw_markc(16, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Odc.Terg = v
        End If
        v = msw_dblc(17, c)
        If v < 0 Then
            s1 = s1 + msw_markc(17, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Odc.Comm = v
        End If
        v = msw_dblc(18, c)
        If v < 0 Then
            s1 = s1 + msw_markc(18, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Odc.Subs = v
        End If
        v = msw_dblc(19, c)
        If v < 0 Then
            s1 = s1 + msw_markc(19, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Odc.Logs = v
        End If
        v = msw_dblc(20, c)
        If v < 0 Then
            s1 = s1 + msw_markc(20, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Odc.Other = v
        End If
        v = msw_dblc(21, c)
        If v < 0 Then
            s1 = s1 + msw_markc(21, c, CLR_BAD)
        Else
            p.Odc.Total = v
            Xacc = Xacc + v
            If Math.Abs(v - Sum) > 0.005 Then s2 = s2 + msw_markc(21, c, CLR_SUM)
        End If
        Sum = 0

        v = msw_dblc(23, c)
        If v < 0 Then
            s1 = s1 + msw_markc(23, c, CLR_BAD)
        ElseIf v > 0 And ((pgm And vPar = 0) And ch Or Not pgm And Not ch) Then
            s1 = s1 + msw_markc(23, c, CLR_BAD)
        Else
            Sum = Sum + v
            p.Trav.Cis = v
        End If
        v = msw_dblc(24, c)
        If v < 0 Then
            s1 = s1 + msw_markc(24, c, CLR_BAD)
        Else
            ' Row 24 follows the grant rule: a positive amount in an even column is refused.
            If v > 0 And ch Then
                s1 = s1 + msw_markc(24, c, CLR_BAD)
            Else
                Sum = Sum + v
                p.Trav.nonCis = v
            End If
        End If
        v = msw_dblc(25, c)
        If v < 0 Then
            s1 = s1 + msw_markc(25, c, CLR_BAD)
        Else
            p.Trav.Total = v
            Xacc = Xacc + v
            If Math.Abs(v - Sum) > 0.005 Then s2 = s2 + msw_markc(25, c, CLR_SUM)
        End If
        v = msw_dblc(26, c)
        ' Row 26 is read in every column but accepted only in column cj, where it goes to h and
        ' into Xacc. In other columns a positive amount is marked CLR_BAD, and a zero or negative
        ' one passes unmarked.
        If cj Then
            If v < 0 Then
                s1 = s1 + msw_markc(26, c, CLR_BAD)
            Else
                h = v
                Xacc = Xacc + v
            End If
        ElseIf v > 0 Then
            s1 = s1 + msw_markc(26, c, CLR_BAD)
        End If
        v = msw_dblc(27, c)
        If v < 0 Then
            s1 = s1 + msw_markc(27, c, CLR_BAD)
        Else
            ' Row 27 is kept in p.Total even when it disagrees with Xacc. Group totals of 5000,
            ' 2000, 0, 300, 1000 and 700 give an Xacc of 9000, so a row 27 of 9000.01 is marked
            ' CLR_SUM.
            If Math.Abs(v - Xacc) > 0.005 Then s2 = s2 + msw_markc(27, c, CLR_SUM)
            p.Total = v
        End If

        ' Returning here skips L0, so x1 and x2 are appended to only when something was marked. A
        ' runtime error also lands on L0, appending the marks gathered so far and returning 0.
        If s1 = "" And s2 = "" Then Return -1
L0:     x1 = x1 + s1
        x2 = x2 + s2
        Return 0
    End Function

    Public Function get_qts(ByRef s As String, ByRef q() As Boolean) As Short
        '* The function analyzes the newdata s string and determine the quartals
        '* it covers. The covered quartals are marked in the Q array and the function
        '* returns the total number of the quarters the string assigns 
        On Error GoTo L1
        ' Both dash characters are passed to utl_replace with a plain hyphen, because the range
        ' search below looks only for "-". s is ByRef, so the caller's string changes too.
        s = pj_util.utl_replace(s, "–", "-")
        s = pj_util.utl_replace(s, "—", "-")
        Dim slen As Short, j As Object, t As Short, X1 As String, X2 As String
        slen = Len(s)
        ' ReDim hands the caller a new all-False array before the empty check, so earlier quarter
        ' marks are discarded even when the text is empty and -1 is returned.
        ReDim q(maxQtr)
        If slen = 0 Then
            Return -1
        End If
        For j = 1 To maxQtr
            q(j) = False
        Next j
        Dim i As Short, j1 As Short, cnt As Short
        i = 1 : cnt = 0
        ' Parses comma-separated entries, each a single quarter or a range a-b. With vQuarters 8
        ' and "1-3, 5", the first entry marks 1 to 3 (cnt 3); the second, " 5", is trimmed and
        ' marks 5, so 4 is returned.
        Do While i <= slen
            j1 = InStr(i, s, ",")
            If j1 = 0 Then j1 = slen + 1
            t = InStr(i, s, "-")
            ' InStr can find a hyphen in a later entry, so the entry is taken as a range only when
            ' the hyphen lies before its own comma.
            If t > 0 And t < j1 Then
                X1 = Mid$(s, i, t - i)
                X2 = Mid$(s, t + 1, j1 - t - 1)
                i = j1 + 1
                ' Assigning the trimmed text to a Short converts it. Non-numeric or empty text
                ' raises an error that On Error sends to L1, so "1,,2" returns -1.
                j1 = Trim(X1) : t = Trim(X2)
                ' The start must be strictly below the end and both must lie within 1 to
                ' vQuarters. "3-3" and "0-2" are therefore refused; a single quarter is written
                ' without a hyphen.
                If j1 >= t Or j1 > vQuarters Or t > vQuarters Or j1 = 0 Or t < 0 Then GoTo L1
                For j = j1 To t
                    ' A quarter already covered by an earlier range or entry makes the whole
                    ' string invalid.
                    If q(j) = True Then GoTo L1
                    q(j) = True
                Next j
                cnt = t - j1 + 1 + cnt
            Else
                X1 = Mid$(s, i, j1 - i)
                i = j1 + 1
                j1 = Trim(X1)
                ' A single entry above vQuarters or equal to 0 is refused here. A negative one
                ' fails at the array index, which On Error also sends to L1.
                If j1 > vQuarters Or j1 = 0 Then GoTo L1
                If q(j1) = True Then GoTo L1
                q(j1) = True
                cnt = cnt + 1
            End If
        Loop
        Return cnt
' On failure q may keep the marks set before the bad entry, so the -1 result, not the flags, tells
' whether the text was valid.
L1:     Return -1
    End Function

    ''' <summary>
    ''' Reads one itemised row i into itm, appending CLR_BAD marks to x1 and CLR_SUM marks to x2. It
    ''' returns the number of quarters covered, or 0 when a blocking cell is bad. Bad cells in
    ''' columns 1, 2, 4 or 7 block the row, while a negative quantity or unit is marked but the row
    ''' still returns its quarter count.
    ''' </summary>
    Public Function get_eei(ByRef i As Short, ByRef x1 As String, ByRef x2 As String, ByRef itm As Item) As Short
        '*  input:  i = row
        '*          x1 = old string1
        '*          x2 = old string2
        '* output:  x1 = new string1
        '          x2 = new string2
        '          itm = item
        '*       function = score
        Dim d As String, s As String, f As Short, cnt As Short
        Dim q(maxQtr) As Short, sx As String, xu As Double
        d = "" : s = "" : f = -1
        ' Column 1 must be a positive number, or the row is blocked.
        itm.n = msw_intc(i, 1)
        If itm.n <= 0 Then
            d = d + msw_markc(i, 1, CLR_BAD) : f = 0
        End If
        ' Column 2 may be blank, which stores 0 in itm.x. It may also be an X in Latin or Cyrillic
        ' letters of either case, which stores -1. Anything else is marked and blocks the row.
        sx = msw_txtc(i, 2)
        If sx = "" Then
            itm.x = 0
        ElseIf sx = "X" Or sx = "x" Or sx = "Х" Or sx = "х" Then
            itm.x = -1
        Else
            itm.x = 0 : d = d + msw_markc(i, 2, CLR_BAD) : f = 0
        End If
        ' Quantity is read with msw_lngc here, while get_emi and get_odc read it with msw_dblc.
        itm.Qty = msw_lngc(i, 5)
        If itm.Qty < 0 Then d = d + msw_markc(i, 5, CLR_BAD)
        itm.Unit = msw_dblc(i, 6)
        If itm.Unit < 0 Then d = d + msw_markc(i, 6, CLR_BAD)
        itm.Total = msw_dblc(i, 7)
        If itm.Total < 0 Then
            d = d + msw_markc(i, 7, CLR_BAD) : f = 0
        ElseIf itm.Unit > 0 And itm.Qty > 0 Then
            xu = Math.Abs(itm.Qty * itm.Unit - itm.Total)
            If xu > 0.005 Then s = s + msw_markc(i, 7, CLR_SUM)
        End If
        sx = msw_txtc(i, 4)
        ' get_qts fills itm.Qtr directly. Empty or invalid quarter text gives -1, which marks
        ' column 4 and blocks the row.
        cnt = get_qts(sx, itm.Qtr)
        If cnt < 0 Then d = d + msw_markc(i, 4, CLR_BAD) : f = 0
        x1 = x1 + d : x2 = x2 + s
        ' There is no error handler here, so a runtime error while reading the row reaches the
        ' caller.
        If f <> 0 Then Return cnt
        Return 0
    End Function

    ''' <summary>
    ''' Same reading, checks and return as get_eei with three differences. Column 2 accepts only a
    ''' Latin X, quantity is read with msw_dblc, and a runtime error jumps to L0 and returns 0
    ''' without appending this row's marks to x1 or x2.
    ''' </summary>
    Public Function get_emi(ByRef i As Short, ByRef x1 As String, ByRef x2 As String, ByRef itm As Item) As Short
        '*  input:  i = row
        '*          x1 = old string1
        '*          x2 = old string2
        '* output:  x1 = new string1
        '          x2 = new string2
        '          itm = item
        '*       function = score
        On Error GoTo L0
        Dim d As String, s As String, f As Short, cnt As Short
        Dim q(maxQtr) As Short, sx As String, xu As Double
        d = "" : s = "" : f = -1
        itm.n = msw_intc(i, 1)
        If itm.n <= 0 Then
            d = d + msw_markc(i, 1, CLR_BAD) : f = 0
        End If
        sx = msw_txtc(i, 2)
        If sx = "" Then
            itm.x = 0
        ElseIf sx = "X" Or sx = "x" Then
            itm.x = -1
        Else
            itm.x = 0 : d = d + msw_markc(i, 2, CLR_BAD) : f = 0
        End If
        itm.Qty = msw_dblc(i, 5)
        If itm.Qty < 0 Then d = d + msw_markc(i, 5, CLR_BAD)
        itm.Unit = msw_dblc(i, 6)
        If itm.Unit < 0 Then d = d + msw_markc(i, 6, CLR_BAD)
        itm.Total = msw_dblc(i, 7)
        If itm.Total < 0 Then
            d = d + msw_markc(i, 7, CLR_BAD) : f = 0
        ElseIf itm.Unit > 0 And itm.Qty > 0 Then
            xu = Math.Abs(itm.Qty * itm.Unit - itm.Total)
            If xu > 0.005 Then s = s + msw_markc(i, 7, CLR_SUM)
        End If
        sx = msw_txtc(i, 4)
        cnt = get_qts(sx, itm.Qtr)
        If cnt < 0 Then d = d + msw_markc(i, 4, CLR_BAD) : f = 0
        x1 = x1 + d : x2 = x2 + s
        If f <> 0 Then Return cnt
L0:     Return 0
    End Function

    ''' <summary>
    ''' Compares the sum of personnel totals with vMd(0). It runs only when erfl(2) is set, and the
    ''' comparison also needs erfl(1). Success means errs did not grow during the call, whatever
    ''' errors were already there.
    ''' </summary>
    Public Function xmdays() As Short
        '* function:   Checks inter-table consistency
        '*
        '* output:     Function = -1 if no errors are detected, and 0 otherwise
        log.println("Man-days: checking inter-table consistency...")
        Dim ErrCnt As Short, X As Double, i As Short
        ErrCnt = errs.Count
        If erfl(2) Then
            X = 0.0
            For i = 0 To vInst
                ' Only totals above -0.005 are added, so negative entries stay out of the sum.
                If vPers(i + 1).Total + 0.005 > 0.0 Then X = X + vPers(i + 1).Total
            Next
            If erfl(1) And (Math.Abs(X - vMd(0)) > 0.005) Then errad(cErrXmd)
        End If
        If errs.Count = ErrCnt Then Return -1
        Return 0
    End Function

    Public Function xgrants() As Short
        '* function:   Checks inter-table consistency
        '*
        '* output:     Function = -1 if no errors are detected, and 0 otherwise
        log.println("Grants: checking inter-table consistency...")
        Dim ErrCnt As Short, X As Double, i As Short, debt As String
        ErrCnt = errs.Count
        If erfl(2) Then
            X = 0.0
            For i = 0 To vInst
                X = X + vGrants(i + 1).Total
            Next
            vGp = X
        End If
        If erfl(3) Then
            For i = 0 To vInst
                ' The message names the lead or institution i, and it adds "-" and i + 1 only when
                ' there is more than one institution.
                If i = 0 Then debt = cLead Else debt = cInst & CStr(i)
                debt = cErrXgr & debt & cErrXgrt
                If vInst > 0 Then debt = debt & "-" & CStr(i + 1)
                debt = debt & cErrXgrd
                ' The DRAVANOR grants per category in the funds table must match the grants table
                ' of the same institution.
                If Math.Abs(vXtbl(i + 1).Total.DRAVANOR.Grants.Cat1 - vGrants(i + 1).Cat1) > 0.005 Then _
                errad(cErrXgrc & "I" & debt)
                If Math.Abs(vXtbl(i + 1).Total.DRAVANOR.Grants.Cat2 - vGrants(i + 1).Cat2) > 0.005 Then _
                errad(cErrXgrc & "II" & debt)
                If Math.Abs(vXtbl(i + 1).Total.DRAVANOR.Grants.Cat3 - vGrants(i + 1).Cat3) > 0.005 Then _
                errad(cErrXgrc & "III" & debt)
                If Math.Abs(vXtbl(i + 1).Total.DRAVANOR.Grants.Cat4 - vGrants(i + 1).Cat4) > 0.005 Then _
                errad(cErrXgrc & "IV" & debt)
            Next
        End If
        If errs.Count = ErrCnt Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' With erfl(3) set, adds up each leaf amount of both parts over all institution tables for
    ''' each year slot from 0 to 3. The result is compared with the combined table in vXtbl(0);
    ''' group totals are not compared here. Also sets vFp from vXtot(0).Total and vFm to 0 for
    ''' norms.
    ''' </summary>
    Public Function xfunds() As Short
        '*  function:   Checks inter-table consistency
        '*
        '* output:     Function = -1 if no errors are detected, and 0 otherwise
        Dim ErrCnt As Short, debt As String, debt2 As String
        Dim j As Short, k As Short
        log.println("Funds: checking inter-table consistency...")
        Dim prinst As Profile, pDRAVANOR As Profile
        ErrCnt = errs.Count
        If erfl(3) Then
            vFm = 0.0
            vFp = vXtot(0).Total
            debt = cErrFs
            For j = 0 To 3
                ' The accumulators are cleared at each year; without this, each year's sums would
                ' include the previous years'.
                init_prof(prinst)
                init_prof(pDRAVANOR)
                For k = 0 To vInst
                    ' For example, institution tables with year-1 Cat1 amounts of 1000 and 2500
                    ' require vXtbl(0).Yr(1).inst.Grants.Cat1 to be 3500, within 0.005.
                    prinst.Grants.Cat1 = prinst.Grants.Cat1 + vXtbl(k + 1).Yr(j).inst.Grants.Cat1
                    prinst.Grants.Cat2 = prinst.Grants.Cat2 + vXtbl(k + 1).Yr(j).inst.Grants.Cat2
                    prinst.Grants.Cat3 = prinst.Grants.Cat3 + vXtbl(k + 1).Yr(j).inst.Grants.Cat3
                    prinst.Grants.Cat4 = prinst.Grants.Cat4 + vXtbl(k + 1).Yr(j).inst.Grants.Cat4
                    prinst.Equ.Cap = prinst.Equ.Cap + vXtbl(k + 1).Yr(j).inst.Equ.Cap
                    prinst.Equ.Noncap = prinst.Equ.Noncap + vXtbl(k + 1).Yr(j).inst.Equ.Noncap
                    prinst.Mat = prinst.Mat + vXtbl(k + 1).Yr(j).inst.Mat
                    prinst.Bank = prinst.Bank + vXtbl(k + 1).Yr(j).inst.Bank
                    prinst.Odc.Terg = prinst.Odc.Terg + vXtbl(k + 1).Yr(j).inst.Odc.Terg
                    prinst.Odc.Comm = prinst.Odc.Comm + vXtbl(k + 1).Yr(j).inst.Odc.Comm
                    prinst.Odc.Subs = prinst.Odc.Subs + vXtbl(k + 1).Yr(j).inst.Odc.Subs
                    prinst.Odc.Logs = prinst.Odc.Logs + vXtbl(k + 1).Yr(j).inst.Odc.Logs
                    prinst.Odc.Other = prinst.Odc.Other + vXtbl(k + 1).Yr(j).inst.Odc.Other
                    prinst.Trav.Cis = prinst.Trav.Cis + vXtbl(k + 1).Yr(j).inst.Trav.Cis
                    prinst.Trav.nonCis = prinst.Trav.nonCis + vXtbl(k + 1).Yr(j).inst.Trav.nonCis

                    pDRAVANOR.Grants.Cat1 = pDRAVANOR.Grants.Cat1 + vXtbl(k + 1).Yr(j).DRAVANOR.Grants.Cat1
                    pDRAVANOR.Grants.Cat2 = pDRAVANOR.Grants.Cat2 + vXtbl(k + 1).Yr(j).DRAVANOR.Grants.Cat2
                    pDRAVANOR.Grants.Cat3 = pDRAVANOR.Grants.Cat3 + vXtbl(k + 1).Yr(j).DRAVANOR.Grants.Cat3
                    pDRAVANOR.Grants.Cat4 = pDRAVANOR.Grants.Cat4 + vXtbl(k + 1).Yr(j).DRAVANOR.Grants.Cat4
                    pDRAVANOR.Equ.Cap = pDRAVANOR.Equ.Cap + vXtbl(k + 1).Yr(j).DRAVANOR.Equ.Cap
                    pDRAVANOR.Equ.Noncap = pDRAVANOR.Equ.Noncap + vXtbl(k + 1).Yr(j).DRAVANOR.Equ.Noncap
                    pDRAVANOR.Mat = pDRAVANOR.Mat + vXtbl(k + 1).Yr(j).DRAVANOR.Mat
                    pDRAVANOR.Bank = pDRAVANOR.Bank + vXtbl(k + 1).Yr(j).DRAVANOR.Bank
                    pDRAVANOR.Odc.Terg = pDRAVANOR.Odc.Terg + vXtbl(k + 1).Yr(j).DRAVANOR.Odc.Terg
                    pDRAVANOR.Odc.Comm = pDRAVANOR.Odc.Comm + vXtbl(k + 1).Yr(j).DRAVANOR.Odc.Comm
                    pDRAVANOR.Odc.Subs = pDRAVANOR.Odc.Subs + vXtbl(k + 1).Yr(j).DRAVANOR.Odc.Subs
                    pDRAVANOR.Odc.Logs = pDRAVANOR.Odc.Logs + vXtbl(k + 1).Yr(j).DRAVANOR.Odc.Logs
                    pDRAVANOR.Odc.Other = pDRAVANOR.Odc.Other + vXtbl(k + 1).Yr(j).DRAVANOR.Odc.Other
                    pDRAVANOR.Trav.Cis = pDRAVANOR.Trav.Cis + vXtbl(k + 1).Yr(j).DRAVANOR.Trav.Cis
                    pDRAVANOR.Trav.nonCis = pDRAVANOR.Trav.nonCis + vXtbl(k + 1).Yr(j).DRAVANOR.Trav.nonCis
                Next

                ' Messages name the year slot and the part, (1) for inst and (2) for DRAVANOR,
                ' followed by the category constant.
                debt2 = debt & j & " (1), "

                If Math.Abs(vXtbl(0).Yr(j).inst.Grants.Cat1 - prinst.Grants.Cat1) > 0.005 Then
                    errad(debt2 & cErrFs1g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Grants.Cat2 - prinst.Grants.Cat2) > 0.005 Then
                    errad(debt2 & cErrFs2g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Grants.Cat3 - prinst.Grants.Cat3) > 0.005 Then
                    errad(debt2 & cErrFs3g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Grants.Cat4 - prinst.Grants.Cat4) > 0.005 Then
                    errad(debt2 & cErrFs4g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Equ.Cap - prinst.Equ.Cap) > 0.005 Then
                    errad(debt2 & cErrFsEc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Equ.Noncap - prinst.Equ.Noncap) > 0.005 Then
                    errad(debt2 & cErrFsEn)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Mat - prinst.Mat) > 0.005 Then
                    errad(debt2 & cErrFsMt)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Bank - prinst.Bank) > 0.005 Then
                    errad(debt2 & cErrFsBf)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Odc.Terg - prinst.Odc.Terg) > 0.005 Then
                    errad(debt2 & cErrFsTe)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Odc.Comm - prinst.Odc.Comm) > 0.005 Then
                    errad(debt2 & cErrFsCom)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Odc.Subs - prinst.Odc.Subs) > 0.005 Then
                    errad(debt2 & cErrFsSub)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Odc.Logs - prinst.Odc.Logs) > 0.005 Then
                    errad(debt2 & cErrFsLog)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Odc.Other - prinst.Odc.Other) > 0.005 Then
                    errad(debt2 & cErrFsOdc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Trav.Cis - prinst.Trav.Cis) > 0.005 Then
                    errad(debt2 & cErrFsTc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).inst.Trav.nonCis - prinst.Trav.nonCis) > 0.005 Then
                    errad(debt2 & cErrFsTn)
                End If

                debt2 = debt & j & " (2), "

                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Grants.Cat1 - pDRAVANOR.Grants.Cat1) > 0.005 Then
                    errad(debt2 & cErrFs1g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Grants.Cat2 - pDRAVANOR.Grants.Cat2) > 0.005 Then
                    errad(debt2 & cErrFs2g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Grants.Cat3 - pDRAVANOR.Grants.Cat3) > 0.005 Then
                    errad(debt2 & cErrFs3g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Grants.Cat4 - pDRAVANOR.Grants.Cat4) > 0.005 Then
                    errad(debt2 & cErrFs4g)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Equ.Cap - pDRAVANOR.Equ.Cap) > 0.005 Then
                    errad(debt2 & cErrFsEc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Equ.Noncap - pDRAVANOR.Equ.Noncap) > 0.005 Then
                    errad(debt2 & cErrFsEn)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Mat - pDRAVANOR.Mat) > 0.005 Then
                    errad(debt2 & cErrFsMt)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Bank - pDRAVANOR.Bank) > 0.005 Then
                    errad(debt2 & cErrFsBf)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Odc.Terg - pDRAVANOR.Odc.Terg) > 0.005 Then
                    errad(debt2 & cErrFsTe)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Odc.Comm - pDRAVANOR.Odc.Comm) > 0.005 Then
                    errad(debt2 & cErrFsCom)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Odc.Subs - pDRAVANOR.Odc.Subs) > 0.005 Then
                    errad(debt2 & cErrFsSub)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Odc.Logs - pDRAVANOR.Odc.Logs) > 0.005 Then
                    errad(debt2 & cErrFsLog)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Odc.Other - pDRAVANOR.Odc.Other) > 0.005 Then
                    errad(debt2 & cErrFsOdc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Trav.Cis - pDRAVANOR.Trav.Cis) > 0.005 Then
                    errad(debt2 & cErrFsTc)
                End If
                If Math.Abs(vXtbl(0).Yr(j).DRAVANOR.Trav.nonCis - pDRAVANOR.Trav.nonCis) > 0.005 Then
                    errad(debt2 & cErrFsTn)
                End If
            Next
        End If
        If errs.Count = ErrCnt Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' With erfl(3) and erfl(4) set, checks each institution and each year slot from 0 to 3. The
    ''' equipment sums Ser and Sek, the materials sums Smr and Smk, and the capital sums Cer and Cek
    ''' are compared with the matching funds-table amounts. Messages end in (1) for the inst part
    ''' and (2) for the DRAVANOR part.
    ''' </summary>
    Public Function xequ() As Short
        '* function:   Checks inter-table consistency
        '*
        '* output:     Function = -1 if no errors are detected, and 0 otherwise
        Dim ErrCnt As Short, debt As String, debt1 As String, debt2 As String
        Dim s As Short, j As Short
        log.println("Equipment and materials: checking inter-table consistency...")
        ErrCnt = errs.Count
        If erfl(3) And erfl(4) Then
            For s = 0 To vInst
                If s = 0 Then debt2 = cLead Else debt2 = cInst & CStr(s)
                If vInst = 0 Then
                    debt = cErrEmx
                Else
                    debt = cErrEmx & "-" & CStr(s + 1)
                End If
                For j = 0 To 3
                    If j = 0 Then
                        debt1 = cErrQ12
                    Else
                        debt1 = cErrYr & CStr(j)
                    End If
                    If Math.Abs(Ser(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).inst.Equ.Total) > 0.005 Then
                        errad(debt2 & cErrEmq & debt & debt1 & " (1)")
                    End If
                    If Math.Abs(Sek(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).DRAVANOR.Equ.Total) > 0.005 Then
                        errad(debt2 & cErrEmq & debt & debt1 & " (2)")
                    End If
                    If Math.Abs(Smr(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).inst.Mat) > 0.005 Then
                        errad(debt2 & cErrEmm & debt & debt1 & " (1)")
                    End If
                    If Math.Abs(Smk(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).DRAVANOR.Mat) > 0.005 Then
                        errad(debt2 & cErrEmm & debt & debt1 & " (2)")
                    End If
                Next
            Next
            For s = 0 To vInst
                If s = 0 Then debt2 = cLead Else debt2 = cInst & CStr(s)
                If vInst = 0 Then debt = cErrEcx Else debt = cErrEcx & "-" & CStr(s + 1)
                For j = 0 To 3
                    If j = 0 Then debt1 = cErrQ12 Else debt1 = cErrYr & CStr(j)
                    If Math.Abs(Cer(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).inst.Equ.Cap) > 0.005 Then
                        errad(debt2 & debt & debt1 & " (1)")
                    End If
                    If Math.Abs(Cek(s + 1).Yr(j) - vXtbl(s + 1).Yr(j).DRAVANOR.Equ.Cap) > 0.005 Then
                        errad(debt2 & debt & debt1 & " (2)")
                    End If
                Next
            Next
        End If
        If errs.Count = ErrCnt Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' Applies percentage limits to the funds, grants and personnel figures. It returns -1 only
    ''' when neither wrns nor errs grew during the call, since the Boolean result converts to -1 or
    ''' 0 as a Short. The funds rules need erfl(3) and the personnel rules erfl(2).
    ''' </summary>
    Public Function norms() As Short
        Dim i As Short, j As Short, m As Short
        Dim mp As Double, ml As Double, X As Double, v As Double, y As Double, u As Double
        log.println("Checking financial norms...")
        m = wrns.Count : j = errs.Count
        If erfl(3) Then
            ' When ptype is "2", any positive vXoh(0) and any equipment in either part is reported
            ' through exc_str, and the 3% to 10% band below is not checked.
            If ptype = "2" Then
                u = vXoh(0)
                If u > 0 Then exc_str(WP_ISTC_PDGOH, u)
                X = vXtbl(0).Total.inst.Equ.Total + vXtbl(0).Total.DRAVANOR.Equ.Total
                If X > 0 Then exc_str(WP_ISTC_PDGEQ, X)
            Else
                X = vXtbl(0).Total.inst.Equ.Total + vXtbl(0).Total.DRAVANOR.Equ.Total
                y = vXtbl(0).Total.inst.Trav.Total + vXtbl(0).Total.DRAVANOR.Trav.Total
                v = vXtot(0).Total
                u = vXoh(0)
                ' The base is the total less equipment, travel and vXoh, and vXoh must lie between
                ' 3% and 10% of it. A total of 200000 with equipment 30000, travel 10000 and vXoh
                ' 10000 gives a base of 150000 and limits 4500 to 15000, so nothing is raised.
                ' With vXoh 20000 the base is 140000 and the upper limit 14000, so the high
                ' warning is added.
                mp = (v - X - y - u) * 0.03
                ml = (v - X - y - u) * 0.1
                If u < mp Then
                    wrnad(cWrnNot & cWrnNol)
                ElseIf u > ml Then
                    wrnad(cWrnNot & cWrnNoh)
                End If
                ' With more than one institution, each slot gets the same band test, reported
                ' through infad with the institution's label instead of wrnad.
                If vInst > 0 Then
                    Dim debt As Object
                    For i = 0 To vInst
                        If i = 0 Then debt = cLead Else debt = cInst & CStr(i)
                        X = vXtbl(i + 1).Total.inst.Equ.Total + vXtbl(i + 1).Total.DRAVANOR.Equ.Total
                        y = vXtbl(i + 1).Total.inst.Trav.Total + vXtbl(i + 1).Total.DRAVANOR.Trav.Total
                        v = vXtot(i + 1).Total
                        u = vXoh(i + 1)
                        mp = (v - X - y - u) * 0.03 : ml = (v - X - y - u) * 0.1
                        If u < mp Then
                            infad(cWrnNoi & debt & " " & cWrnNol)
                        ElseIf u > ml Then
                            infad(cWrnNoi & debt & " " & cWrnNoh)
                        End If
                    Next
                End If
            End If
            If chk_part Then
                ' Zero grants, and grants below half of vFp - vFm, both raise WP_ISTC_GRLO. For
                ' example, vFp = 100000 with vFm = 0 needs vGp of at least 50000.
                If vGp = 0.0 Then
                    exc_strstr(WP_ISTC_GRLO, "", "")
                ElseIf vGp * 2 < vFp - vFm Then
                    exc_strstr(WP_ISTC_GRLO, vGp, vFp - vFm)
                End If
            End If
            ' Travel in both parts of the combined table may be at most 15% of vFp - vFm. With vFp
            ' 100000 and vFm 0, travel above 15000.005 raises WP_ISTC_TRVHI.
            If vXtbl(0).Total.inst.Trav.Total + vXtbl(0).Total.DRAVANOR.Trav.Total > 0.15 * (vFp - vFm) + 0.005 Then
                exc_global(WP_ISTC_TRVHI)
            End If
            ' Bank is checked for each institution slot, not the combined one. A bank total under
            ' 0.005 counts as missing and raises WP_ISTC_NOBF instead of the low-amount message.
            For i = 0 To vInst
                v = vXtbl(i + 1).Total.inst.Bank + vXtbl(i + 1).Total.DRAVANOR.Bank
                ' Every institution needs a bank cost of at least 1% of its DRAVANOR grants total.
                ' For example, grants of 40000 need at least 400.
                If v < 0.005 Then
                    exc_inst(WP_ISTC_NOBF, i, "")
                ElseIf v + 0.005 < 0.01 * vXtbl(i + 1).Total.DRAVANOR.Grants.Total Then
                    exc_inst(WP_ISTC_BFLO, i, "")
                End If
            Next
            ' Category IV grants may be at most one tenth of the DRAVANOR grants total.
            If 10 * vXtbl(0).Total.DRAVANOR.Grants.Cat4 > vXtbl(0).Total.DRAVANOR.Grants.Total + 0.005 Then
                exc_global(WP_ISTC_C4GRHI)
            End If
        End If
        ' --- personnel ---
        If erfl(2) Then
            ' The personnel sums skip totals at or below -0.005, as in xmdays; u collects Cat1 and
            ' X collects Cat4.
            v = 0.0 : X = 0.0 : u = 0.0
            For i = 0 To vInst
                If vPers(i + 1).Total + 0.005 > 0.0 Then
                    v = v + vPers(i + 1).Total
                    X = X + vPers(i + 1).Cat4
                    u = u + vPers(i + 1).Cat1
                End If
            Next
            ' Cat1 must be nonzero only when chk_cat1 is set. Cat4 may be at most a tenth of the
            ' personnel total: 1000 of 10000 passes, while 1001 gives 10010, which exceeds
            ' 10000.005.
            If chk_cat1 Then If u < 0.005 Then exc_global(WP_ISTC_NOC1)
            If 10 * X > v + 0.005 Then exc_global(WP_ISTC_C4HI)
        End If
        Return (m = wrns.Count) And (j = errs.Count)
    End Function

    ''' <summary>
    ''' Checks funds table slot k + 1, where k is -1 for the combined table, 0 for the lead, and
    ''' otherwise institution k. It tests year slot 0 against year 1, each year sum against the
    ''' total columns, and row 28 against both parts. Marks from the first test go straight to
    ''' errad; the rest go to x1 and x2, and only they decide the return of -1 or 0.
    ''' </summary>
    Public Function chk_fins(ByRef k As Short, ByRef x1 As String, ByRef x2 As String) As Short
        Dim totMoney As Object, totAll As Object
        Dim sum5 As Object, sum4 As Object, sum3 As Object, sum2 As Object, sum1 As Object
        Dim row As Short, tot As Short, ly As Short
        Dim old As String, debt As String
        Dim s As String = ""

        ' tot is a column index here: column 4 holds the institution part and column 5 the DRAVANOR
        ' part. No Yr(0) amount may exceed the Yr(1) amount of the same category.
        tot = 4
        If vXtbl(k + 1).Yr(0).inst.Grants.Cat1 > vXtbl(k + 1).Yr(1).inst.Grants.Cat1 Then s = s & msw_markc(4, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Grants.Cat2 > vXtbl(k + 1).Yr(1).inst.Grants.Cat2 Then s = s & msw_markc(5, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Grants.Cat3 > vXtbl(k + 1).Yr(1).inst.Grants.Cat3 Then s = s & msw_markc(6, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Grants.Cat4 > vXtbl(k + 1).Yr(1).inst.Grants.Cat4 Then s = s & msw_markc(7, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).inst.Equ.Cap > vXtbl(k + 1).Yr(1).inst.Equ.Cap Then s = s & msw_markc(10, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Equ.Noncap > vXtbl(k + 1).Yr(1).inst.Equ.Noncap Then s = s & msw_markc(11, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Mat > vXtbl(k + 1).Yr(1).inst.Mat Then s = s & msw_markc(13, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).inst.Bank > vXtbl(k + 1).Yr(1).inst.Bank Then s = s & msw_markc(14, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).inst.Odc.Terg > vXtbl(k + 1).Yr(1).inst.Odc.Terg Then s = s & msw_markc(16, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Odc.Comm > vXtbl(k + 1).Yr(1).inst.Odc.Comm Then s = s & msw_markc(17, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Odc.Subs > vXtbl(k + 1).Yr(1).inst.Odc.Subs Then s = s & msw_markc(18, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Odc.Logs > vXtbl(k + 1).Yr(1).inst.Odc.Logs Then s = s & msw_markc(19, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Odc.Other > vXtbl(k + 1).Yr(1).inst.Odc.Other Then s = s & msw_markc(20, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).inst.Trav.Cis > vXtbl(k + 1).Yr(1).inst.Trav.Cis Then s = s & msw_markc(23, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).inst.Trav.nonCis > vXtbl(k + 1).Yr(1).inst.Trav.nonCis Then s = s & msw_markc(24, tot, CLR_SUM)

        tot = 5
        If vXtbl(k + 1).Yr(0).DRAVANOR.Grants.Cat1 > vXtbl(k + 1).Yr(1).DRAVANOR.Grants.Cat1 Then s = s & msw_markc(4, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Grants.Cat2 > vXtbl(k + 1).Yr(1).DRAVANOR.Grants.Cat2 Then s = s & msw_markc(5, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Grants.Cat3 > vXtbl(k + 1).Yr(1).DRAVANOR.Grants.Cat3 Then s = s & msw_markc(6, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Grants.Cat4 > vXtbl(k + 1).Yr(1).DRAVANOR.Grants.Cat4 Then s = s & msw_markc(7, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).DRAVANOR.Equ.Cap > vXtbl(k + 1).Yr(1).DRAVANOR.Equ.Cap Then s = s & msw_markc(10, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Equ.Noncap > vXtbl(k + 1).Yr(1).DRAVANOR.Equ.Noncap Then s = s & msw_markc(11, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Mat > vXtbl(k + 1).Yr(1).DRAVANOR.Mat Then s = s & msw_markc(13, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).DRAVANOR.Bank > vXtbl(k + 1).Yr(1).DRAVANOR.Bank Then s = s & msw_markc(14, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).DRAVANOR.Odc.Terg > vXtbl(k + 1).Yr(1).DRAVANOR.Odc.Terg Then s = s & msw_markc(16, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Odc.Comm > vXtbl(k + 1).Yr(1).DRAVANOR.Odc.Comm Then s = s & msw_markc(17, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Odc.Subs > vXtbl(k + 1).Yr(1).DRAVANOR.Odc.Subs Then s = s & msw_markc(18, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Odc.Logs > vXtbl(k + 1).Yr(1).DRAVANOR.Odc.Logs Then s = s & msw_markc(19, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Odc.Other > vXtbl(k + 1).Yr(1).DRAVANOR.Odc.Other Then s = s & msw_markc(20, tot, CLR_SUM)

        If vXtbl(k + 1).Yr(0).DRAVANOR.Trav.Cis > vXtbl(k + 1).Yr(1).DRAVANOR.Trav.Cis Then s = s & msw_markc(23, tot, CLR_SUM)
        If vXtbl(k + 1).Yr(0).DRAVANOR.Trav.nonCis > vXtbl(k + 1).Yr(1).DRAVANOR.Trav.nonCis Then s = s & msw_markc(24, tot, CLR_SUM)

        ' The label and the mark string are reported as two separate errad entries.
        If s <> "" Then
            If k = -1 Then
                debt = cRec
            ElseIf k = 0 Then
                debt = cLead
            Else
                debt = cInst & CStr(k)
            End If
            errad(cErrQtrs & debt)
            errad(s)
        End If

        ' s is cleared here, so the year-0 marks already reported cannot affect the return value.
        old = "" : s = ""
        ' The year columns are followed by two total columns. With vYears = 3 the institution
        ' total is in column 12 and the DRAVANOR total in column 13. Despite its name, row holds
        ' that second column index.
        tot = 2 * vYears + 6
        row = tot + 1

        sum1 = 0
        sum2 = 0
        sum3 = 0
        sum4 = 0
        ' Only year slots 1 to vYears enter the sums, so slot 0 is left out of the totals check.
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).inst.Grants.Cat1
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).inst.Grants.Cat2
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).inst.Grants.Cat3
            sum4 = sum4 + vXtbl(k + 1).Yr(ly).inst.Grants.Cat4
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.inst.Grants.Cat1) > 0.005 Then
            s = s & msw_markc(4, tot, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.inst.Grants.Cat2) > 0.005 Then
            s = s & msw_markc(5, tot, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.inst.Grants.Cat3) > 0.005 Then
            s = s & msw_markc(6, tot, CLR_SUM)
        End If
        If Math.Abs(sum4 - vXtbl(k + 1).Total.inst.Grants.Cat4) > 0.005 Then
            s = s & msw_markc(7, tot, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        sum4 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).DRAVANOR.Grants.Cat1
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).DRAVANOR.Grants.Cat2
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).DRAVANOR.Grants.Cat3
            sum4 = sum4 + vXtbl(k + 1).Yr(ly).DRAVANOR.Grants.Cat4
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.DRAVANOR.Grants.Cat1) > 0.005 Then
            s = s & msw_markc(4, row, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.DRAVANOR.Grants.Cat2) > 0.005 Then
            s = s & msw_markc(5, row, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.DRAVANOR.Grants.Cat3) > 0.005 Then
            s = s & msw_markc(6, row, CLR_SUM)
        End If
        If Math.Abs(sum4 - vXtbl(k + 1).Total.DRAVANOR.Grants.Cat4) > 0.005 Then
            s = s & msw_markc(7, row, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).inst.Equ.Cap
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).inst.Equ.Noncap
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).inst.Mat
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.inst.Equ.Cap) > 0.005 Then
            s = s & msw_markc(10, tot, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.inst.Equ.Noncap) > 0.005 Then
            s = s & msw_markc(11, tot, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.inst.Mat) > 0.005 Then
            s = s & msw_markc(13, tot, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).DRAVANOR.Equ.Cap
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).DRAVANOR.Equ.Noncap
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).DRAVANOR.Mat
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.DRAVANOR.Equ.Cap) > 0.005 Then
            s = s & msw_markc(10, row, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.DRAVANOR.Equ.Noncap) > 0.005 Then
            s = s & msw_markc(11, row, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.DRAVANOR.Mat) > 0.005 Then
            s = s & msw_markc(13, row, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        sum4 = 0
        sum5 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).inst.Odc.Terg
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).inst.Odc.Comm
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).inst.Odc.Subs
            sum4 = sum4 + vXtbl(k + 1).Yr(ly).inst.Odc.Logs
            sum5 = sum5 + vXtbl(k + 1).Yr(ly).inst.Odc.Other
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.inst.Odc.Terg) > 0.005 Then
            s = s & msw_markc(16, tot, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.inst.Odc.Comm) > 0.005 Then
            s = s & msw_markc(17, tot, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.inst.Odc.Subs) > 0.005 Then
            s = s & msw_markc(18, tot, CLR_SUM)
        End If
        If Math.Abs(sum4 - vXtbl(k + 1).Total.inst.Odc.Logs) > 0.005 Then
            s = s & msw_markc(19, tot, CLR_SUM)
        End If
        If Math.Abs(sum5 - vXtbl(k + 1).Total.inst.Odc.Other) > 0.005 Then
            s = s & msw_markc(20, tot, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        sum4 = 0
        sum5 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).DRAVANOR.Odc.Terg
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).DRAVANOR.Odc.Comm
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).DRAVANOR.Odc.Subs
            sum4 = sum4 + vXtbl(k + 1).Yr(ly).DRAVANOR.Odc.Logs
            sum5 = sum5 + vXtbl(k + 1).Yr(ly).DRAVANOR.Odc.Other
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.DRAVANOR.Odc.Terg) > 0.005 Then
            s = s & msw_markc(16, row, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.DRAVANOR.Odc.Comm) > 0.005 Then
            s = s & msw_markc(17, row, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.DRAVANOR.Odc.Subs) > 0.005 Then
            s = s & msw_markc(18, row, CLR_SUM)
        End If
        If Math.Abs(sum4 - vXtbl(k + 1).Total.DRAVANOR.Odc.Logs) > 0.005 Then
            s = s & msw_markc(19, row, CLR_SUM)
        End If
        If Math.Abs(sum5 - vXtbl(k + 1).Total.DRAVANOR.Odc.Other) > 0.005 Then
            s = s & msw_markc(20, row, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).inst.Bank
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).inst.Trav.Cis
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).inst.Trav.nonCis
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.inst.Bank) > 0.005 Then
            s = s & msw_markc(14, tot, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.inst.Trav.Cis) > 0.005 Then
            s = s & msw_markc(23, tot, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.inst.Trav.nonCis) > 0.005 Then
            s = s & msw_markc(24, tot, CLR_SUM)
        End If

        sum1 = 0
        sum2 = 0
        sum3 = 0
        For ly = 1 To vYears
            sum1 = sum1 + vXtbl(k + 1).Yr(ly).DRAVANOR.Bank
            sum2 = sum2 + vXtbl(k + 1).Yr(ly).DRAVANOR.Trav.Cis
            sum3 = sum3 + vXtbl(k + 1).Yr(ly).DRAVANOR.Trav.nonCis
        Next ly
        If Math.Abs(sum1 - vXtbl(k + 1).Total.DRAVANOR.Bank) > 0.005 Then
            s = s & msw_markc(14, row, CLR_SUM)
        End If
        If Math.Abs(sum2 - vXtbl(k + 1).Total.DRAVANOR.Trav.Cis) > 0.005 Then
            s = s & msw_markc(23, row, CLR_SUM)
        End If
        If Math.Abs(sum3 - vXtbl(k + 1).Total.DRAVANOR.Trav.nonCis) > 0.005 Then
            s = s & msw_markc(24, row, CLR_SUM)
        End If

        ' Row 28 is read one column per year slot starting at column 4, then once more for the
        ' overall total. With vYears 3, columns 4 to 7 hold Yr(0) to Yr(3) and column 8 holds the
        ' total. Each value must equal the inst total plus the DRAVANOR total, within 0.005.
        tot = 4
        For ly = 0 To vYears
            totAll = vXtbl(k + 1).Yr(ly).inst.Total + vXtbl(k + 1).Yr(ly).DRAVANOR.Total
            totMoney = msw_dblc(28, tot)
            ' A reading of -1 is marked CLR_BAD into x1. Only matching values are stored in vXtot,
            ' so a mismatch leaves the earlier vXtot value in place.
            If totMoney = -1 Then
                old = old & msw_markc(28, tot, CLR_BAD)
            ElseIf Math.Abs(totMoney - totAll) > 0.005 Then
                s = s & msw_markc(28, tot, CLR_SUM)
            Else
                vXtot(k + 1).Yr(ly) = totMoney
                sum1 = sum1 + totMoney
            End If
            tot = tot + 1
        Next ly

        totAll = vXtbl(k + 1).Total.inst.Total + vXtbl(k + 1).Total.DRAVANOR.Total
        totMoney = msw_dblc(28, tot)
        If totMoney = -1 Then
            old = old & msw_markc(28, tot, CLR_BAD)
        ElseIf Math.Abs(totMoney - totAll) > 0.005 Then
            s = s & msw_markc(28, tot, CLR_SUM)
        Else
            ' vXtot(0).Total, written when k is -1, is the value xfunds copies into vFp.
            vXtot(k + 1).Total = totMoney
        End If

        If old = "" And s = "" Then
            Return -1
        Else
            x1 = x1 & old
            x2 = x2 & s
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Reads one direct-cost row like get_emi, except that column 2 must hold one of the codes 5.1
    ''' to 5.5, so a blank code is refused rather than accepted. A runtime error jumps to L1 and
    ''' returns 0 without appending this row's marks.
    ''' </summary>
    Public Function get_odc(ByRef i As Short, ByRef x1 As String, ByRef x2 As String, ByRef itm As Item) As Short
        '*  input:  i = row
        '*          x1 = old string1
        '*          x2 = old string2
        '* output:  x1 = new string1
        '          x2 = new string2
        '          itm = item
        '*       function = score
        On Error GoTo L1
        Dim d As String, s As String, f As Short, cnt As Short
        Dim q(maxQtr) As Short, sx As String, xu As Double
        d = "" : s = "" : f = -1
        itm.n = msw_intc(i, 1)
        If itm.n <= 0 Then
            d = d + msw_markc(i, 1, CLR_BAD) : f = 0
        End If
        sx = msw_txtc(i, 2)
        If sx = "" Then
            d = d + msw_markc(i, 2, CLR_BAD) : f = 0
        ElseIf sx = "5.1" Or sx = "5.2" Or sx = "5.3" Or sx = "5.4" Or sx = "5.5" Then
            ' Mid$ from position 3 keeps the digit after "5.", so "5.3" stores 3 in itm.x through
            ' string-to-Short conversion. The GoTo lands on the next statement and only skips the
            ' Else branch.
            sx = Mid$(sx, 3) : itm.x = sx
            GoTo L0
        Else
            d = d + msw_markc(i, 2, CLR_BAD) : f = 0
        End If
L0:     itm.Qty = msw_dblc(i, 5)
        If itm.Qty < 0 Then d = d + msw_markc(i, 5, CLR_BAD)
        itm.Unit = msw_dblc(i, 6)
        If itm.Unit < 0 Then d = d + msw_markc(i, 6, CLR_BAD)
        itm.Total = msw_dblc(i, 7)
        If itm.Total < 0 Then
            d = d + msw_markc(i, 7, CLR_BAD) : f = 0
        ElseIf itm.Unit > 0 And itm.Qty > 0 Then
            xu = Math.Abs(itm.Qty * itm.Unit - itm.Total)
            If xu > 0.005 Then s = s + msw_markc(i, 7, CLR_SUM)
        End If
        sx = msw_txtc(i, 4)
        cnt = get_qts(sx, itm.Qtr)
        If cnt < 0 Then d = d + msw_markc(i, 4, CLR_BAD) : f = 0
        x1 = x1 + d : x2 = x2 + s
        If f <> 0 Then Return cnt
L1:     Return 0
    End Function

    ''' <summary>
    ''' With erfl(3) and erfl(5) set, checks each institution's per-year direct-cost breakdown for
    ''' year slots 0 to 3. Odr is compared with the inst part of its funds table and Odk with the
    ''' DRAVANOR part. The messages carry the part number 1 to 5 and both differing values.
    ''' </summary>
    Public Function xodc() As Short
        '*  function:   Checks inter-table consistency
        '*
        '*   output:     Function = -1 if no errors are detected, and 0 otherwise
        Dim ErrCnt As Short, debt As String, debt1 As String, debt2 As String
        Dim s As Short, j As Short
        log.println("Other direct costs: checking inter-table consistency...")
        ErrCnt = errs.Count
        If erfl(3) And erfl(5) Then
            For s = 0 To vInst
                If s = 0 Then debt2 = cLead Else debt2 = cInst & CStr(s)
                debt2 = debt2 & " table row " & cErrXo
                If vInst > 0 Then debt = cErrEmx & s + 1 Else debt = cErrEmx
                For j = 0 To 3
                    If j = 0 Then debt1 = cErrQ12 Else debt1 = cErrYr & CStr(j)
                    debt = ""
                    If Math.Abs(Odr(s + 1).Yr(j).Terg - vXtbl(s + 1).Yr(j).inst.Odc.Terg) > 0.005 Then
                        errad(debt2 & "1" & debt & debt1 & " (1)" & cErrXop & " in section 10.4 " & CStr(Odr(s + 1).Yr(j).Terg) & " in table " & CStr(vXtbl(s + 1).Yr(j).inst.Odc.Terg))
                    End If
                    If Math.Abs(Odr(s + 1).Yr(j).Comm - vXtbl(s + 1).Yr(j).inst.Odc.Comm) > 0.005 Then
                        errad(debt2 & "2" & debt & debt1 & " (1)" & cErrXop & " in section 10.4  " & CStr(Odr(s + 1).Yr(j).Comm) & " in table inst " & CStr(vXtbl(s + 1).Yr(j).inst.Odc.Comm))
                    End If
                    If Math.Abs(Odr(s + 1).Yr(j).Subs - vXtbl(s + 1).Yr(j).inst.Odc.Subs) > 0.005 Then
                        errad(debt2 & "3" & debt & debt1 & " (1)" & cErrXop & " in section 10.4  " & CStr(Odr(s + 1).Yr(j).Subs) & " in table inst " & CStr(vXtbl(s + 1).Yr(j).inst.Odc.Subs))
                    End If
                    If Math.Abs(Odr(s + 1).Yr(j).Logs - vXtbl(s + 1).Yr(j).inst.Odc.Logs) > 0.005 Then
                        errad(debt2 & "4" & debt & debt1 & " (1)" & cErrXop & " in section 10.4  " & CStr(Odr(s + 1).Yr(j).Logs) & " in table inst " & CStr(vXtbl(s + 1).Yr(j).inst.Odc.Logs))
                    End If
                    If Math.Abs(Odr(s + 1).Yr(j).Other - vXtbl(s + 1).Yr(j).inst.Odc.Other) > 0.005 Then
                        errad(debt2 & "5" & debt & debt1 & " (1)" & cErrXop & " in section 10.4  " & CStr(Odr(s + 1).Yr(j).Other) & " in table inst " & CStr(vXtbl(s + 1).Yr(j).inst.Odc.Other))
                    End If

                    If Math.Abs(Odk(s + 1).Yr(j).Terg - vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Terg) > 0.005 Then
                        errad("Data incosistency between " & debt2 & "1" & debt & debt1 & " (2) value=" & CStr(vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Terg) & " and table 10.4 value=" & CStr(Odk(s + 1).Yr(j).Terg))
                    End If
                    If Math.Abs(Odk(s + 1).Yr(j).Comm - vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Comm) > 0.005 Then
                        errad("Data incosistency between " & debt2 & "2" & debt & debt1 & " (2) value=" & CStr(vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Comm) & " and table 10.4 value=" & CStr(Odk(s + 1).Yr(j).Comm))
                    End If
                    If Math.Abs(Odk(s + 1).Yr(j).Subs - vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Subs) > 0.005 Then
                        errad("Data incosistency between " & debt2 & "3" & debt & debt1 & " (2) value=" & CStr(vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Subs) & " and table 10.4 value=" & CStr(Odk(s + 1).Yr(j).Subs))
                    End If
                    If Math.Abs(Odk(s + 1).Yr(j).Logs - vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Logs) > 0.005 Then
                        errad("Data incosistency between " & debt2 & "4" & debt & debt1 & " (2) value=" & CStr(vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Logs) & " and table 10.4 value=" & CStr(Odk(s + 1).Yr(j).Logs))
                    End If
                    If Math.Abs(Odk(s + 1).Yr(j).Other - vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Other) > 0.005 Then
                        errad("Data incosistency between " & debt2 & "5" & debt & debt1 & " (2) value=" & CStr(vXtbl(s + 1).Yr(j).DRAVANOR.Odc.Other) & " and table 10.4 value=" & CStr(Odk(s + 1).Yr(j).Other))
                    End If
                Next
            Next
        End If
        If errs.Count = ErrCnt Then Return -1
        Return 0
    End Function
End Module
