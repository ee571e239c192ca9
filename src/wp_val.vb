' Validates a proposal document open in Word by moving the Word selection through its sections and
' tables. It checks that the required headings exist, that tables have the expected shape, and
' that cell values, row totals and column totals agree within 0.005. Each chk_ function finds a
' heading with msw_find, moves into the table that follows, assigns the shared Table, reads cells
' through the msw_ helpers, marks bad cells with msw_markc, and reports through errad, infad and
' the exc_ helpers. chk_sec has to run first because it sets vInst, vDur, vQuarters, vYears and
' sometimes ptype, which the later checks use for column counts, loop bounds and yearly limits.
' Every check returns -1 on success and 0 on failure.
Imports Microsoft.Office.Interop

Friend Module wp_val

  ''' <summary>
  ''' prjno is the project number that em_hdr expects in each procurement and ODC table header,
  ''' right after the cEmh key and followed by a blank. It has to be set before those tables are
  ''' checked.
  ''' </summary>
  Public prjno As String, wfile As String

  ''' <summary>
  ''' Checks the front sections in document order and derives the shared values the later checks
  ''' depend on: ip(0) and vInst from the performer tables, vDur, vQuarters and vYears from the
  ''' duration line, and ptype when the user confirms a short grant. Returns -1 only when every
  ''' section was found and parsed. Missing part headings and runtime errors end at not_found, which
  ''' logs cErrSecs and returns 0.
  ''' </summary>
  Function chk_sec() As Short
    ' Проверка существования разделов
    Dim sc As Object, msg_title As Object

    ' Any runtime error, such as reading Tables(1) while the selection is not inside a table,
    ' jumps to not_found and the function returns 0.
    On Error GoTo not_found
    Dim new_inst As Object
    ' Inside the main branch, chk_sec serves as an error flag, where -1 means at least one problem
    ' was logged. It is turned into the real return value at the end, so every missing section is
    ' reported instead of stopping at the first one.
    chk_sec = 0
    '** Title
    If Not msw_find(-1, cPart1) Then
      ' Only the part heading is searched with -1 as the first argument, and all section lookups
      ' after it pass 0. When the part heading is missing, none of the section checks run and
      ' control falls through to not_found, so both cErrPt and cErrSecs are logged.
      chk_sec = -1
      errad(cErrPt & msw_unesc(cPart1))
    Else
      If Not msw_find(0, cTitle) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cTitle))
      End If
      '** Сметы
      If Not msw_find(0, cPM) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cPM))
      End If
      If Not msw_find(0, cInsts) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cInsts))
      End If
      If Not msw_find(0, cInstLead) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cInstLead))
      End If
      ' The lead performer table is expected on the line after the cInstLead heading. The cursor
      ' steps down one line before the selection is widened to that table.
      Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)
      Dim un As String, vx As String
      With Application.Selection
        ' The selection grows to the whole table, so Tables(1) below is the table under the cursor.
        .Expand(wdTable)
      End With
      Table = Application.Selection.Tables(1)

      ' Row 1, column 2 of the lead table becomes the first performer entry, ip(0).
      vx = msw_txtc(1, 2)
      '*** Проверяем наличие ИТР
      ReDim ip(20)
      ' ip is re-created with 21 empty slots on every call, so entries from an earlier validation
      ' run do not survive.
      ip(0) = vx
      '** Проверяем и считаем остальных исполнителей
      If Not msw_find(0, cInstOth) Then
        ' Without the cInstOth heading there are no further performers and the count stays at the
        ' lead alone.
        vInst = 0
      Else
        Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)
        ' new_inst starts at -1, so with vInst at 0 or above the loop body runs at least once.
        ' Each pass records vInst and calls get_ip, and the loop continues only while get_ip
        ' raised vInst. Example: with vInst 0, the first call raises it to 1 and the second leaves
        ' it at 1, so the loop stops after two calls with vInst = 1.
        new_inst = -1
        Do While new_inst < vInst
          new_inst = vInst
          ' A failing get_ip logs an error for the cInstOth section and ends the scan.
          If Not get_ip() Then
            chk_sec = -1
            errad(cErrSc & msw_unesc(cInstOth))
            Exit Do
          End If
        Loop
      End If
      With Application.Selection
        ' The expanded table selection is reduced to an insertion point before the next lookup.
        .Collapse(wdCollapseStart)
      End With
      '** Проверяем другие исполнители
      If Not msw_find(0, cCps) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cCps))
      End If
      ' The cPtns section is optional; get_pc has to succeed only when its heading is found.
      If msw_find(0, cPtns) Then
        If Not get_pc() Then
          chk_sec = -1
          errad(cErrSc & msw_unesc(cPtns))
        End If
      End If
      With Application.Selection
        .Collapse(wdCollapseStart)
      End With
      '** Duration: 33 months
      If Not msw_find(0, cDur) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cDur))
      Else
        ' The text at the found position must equal the unescaped cDur heading. A mismatch is
        ' shown in a message box and written to the error list as four lines, but it does not set
        ' chk_sec, so it alone does not make the check fail.
        vx = msw_txt()
        un = msw_unesc(cDur)
        If un <> vx Then
          MsgBox(cErrPch & vbLf & vx & vbLf & cErrPcx & vbLf & un, MsgBoxStyle.Exclamation, msg_title)
          errad(cErrPch)
          errad(vx)
          errad(cErrPcx)
          errad(un)
        Else
          ' Blank lines after the heading are skipped. If the cursor reaches a table before any
          ' text appears, the duration is reported missing and the parse jumps straight to the
          ' quarter-list check.
          Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)
          vx = msw_txt()
          Do While vx = ""
            Application.Selection.GoToNext(Word.WdGoToItem.wdGoToLine)
            If Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
              chk_sec = -1
              errad(cErrDnf)
              GoTo check_loq
            End If
            vx = msw_txt()
          Loop
          ' The number must be one or two characters followed by a space, so the first space has
          ' to sit at position 2 or 3. Example: '33 months' has its space at 3 and yields '33'.
          ' '120 months' has it at 4 and is rejected. A leading space leaves an empty string that
          ' fails IsNumeric.
          new_inst = InStr(vx, " ")
          If new_inst = 0 Or new_inst > 3 Then
            chk_sec = -1
            errad(cErrDur & vx)
          Else
            vx = Left(vx, new_inst - 1)
            If Not IsNumeric(vx) Then
              chk_sec = -1
              errad(cErrDur & vx)
            Else
              new_inst = CShort(vx)
              vDur = new_inst
              ' vQuarters is the month count divided by three and rounded up, and vYears is the
              ' quarter count divided by four and rounded up. Example: vDur 33 gives Int(35/3) =
              ' 11 quarters and Int(14/4) = 3 years. vDur 34 gives 12 quarters and still 3 years,
              ' and vDur 37 gives 13 quarters and 4 years.
              vQuarters = Int((vDur + 2) / 3)
              vYears = Int((vQuarters + 3) / 4)
              ' For durations of nine months or less, unless pgm is set, the user is asked the
              ' grant question. Yes sets ptype to '2'; No leaves ptype unchanged.
              If vDur <= 9 And Not pgm Then
                If MsgBox("Is this a Project Development Grant?", MsgBoxStyle.YesNo, "Duration<9 months") = MsgBoxResult.Yes Then
                  ptype = "2"
                End If
              End If
            End If
          End If
        End If
      End If
' The quarter-list check and the sections after it also run after a missing or bad duration line,
' reached through the jump from the blank-line scan or by normal fall-through.
check_loq:
      '** List of Quarters:
      If Not msw_find(0, cLoq) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cLoq))
      End If
      ' If the cPart2 heading is missing and the cPart2a lookup is tried and also fails, the
      ' remaining part-two sections are not checked. The function then returns 0 through
      ' not_found.
      If Not msw_find(0, cPart2) Then
        If sc = "" Then
          If Not msw_find(0, cPart2a) Then
            errad(cErrPt & msw_unesc(cPart2))
            GoTo not_found
          End If
        End If
      End If
      '** Introduction
      If Not msw_find(0, cIntro) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cIntro))
      End If
      '** Results and Impact
      If Not msw_find(0, cRes) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cRes))
      End If
      '** Scope of Work
      If Not msw_find(0, cScope) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cScope))
      End If
      '** Project Personnel Roles and Responsibilities
      If Not msw_find(0, cRole) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cRole))
      End If
      '** Project Methodology/Approaches
      If Not msw_find(0, cMeth) Then
        chk_sec = -1
        errad(cErrSec & msw_unesc(cMeth))
      End If

      ' chk_sec is -1 here only if some check above logged an error, so the value is inverted. The
      ' error path returns 0 via not_found, and a clean pass returns -1.
      If chk_sec Then GoTo not_found
      chk_sec = -1
      Exit Function
    End If

not_found:
    errad(cErrSecs)
    chk_sec = 0

  End Function

  ''' <summary>
  ''' Checks the technical schedule table under cTech. Between the header row and the final totals
  ''' row come task rows, subtask rows and person-days rows, whose quarter cells and totals must
  ''' agree. Readable column sums of the totals row go into vMd(1..vQuarters) and the grand total
  ''' into vMd(0). On any failure vMd(0) is set to -1 and the function returns 0; otherwise it
  ''' returns -1.
  ''' </summary>
  Function chk_tech() As Short
    ' проверяем techniсal schedule
    '*-----------------------------------------------------------------
    '*  ТЕХНИЧЕСКАЯ ЧАСТЬ
    '*-----------------------------------------------------------------
    Dim j As Short
    Dim nx As Short, ncols As Short, nrows As Short, mx As Short, i As Short, str_no As Short, k As Short, subt_no As Short
    ' md(0) accumulates the subtask days of the current task. m2(k) sums the days-row cells of
    ' quarter column k, and m2(0) sums their row totals. Both arrays stop at index 12, so more
    ' than 12 quarters raises an index error that the handler turns into a failure.
    Const mxq As Short = 12
    Dim md(mxq) As Double, m2(mxq) As Double

    On Error GoTo not_found
    Dim acc As Double, dur As Double
    Dim rowend As String, err As String, x As String, colend As String, et6 As String

    '*--------------------раздел Technical Schedule
    log.println("Validating tech schedule...")

    err = ""

    If Not msw_find(-1, cTech) Then
      err = cErrSec & msw_unesc(cTech)
    Else
      With Application.Selection
        ' The cursor moves to the next table after the section heading, and the check below
        ' confirms it landed inside one.
        .GoTo(wdGoToTable)
      End With
      If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
        err = cErrTbl & msw_unesc(cTech)
      Else
        With Application.Selection
          .Expand(wdTable)
        End With
        Table = Application.Selection.Tables(1)

        ncols = Table.Columns.Count
        ' The table needs a label column, one column per quarter and a total column. Example: 11
        ' quarters require 13 columns. A mismatch jumps to end_row, so only this specific message
        ' is logged.
        If ncols <> vQuarters + 2 Then
          errad(cErrClms & msw_unesc(cTech))
          GoTo end_row
        End If
        nrows = Table.Rows.Count
        ' At least a header row, one body row and the totals row are required.
        If nrows < 3 Then
          errad(cErrRows & msw_unesc(cTech))
          GoTo end_row
        End If

        For k = 1 To vQuarters
          m2(k) = 0
        Next k
        ' str_no stays -1 while every cell is fine, and each problem sets it to 0. Unreadable or
        ' misplaced cells are appended to colend, and mismatched sums to rowend, for the final
        ' report.
        str_no = -1
        colend = ""
        rowend = ""
        ' Rows 2 to nrows-1 form the body. The last row holds the column totals and is checked
        ' after the loop, and the last column holds each row total.
        nx = nrows - 1
        mx = ncols - 1

        ' subt_no is -1 until the first task row. After that it counts the subtask rows of the
        ' current task and decides whether a days row must also match the subtask sum.
        vTasks = 0
        subt_no = -1

        For i = 2 To nx
          x = msw_txtc(i, 1)

          ' Hyphens and the Chr(31) character are removed from the label before prefix matching,
          ' so labels that differ only by those characters still match.
          x = utl_replace(x, "-", "")
          x = utl_replace(x, Chr(31), "")
          k = Len(cTask)
          '------------------------------------------------------
          '*проверка наличия задач
          '------------------------------------------------------
          If Left(x, k) = cTask Then
            ' A task row starts a new task: the subtask accumulator and counter are reset, and
            ' vTasks counts task rows.
            vTasks = vTasks + 1
            md(0) = 0
            subt_no = 0
          ElseIf x = cTechDays Then

            '*проверка наличия человеко-дней (Person Days (Sum))
            If subt_no < 0 Then
              ' A days row that appears before any task row is marked bad in its label cell.
              colend = colend & msw_markc(i, 1, CLR_BAD)
              str_no = 0
            Else
              acc = 0
              For j = 2 To mx
                ' Each quarter cell must be readable, and a value of -1 is treated as unreadable.
                ' A value off the half-day grid only raises a WP_TECH_DAYSFLOAT notice and is
                ' still summed. Example: 2.5 doubles to 5 and passes, while 2.3 doubles to 4.6,
                ' which is 0.4 away from CShort's 5 and is flagged.
                dur = msw_dblc(i, j)
                If dur = -1 Then
                  colend = colend & msw_markc(i, j, CLR_BAD)
                  str_no = 0
                Else
                  If Math.Abs(CShort(dur * 2) - (dur * 2)) > 0.005 Then
                    exc_cell(WP_TECH_DAYSFLOAT, -1, "", i, j)
                  End If
                  m2(j - 1) = m2(j - 1) + dur
                  acc = acc + dur
                End If
              Next j

              '*проверяем итог по строке
              dur = msw_dblc(i, ncols)
              ' The row total must equal the sum of its quarter cells. When the task has subtask
              ' rows, it must also equal md(0), the sum of those subtasks' days. Example: quarter
              ' cells of 4 and 6 need a total of 10, and subtasks of 3 and 7 would agree with it.
              ' Only a matching total is added to m2(0).
              If dur = -1 Then
                colend = colend & msw_markc(i, ncols, CLR_BAD)
                str_no = 0
              ElseIf Math.Abs(dur - acc) > 0.005 Then
                rowend = rowend & msw_markc(i, ncols, CLR_SUM)
                str_no = 0
              ElseIf subt_no > 0 And Math.Abs(dur - md(0)) > 0.005 Then
                rowend = rowend & msw_markc(i, ncols, CLR_SUM)
                str_no = 0
              Else
                If Math.Abs(CShort(dur * 2) - (dur * 2)) > 0.005 Then
                  exc_cell(WP_TECH_DAYSFLOAT, -1, "", i, ncols)
                End If
                m2(0) = m2(0) + dur
              End If
            End If

          Else

            ' * проверка подпункта заявки
            et6 = cTechSubtask
            k = Len(et6)
            ' Any other body row must begin with cTechSubtask. Its total column must be a positive
            ' number and is added to md(0) for the next days row of the task.
            If Left(x, k) <> et6 Then
              colend = colend & msw_markc(i, 1, CLR_BAD)
              str_no = 0
            Else
              subt_no = subt_no + 1
              '*проверка наличия подпункта заявки и человеко-дней
              dur = msw_dblc(i, ncols)
              If dur <= 0 Then
                errad(cErrTec & i)
                colend = colend & msw_markc(i, ncols, CLR_BAD)
                str_no = 0
              Else
                If Math.Abs(CShort(dur * 2) - (dur * 2)) > 0.005 Then
                  exc_cell(WP_TECH_DAYSFLOAT, -1, "", i, ncols)
                End If
                md(0) = md(0) + dur
              End If
            End If

          End If
        Next i
        ' The last row must be labelled cTechTotal exactly, and hyphens are not stripped here.
        ' Each quarter cell must equal m2 for its column. The total cell must equal both the sum
        ' of this row and m2(0), the sum of all days-row totals.
        x = msw_txtc(nrows, 1)
        '*проверка наличия последней строки "Total Person Days"
        If x <> cTechTotal Then
          errad(msw_unesc(cTech) & cErrTot)
          colend = colend & msw_markc(nrows, 1, CLR_BAD)
          str_no = 0
        Else
          '*проверка ячеек последнего ряда (строки с суммами)
          acc = 0
          For j = 2 To mx
            dur = msw_dblc(nrows, j)
            If dur = -1 Then
              colend = colend & msw_markc(nrows, j, CLR_BAD)
              str_no = 0
            ElseIf Math.Abs(dur - m2(j - 1)) > 0.005 Then
              rowend = rowend & msw_markc(nrows, j, CLR_SUM)
              str_no = 0
            Else
              acc = acc + dur
              vMd(j - 1) = dur
            End If
          Next j
          dur = msw_dblc(nrows, ncols)
          If dur = -1 Then
            colend = colend & msw_markc(nrows, ncols, CLR_BAD)
            str_no = 0
          ElseIf Math.Abs(dur - acc) > 0.005 Then
            rowend = rowend & msw_markc(nrows, ncols, CLR_SUM)
            str_no = 0
          ElseIf Math.Abs(dur - m2(0)) > 0.005 Then
            rowend = rowend & msw_markc(nrows, ncols, CLR_SUM)
            str_no = 0
          Else
            vMd(0) = dur
          End If

        End If

        ' A str_no of -1 means nothing was marked; this is the only success path.
        If str_no Then  '*str_no=-1 - ok
          chk_tech = -1
          log.println("Technical schedule parsed.")
          Exit Function
        End If

        '*таблица содержит ошибки
        err = ""
        ' err was cleared just above, so not_found adds no generic message on top of the detailed
        ' table errors logged here.
        errad(cErrTbx & msw_unesc(cTech))
        If colend <> "" Then errad(cErrBad & colend)
        If rowend <> "" Then errad(cErrSum & rowend)

      End If
    End If

not_found:
    If err <> "" Then errad(err)
end_row:
    ' Every failure path, including wrong column or row counts, sets vMd(0) to -1, so that value
    ' marks a schedule that could not be parsed.
    vMd(0) = -1
    chk_tech = 0
    log.println("Technical schedule contains errors.")

  End Function

  Function chk_pers() As Short
    ' проверяем Project Personnel
    Dim nrows As Short
    Dim csub As Object = Nothing
    Dim ab As Object
    Dim pn2 As Object = Nothing

    On Error GoTo not_found

    '*-----------------------------------------------------------------
    '*  Раздел 3.2
    '*  Personnel - 4 sub categories
    '*  Commitment Profile
    '*-----------------------------------------------------------------
    Dim nc As Short, ncols As Short, ncat As Short, rowspn As Short, pers_ok As Short
    Dim ii As Short, xsub As Short, str_no As Short, nspan As Short
    Dim sum_err As String, x As String, iname As String, ssub As String, err As String, row_err As String, ee As String
    Dim et1 As Double, pd As Double, ut As Double, et2 As Double
    Dim inst As Short, uh As Short

    log.println("Validating personnel commitments...")
    err = ""
    ' pn2 is the readable section name used in every message of this check.
    pn2 = msw_unesc(cPers)
    If Not msw_find(-1, cPers) Then
      err = cErrSec & pn2
    Else
      '*Проверяем наличие paздела Person Days Indicative
      If Not msw_find(0, cPersInd) Then
        err = cErrSub & pn2
      Else
        '*Проверяем наличие Таблицы со сметами
        x = msw_next()

        ' The text read after the cPersInd heading is matched against the first performer label,
        ' and an empty result means the tables are missing.
        If x = "" Then
          err = cErrTbs & pn2
        Else
          ' pers_ok starts as success. It is cleared by any failed category table, or by a
          ' performer with no category at all when chk_part is set.
          pers_ok = -1
          For inst = 0 To vInst
            ncat = 0
            ' Per-performer arrays are indexed inst+1, so the lead uses slot 1.
            vCnt(inst + 1) = 0
            vCntw(inst + 1) = 0

            If inst = 0 Then
              iname = cLead
            Else
              iname = cInst & inst
            End If
            err = cErr & pn2 & " - " & iname
            ssub = iname & ":"
            xsub = Len(ssub)
            ' If the current text does not start with this performer's label, nothing is parsed
            ' for the performer. ncat stays 0 and inst_end treats the performer as missing.
            If Left(x, xsub) <> ssub Then
            Else
              x = msw_next()

              ' A label with nothing after it is a warning when chk_part is set and an info
              ' otherwise. inst_end then reports the missing personnel again, because ncat is
              ' still 0.
              If x = "" Then
                If chk_part Then
                  wrnad(cErrPer & iname)
                Else
                  infad(cErrPer & iname)
                End If
              Else
                ee = utl_replace(x, Chr(34), "")
                ee = utl_replace(ee, "«", "")
                ee = utl_replace(ee, "»", "")
                ee = utl_replace(ee, Chr(&HAB), "")
                ee = utl_replace(ee, Chr(&HBB), "")

                ' The heading must start with cPersCat1 at position 1, compared without regard to
                ' case. Without it only an info message is logged, and the Category II test then
                ' runs against the same x.
                If InStr(1, ee, cPersCat1, CompareMethod.Text) <> 1 Then
                  infad(cWrnCat & "I" & cWrnIn & iname)
                Else

                  '*-----------------------------------------------------------------
                  '*    Анализ количества строк в таблице
                  '*-----------------------------------------------------------------
                  ncat = ncat + 1
                  str_no = -1
                  row_err = ""
                  sum_err = ""
                  ' msw_down must return text and leave the selection inside a table; otherwise
                  ' the category is reported with WP_PERS_NOTC.
                  x = msw_down()
                  If x = "" Then
                    exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat1))
                  Else
                    If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
                      exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat1))
                    Else
                      With Application.Selection
                        .Expand(wdTable)
                      End With
                      Table = Application.Selection.Tables(1)
                      ncols = Table.Columns.Count
                      ' A wrong column count is logged through errad, but str_no stays -1. This
                      ' alone therefore neither clears pers_ok nor marks the totals as -1.
                      If ncols <> 8 Then
                        errad(cErrClms & pn2 & ", " & iname & cErrCat & "I")
                      Else
                        nrows = Table.Rows.Count
                        ' Row 1 is the header and the last row holds the totals, so people rows
                        ' run from 2 to nrows-1.
                        nc = nrows - 1
                        '*Проверяем правильность заполнения ЗАГОЛОВКА таблицы
                        ssub = msw_txtc(2, 1)
                        ' An empty first body cell, or one starting with kwd(ru, k_none), means
                        ' the table is treated as unfilled. The performer's row counts are reset
                        ' and no cells are checked.
                        If ssub = "" Then
                          exc_cell(WP_PERS_EMPTY, inst, "I", 2, 1)
                          vCnt(inst + 1) = 0
                          vCntw(inst + 1) = 0
                          GoTo cat1_end
                        End If
                        If Left(LCase(ssub), 4) = kwd(ru, k_none) Then
                          exc_cell(WP_PERS_NULL, inst, "I", 2, 1)
                          vCnt(inst + 1) = 0
                          vCntw(inst + 1) = 0
                          GoTo cat1_end
                        End If
                        ' Each body row counts as one person. Example: a 5-row table gives 3 in
                        ' both vCnt and vCntw.
                        vCnt(inst + 1) = nrows - 2
                        vCntw(inst + 1) = nrows - 2

                        ' et1 sums the person days and et2 the payments over the body rows, for
                        ' comparison with the totals row.
                        et1 = 0
                        et2 = 0

                        '*Проверяем СОДЕРЖИМОЕ ТАБЛИЦЫ:
                        'CATEGORY I
                        For ii = 2 To nc
                          '*Проверяем наличие названия строки
                          ssub = msw_txtc(ii, 1)
                          If ssub = "" Then
                            exc_cell(WP_PERS_NAME, inst, "I", ii, 1)
                            row_err = row_err & msw_markc(ii, 1, CLR_BAD)
                            str_no = 0
                          End If

                          '*Проверяем наличие дисциплины строки
                          ssub = msw_txtc(ii, 5)
                          If ssub = "" Then
                            exc_cell(WP_PERS_FUNC, inst, "I", ii, 5)
                            row_err = row_err & msw_markc(ii, 5, CLR_BAD)
                            str_no = 0
                          End If

                          '*проверяем ROLE
                          ssub = msw_txtc(ii, 4)
                          ' The role cell holds up to three comma-separated codes. Each code must
                          ' occur in wpnx with a space on both sides, so a partial code does not
                          ' match. Example: 'A, B, C' checks A, then B, then the remainder C. With
                          ' four codes, the third check sees 'C, D' and fails. uh = -1 records
                          ' that a code was already flagged, so the remainder is not flagged
                          ' twice.
                          If ssub = "" Then
                            exc_cell(WP_PERS_NOWPN, inst, "I", ii, 4)
                            row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                            str_no = 0
                          Else
                            uh = InStr(ssub, ",")
                            If uh > 0 Then
                              ab = utl_trimx(Left(ssub, uh - 1))
                              ssub = utl_trimx(Mid(ssub, uh + 1))

                              If InStr(wpnx, " " & ab & " ") = 0 Then
                                exc_cell(WP_PERS_WPN, inst, "I", ii, 4)
                                row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                                str_no = 0
                                uh = -1
                              Else
                                uh = InStr(ssub, ",")
                                If uh > 0 Then
                                  ab = utl_trimx(Left(ssub, uh - 1))
                                  ssub = utl_trimx(Mid(ssub, uh + 1))

                                  If InStr(wpnx, " " & ab & " ") = 0 Then
                                    exc_cell(WP_PERS_WPN, inst, "I", ii, 4)
                                    row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                                    str_no = 0
                                    uh = -1
                                  End If
                                End If
                              End If
                            End If

                            If uh >= 0 Then
                              If InStr(wpnx, " " & ssub & " ") = 0 Then
                                exc_cell(WP_PERS_WPN, inst, "I", ii, 4)
                                row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                                str_no = 0
                              End If
                            End If
                          End If

                          '*проверяем  Man-days per year
                          ut = msw_dblc(ii, 6)
                          If ut = -1 Then
                            row_err = row_err & msw_markc(ii, 6, CLR_BAD)
                            str_no = 0
                          Else
                            If chk_part Then
                              If Math.Abs(CShort(ut) - ut) > 0.005 Then
                                exc_cell(WP_PERS_BADRATE, inst, "I", ii, 6)
                              End If
                              If (ut + 0.005) < 10 Then
                                exc_cell(WP_PERS_RATELO, inst, "I", ii, 6)
                              End If
                              If ptype <> "4" And (ut > 35.005) Then
                                exc_cell(WP_PERS_RATEHI, inst, "I", ii, 6)
                              End If
                            End If
                          End If

                          '*person days
                          pd = msw_dblc(ii, 7)
                          If pd = -1 Then
                            row_err = row_err & msw_markc(ii, 7, CLR_BAD)
                            str_no = 0
                          Else
                            If Math.Abs(CShort(pd * 2) - (pd * 2)) > 0.005 Then
                              exc_cell(WP_PERS_DAYSFLOAT, inst, "I", ii, 7)
                            End If
                            ' Person days are scaled to a 12-month year using vDur and must not
                            ' exceed 250. Example: 600 days over vDur 24 gives 600/24*12 = 300,
                            ' which is flagged. This also only raises a notice.
                            If (pd / vDur * 12) > 250.005 Then
                              exc_cell(WP_PERS_DAYSHI, inst, "I", ii, 7)
                            End If
                            et1 = et1 + pd
                          End If

                          ' When both the rate and the days were readable, the payment cell must
                          ' equal rate times person days within 0.005. Example: a rate of 20 with
                          ' 15 days needs a payment of 300.
                          csub = msw_dblc(ii, 8)
                          If csub = -1 Then
                            row_err = row_err & msw_markc(ii, 8, CLR_BAD)
                            str_no = 0
                          Else
                            et2 = et2 + csub
                            If ut <> -1 And pd <> -1 Then
                              If Math.Abs(ut * pd - csub) > 0.005 Then
                                sum_err = sum_err & msw_markc(ii, 8, CLR_SUM)
                                str_no = 0
                              End If
                            End If
                          End If
                        Next ii   '*проверка по строкам Category I
                        '*проверяем Totals по Category I
                        pd = msw_dblc(nrows, 2)
                        ' On the totals row, column 2 must equal the summed person days and column
                        ' 3 the summed payments. Only matching values are stored in vPers and
                        ' vGrants.
                        If pd = -1 Then
                          row_err = row_err & msw_markc(nrows, 2, CLR_BAD)
                          str_no = 0
                        ElseIf Math.Abs(pd - et1) > 0.005 Then
                          sum_err = sum_err & msw_markc(nrows, 2, CLR_SUM)
                          str_no = 0
                        Else
                          vPers(inst + 1).Cat1 = pd
                        End If

                        csub = msw_dblc(nrows, 3)
                        If csub = -1 Then    '*по столбцу "Total Payments"
                          row_err = row_err & msw_markc(nrows, 3, CLR_BAD)
                          str_no = 0
                        ElseIf Math.Abs(csub - et2) > 0.005 Then
                          sum_err = sum_err & msw_markc(nrows, 3, CLR_SUM)
                          str_no = 0
                        Else
                          vGrants(inst + 1).Cat1 = csub
                        End If

                        ' A clean table skips the failure block below.
                        If str_no Then GoTo cat1_end

                      End If
                    End If
                  End If

                  ' A failed table marks its category and the performer's Total as -1, so inst_end
                  ' will not add up totals for this performer. The marked cells are then listed.
                  If Not str_no Then
                    pers_ok = 0
                    vPers(inst + 1).Cat1 = -1
                    vPers(inst + 1).Total = -1
                    errad(cErrTbx & pn2 & ", " & iname & cErrCat & "I")
                    If row_err <> "" Then errad(cErrBad & row_err)
                    If sum_err <> "" Then errad(cErrSum & sum_err)
                  End If
' When msw_tbl is true, the selection moves to the first cell of the last row, so msw_next returns
' the text after the table for the next category test. An empty result jumps to get_out, which
' also skips the inst_end totals for this performer.
cat1_end:
                  If msw_tbl Then
                    Table.Cell(nrows, 1).Select()
                    x = msw_next()
                  End If
                  If x = "" Then GoTo get_out
                End If

                ' Unlike Category I, the Category II heading is tested on x as read, without
                ' removing quote characters.
                If InStr(1, x, cPersCat2, CompareMethod.Text) <> 1 Then
                  infad(cWrnCat & "II" & cWrnIn & iname)
                Else
                  ncat = ncat + 1
                  str_no = -1
                  row_err = ""
                  sum_err = ""
                  x = msw_down()
                  If x = "" Then
                    exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat2))
                  Else
                    If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
                      exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat2))
                    Else
                      With Application.Selection
                        .Expand(wdTable)
                      End With
                      Table = Application.Selection.Tables(1)
                      ncols = Table.Columns.Count
                      ' Category II has 7 columns: name in 1, discipline in 4, rate in 5, person
                      ' days in 6 and payment in 7. Its rate checks run whether or not chk_part is
                      ' set.
                      If ncols <> 7 Then
                        errad(cErrClms & pn2 & ", " & iname & cErrCat & "II")
                      Else
                        nrows = Table.Rows.Count
                        nc = nrows - 1
                        '*Проверяем правильность заполнения ЗАГОЛОВКА таблицы
                        ssub = msw_txtc(2, 1)
                        ' Unlike Category I, an empty or none-marked Category II table leaves vCnt
                        ' as it was.
                        If ssub = "" Then
                          exc_cell(WP_PERS_EMPTY, inst, "II", 2, 1)
                          GoTo cat2_end
                        End If
                        If Left(LCase(ssub), 4) = kwd(ru, k_none) Then
                          exc_cell(WP_PERS_NULL, inst, "II", 2, 1)
                          GoTo cat2_end
                        End If
                        vCnt(inst + 1) = vCnt(inst + 1) + (nrows - 2)

                        et1 = 0
                        et2 = 0

                        'CATEGORY II
                        For ii = 2 To nc
                          '*Проверяем наличие названия строки
                          ssub = msw_txtc(ii, 1)
                          If ssub = "" Then
                            exc_cell(WP_PERS_NAME, inst, "II", ii, 1)
                            row_err = row_err & msw_markc(ii, 1, CLR_BAD)
                            str_no = 0
                          End If

                          '*Проверяем наличие дисциплины строки
                          ssub = msw_txtc(ii, 4)
                          If ssub = "" Then
                            exc_cell(WP_PERS_FUNC, inst, "II", ii, 4)
                            row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                            str_no = 0
                          End If

                          '*проверяем  Man-days per year
                          ut = msw_dblc(ii, 5)
                          If ut = -1 Then
                            row_err = row_err & msw_markc(ii, 5, CLR_BAD)
                            str_no = 0
                          Else
                            If Math.Abs(CShort(ut) - ut) > 0.005 Then
                              exc_cell(WP_PERS_BADRATE, inst, "II", ii, 5)
                            End If
                            If (ut + 0.005) < 10 Then
                              exc_cell(WP_PERS_RATELO, inst, "II", ii, 5)
                            End If
                            If ptype <> "4" And (ut > 35.005) Then
                              exc_cell(WP_PERS_RATEHI, inst, "II", ii, 5)
                            End If
                          End If

                          '*person days
                          pd = msw_dblc(ii, 6)
                          If pd = -1 Then
                            row_err = row_err & msw_markc(ii, 6, CLR_BAD)
                            str_no = 0
                          Else
                            If Math.Abs(CShort(pd * 2) - (pd * 2)) > 0.005 Then
                              exc_cell(WP_PERS_DAYSFLOAT, inst, "I", ii, 6)
                            End If
                            If (pd / vDur * 12) > 250.005 Then
                              exc_cell(WP_PERS_DAYSHI, inst, "II", ii, 6)
                            End If
                            et1 = et1 + pd
                          End If

                          csub = msw_dblc(ii, 7)
                          If csub = -1 Then
                            row_err = row_err & msw_markc(ii, 7, CLR_BAD)
                            str_no = 0
                          Else
                            et2 = et2 + csub
                            If ut <> -1 And pd <> -1 Then
                              If Math.Abs(ut * pd - csub) > 0.005 Then
                                sum_err = sum_err & msw_markc(ii, 7, CLR_SUM)
                                str_no = 0
                              End If
                            End If
                          End If
                        Next ii   '*проверка по строкам Category II

                        '*проверяем Totals по Category II
                        pd = msw_dblc(nrows, 2)
                        If pd = -1 Then
                          row_err = row_err & msw_markc(nrows, 2, CLR_BAD)
                          str_no = 0
                        ElseIf Math.Abs(pd - et1) > 0.005 Then
                          sum_err = sum_err & msw_markc(nrows, 2, CLR_SUM)
                          str_no = 0
                        Else
                          vPers(inst + 1).Cat2 = pd
                        End If

                        csub = msw_dblc(nrows, 3)
                        If csub = -1 Then    '*по столбцу "Total Payments"
                          row_err = row_err & msw_markc(nrows, 3, CLR_BAD)
                          str_no = 0
                        ElseIf Math.Abs(csub - et2) > 0.005 Then
                          sum_err = sum_err & msw_markc(nrows, 3, CLR_SUM)
                          str_no = 0
                        Else
                          vGrants(inst + 1).Cat2 = csub
                        End If

                        If str_no Then GoTo cat2_end

                      End If
                    End If
                  End If

                  If Not str_no Then
                    pers_ok = 0
                    vPers(inst + 1).Cat2 = -1
                    vPers(inst + 1).Total = -1
                    errad(cErrTbx & pn2 & ", " & iname & cErrCat & "II")
                    If row_err <> "" Then errad(cErrBad & row_err)
                    If sum_err <> "" Then errad(cErrSum & sum_err)
                  End If
cat2_end:
                  If msw_tbl Then
                    Table.Cell(nrows, 1).Select()
                    x = msw_next()
                  End If
                  If x = "" Then GoTo get_out
                End If

                ' Category III accepts either cPersCat3 or cPersCat3x. If neither matches, the
                ' same x is tried as a Category IV heading.
                If InStr(1, x, cPersCat3, CompareMethod.Text) <> 1 Then
                  If InStr(1, x, cPersCat3x, CompareMethod.Text) <> 1 Then
                    infad(cWrnCat & "III" & cWrnIn & iname)
                    GoTo CategoryIV
                  End If
                End If
                ncat = ncat + 1
                str_no = -1
                row_err = ""
                sum_err = ""
                x = msw_down()
                If x = "" Then
                  exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat3))
                Else
                  If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
                    exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat3))
                  Else
                    With Application.Selection
                      .Expand(wdTable)
                    End With
                    Table = Application.Selection.Tables(1)
                    ncols = Table.Columns.Count
                    ' Category III has 6 columns: name in 1, position in 3, rate in 4, person days
                    ' in 5 and payment in 6.
                    If ncols <> 6 Then
                      errad(cErrClms & pn2 & ", " & iname & cErrCat & "III")
                    Else
                      nrows = Table.Rows.Count
                      nc = nrows - 1
                      '*Проверяем правильность заполнения ЗАГОЛОВКА таблицы
                      ssub = msw_txtc(2, 1)
                      If ssub = "" Then
                        exc_cell(WP_PERS_EMPTY, inst, "III", 2, 1)
                        GoTo cat3_end
                      End If
                      If Left(LCase(ssub), 4) = kwd(ru, k_none) Then
                        exc_cell(WP_PERS_NULL, inst, "III", 2, 1)
                        GoTo cat3_end
                      End If
                      vCnt(inst + 1) = vCnt(inst + 1) + (nrows - 2)

                      et1 = 0
                      et2 = 0

                      'CATEGORY III
                      For ii = 2 To nc
                        '*Проверяем наличие названия строки
                        ssub = msw_txtc(ii, 1)
                        If ssub = "" Then
                          exc_cell(WP_PERS_NAME, inst, "III", ii, 1)
                          row_err = row_err & msw_markc(ii, 1, CLR_BAD)
                          str_no = 0
                        End If

                        '*Проверяем наличие должности строки
                        ssub = msw_txtc(ii, 3)
                        If ssub = "" Then
                          exc_cell(WP_PERS_FUNC, inst, "III", ii, 3)
                          row_err = row_err & msw_markc(ii, 3, CLR_BAD)
                          str_no = 0
                        End If

                        '*проверяем  Man-days per year
                        ut = msw_dblc(ii, 4)
                        If ut = -1 Then
                          row_err = row_err & msw_markc(ii, 4, CLR_BAD)
                          str_no = 0
                        Else
                          If Math.Abs(CShort(ut) - ut) > 0.005 Then
                            exc_cell(WP_PERS_BADRATE, inst, "III", ii, 4)
                          End If
                          If (ut + 0.005) < 10 Then
                            exc_cell(WP_PERS_RATELO, inst, "III", ii, 4)
                          End If
                          If ptype <> "4" And (ut > 35.005) Then
                            exc_cell(WP_PERS_RATEHI, inst, "III", ii, 4)
                          End If
                        End If

                        '*person days
                        pd = msw_dblc(ii, 5)
                        If pd = -1 Then
                          row_err = row_err & msw_markc(ii, 5, CLR_BAD)
                          str_no = 0
                        Else
                          If Math.Abs(CShort(pd * 2) - (pd * 2)) > 0.005 Then
                            exc_cell(WP_PERS_DAYSFLOAT, inst, "I", ii, 5)
                          End If
                          If (pd / vDur * 12) > 250.005 Then
                            exc_cell(WP_PERS_DAYSHI, inst, "III", ii, 5)
                          End If
                          et1 = et1 + pd
                        End If

                        csub = msw_dblc(ii, 6)
                        If csub = -1 Then
                          row_err = row_err & msw_markc(ii, 6, CLR_BAD)
                          str_no = 0
                        Else
                          et2 = et2 + csub
                          If ut <> -1 And pd <> -1 Then
                            If Math.Abs(ut * pd - csub) > 0.005 Then
                              sum_err = sum_err & msw_markc(ii, 6, CLR_SUM)
                              str_no = 0
                            End If
                          End If
                        End If
                      Next ii   '*проверка по строкам Category III

                      '*проверяем Totals по Category III
                      pd = msw_dblc(nrows, 2)
                      If pd = -1 Then
                        row_err = row_err & msw_markc(nrows, 2, CLR_BAD)
                        str_no = 0
                      ElseIf Math.Abs(pd - et1) > 0.005 Then
                        sum_err = sum_err & msw_markc(nrows, 2, CLR_SUM)
                        str_no = 0
                      Else
                        vPers(inst + 1).Cat3 = pd
                      End If

                      csub = msw_dblc(nrows, 3)
                      If csub = -1 Then    '*по столбцу "Total Payments"
                        row_err = row_err & msw_markc(nrows, 3, CLR_BAD)
                        str_no = 0
                      ElseIf Math.Abs(csub - et2) > 0.005 Then
                        sum_err = sum_err & msw_markc(nrows, 3, CLR_SUM)
                        str_no = 0
                      Else
                        vGrants(inst + 1).Cat3 = csub
                      End If

                      If str_no Then GoTo cat3_end

                    End If
                  End If
                End If

                If Not str_no Then
                  pers_ok = 0
                  vPers(inst + 1).Cat3 = -1
                  vPers(inst + 1).Total = -1
                  errad(cErrTbx & pn2 & ", " & iname & cErrCat & "III")
                  If row_err <> "" Then errad(cErrBad & row_err)
                  If sum_err <> "" Then errad(cErrSum & sum_err)
                End If
cat3_end:
                If msw_tbl Then
                  Table.Cell(nrows, 1).Select()
                  x = msw_next()
                End If
                If x = "" Then GoTo get_out

CategoryIV:
                ' Category IV accepts cPersCat4 or cPersCat4x. If neither matches, the performer
                ' goes straight to inst_end.
                If InStr(1, x, cPersCat4, CompareMethod.Text) <> 1 Then
                  If InStr(1, x, cPersCat4x, CompareMethod.Text) <> 1 Then
                    infad(cWrnCat & "IV" & cWrnIn & iname)
                    GoTo inst_end
                  End If
                End If
                ncat = ncat + 1
                str_no = -1
                row_err = ""
                sum_err = ""
                x = msw_down()
                If x = "" Then
                  exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat4))
                Else
                  If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
                    exc_inst(WP_PERS_NOTC, inst, utl_trimx(cPersCat4))
                  Else
                    With Application.Selection
                      .Expand(wdTable)
                    End With
                    Table = Application.Selection.Tables(1)
                    ncols = Table.Columns.Count
                    ' Category IV has 4 or 5 columns. Subtracting 4 leaves an offset of 0 or 1,
                    ' which moves the rate, days and payment columns to 2, 3, 4 or to 3, 4, 5. The
                    ' same offset is used as the column of the label cell.
                    If ncols <> 4 And ncols <> 5 Then
                      errad(cErrClms & pn2 & ", " & iname & cErrCat & "IV")
                    Else
                      nrows = Table.Rows.Count
                      nc = nrows - 1
                      '*Проверяем правильность заполнения ЗАГОЛОВКА таблицы
                      ncols = ncols - 4

                      ssub = msw_txtc(2, ncols)
                      If ssub = "" Then
                        exc_cell(WP_PERS_EMPTY, inst, "IV", 2, ncols)
                        GoTo cat4_end
                      End If
                      If Left(LCase(ssub), 4) = kwd(ru, k_none) Then
                        exc_cell(WP_PERS_NULL, inst, "IV", 2, ncols)
                        GoTo cat4_end
                      End If

                      et1 = 0
                      et2 = 0
                      nspan = 0

                      'CATEGORY IV
                      For ii = 2 To nc
                        '*Проверяем наличие названия строки
                        ssub = msw_txtc(ii, ncols)
                        If ssub = "" Then
                          exc_cell(WP_PERS_FUNC, inst, "IV", ii, ncols)
                          row_err = row_err & msw_markc(ii, ncols, CLR_BAD)
                          str_no = 0
                        End If

                        '*rowspan
                        If ncols > 0 Then
                          ' With the fifth column present, column 1 holds how many people the row
                          ' stands for, and 0 counts as 1. Without it each row counts as one.
                          ' nspan, the sum of these counts, is added to vCnt after the loop.
                          rowspn = msw_intc(ii, 1)
                          If rowspn = -1 Then
                            row_err = row_err & msw_markc(ii, 1, CLR_BAD)
                            str_no = 0
                          ElseIf rowspn = 0 Then
                            rowspn = 1
                          End If
                        Else
                          rowspn = 1
                        End If
                        nspan = nspan + rowspn

                        '*проверяем  Man-days per year
                        ut = msw_dblc(ii, 2 + ncols)
                        If ut = -1 Then
                          row_err = row_err & msw_markc(ii, 2 + ncols, CLR_BAD)
                          str_no = 0
                        Else
                          If Math.Abs(CShort(ut) - ut) > 0.005 Then
                            exc_cell(WP_PERS_BADRATE, inst, "IV", ii, 2 + ncols)
                          End If
                          If (ut + 0.005) < 10 Then
                            exc_cell(WP_PERS_RATELO, inst, "IV", ii, 2 + ncols)
                          End If
                          If ptype <> "4" And (ut > 35.005) Then
                            exc_cell(WP_PERS_RATEHI, inst, "IV", ii, 2 + ncols)
                          End If
                        End If

                        '*person days
                        pd = msw_dblc(ii, 3 + ncols)
                        If pd = -1 Then
                          row_err = row_err & msw_markc(ii, 3 + ncols, CLR_BAD)
                          str_no = 0
                        Else
                          If Math.Abs(CShort(pd * 2) - (pd * 2)) > 0.005 Then
                            exc_cell(WP_PERS_DAYSFLOAT, inst, "I", ii, 3 + ncols)
                          End If
                          ' The yearly limit is checked per person of the row. Example: 1800 days
                          ' on a row of 3 over vDur 24 gives 1800/3/24*12 = 300, which is flagged.
                          If (pd / rowspn / vDur * 12) > 250.005 Then
                            exc_cell(WP_PERS_DAYSHI, inst, "IV", ii, 3 + ncols)
                          End If
                          et1 = et1 + pd
                        End If

                        csub = msw_dblc(ii, 4 + ncols)
                        If csub = -1 Then
                          row_err = row_err & msw_markc(ii, 4 + ncols, CLR_BAD)
                          str_no = 0
                        Else
                          et2 = et2 + csub
                          If ut <> -1 And pd <> -1 Then
                            If Math.Abs(ut * pd - csub) > 0.005 Then
                              sum_err = sum_err & msw_markc(ii, 4 + ncols, CLR_SUM)
                              str_no = 0
                            End If
                          End If
                        End If
                      Next ii   '*проверка по строкам Category IV
                      ' Category IV adds the summed row counts rather than the number of rows.
                      vCnt(inst + 1) = vCnt(inst + 1) + nspan

                      '*проверяем Totals по Category IV
                      pd = msw_dblc(nrows, 2)
                      If pd = -1 Then
                        row_err = row_err & msw_markc(nrows, 2, CLR_BAD)
                        str_no = 0
                      ElseIf Math.Abs(pd - et1) > 0.005 Then
                        sum_err = sum_err & msw_markc(nrows, 2, CLR_SUM)
                        str_no = 0
                      Else
                        vPers(inst + 1).Cat4 = pd
                      End If

                      csub = msw_dblc(nrows, 3)
                      If csub = -1 Then    '*по столбцу "Total Payments"
                        row_err = row_err & msw_markc(nrows, 3, CLR_BAD)
                        str_no = 0
                      ElseIf Math.Abs(csub - et2) > 0.005 Then
                        sum_err = sum_err & msw_markc(nrows, 3, CLR_SUM)
                        str_no = 0
                      Else
                        vGrants(inst + 1).Cat4 = csub
                      End If

                      If str_no Then GoTo cat4_end

                    End If
                  End If
                End If

                If Not str_no Then
                  pers_ok = 0
                  vPers(inst + 1).Cat4 = -1
                  vPers(inst + 1).Total = -1
                  errad(cErrTbx & pn2 & ", " & iname & cErrCat & "IV")
                  If row_err <> "" Then errad(cErrBad & row_err)
                  If sum_err <> "" Then errad(cErrSum & sum_err)
                End If
cat4_end:
                ' The next text is fetched only when more performers follow; it is then tested as
                ' the next performer's label.
                If inst <> vInst Then
                  x = msw_next()
                End If
              End If
            End If
inst_end:
            ' A performer with no category heading found gets a Total of -1. With chk_part set
            ' this is an error that fails the check; otherwise it is only an info.
            If ncat = 0 Then
              vPers(inst + 1).Total = -1
              If chk_part Then
                errad(cErrPer & iname)
                pers_ok = 0
              Else
                infad(cErrPer & iname)
              End If
            Else
              ' Totals are summed only when no category failed. Categories that were absent from
              ' the document contribute whatever value their Cat field already holds, because this
              ' function does not reset those fields.
              If vPers(inst + 1).Total <> -1 Then
                vPers(inst + 1).Total = vPers(inst + 1).Cat1 + vPers(inst + 1).Cat2 + vPers(inst + 1).Cat3 + vPers(inst + 1).Cat4
                vGrants(inst + 1).Total = vGrants(inst + 1).Cat1 + vGrants(inst + 1).Cat2 + vGrants(inst + 1).Cat3 + vGrants(inst + 1).Cat4
              End If
            End If
get_out:
            ' Collapsing drops the expanded table selection before the next performer is handled.
            Application.Selection.Collapse()
          Next inst

          vPar = 0
          vParW = 0
          For inst = 0 To vInst
            vParW = vParW + vCntw(inst + 1)
            vPar = vPar + vCnt(inst + 1)
          Next inst

          ' err still holds the last performer's generic message and is cleared, so not_found does
          ' not log it on top of the detailed errors.
          err = ""
          If pers_ok Then
            chk_pers = -1
            log.println("Personnel commitments parsed.")
            Exit Function
          End If
        End If
      End If
    End If

not_found:
    If err <> "" Then errad(err)
    chk_pers = 0
    log.println("Personnel commitments contain errors.")

  End Function


  ''' <summary>
  ''' Checks the budget tables of section cExp: one consolidated table (inst -1) and, when there are
  ''' further performers, one table per performer including the lead. Each table must have
  ''' 2*vYears+7 columns and exactly 28 rows. get_prof is called for each year slot and the totals
  ''' in vXtbl, and chk_fins runs the remaining checks. A failed table leaves vXtot(inst+1).Total at
  ''' -1, and any such marker makes the function return 0.
  ''' </summary>
  Function chk_fin() As Short
    '   проверяем Budget
    On Error GoTo not_found

    '*-----------------------------------------------------------------
    '*  Раздел 4 и 5
    '*-----------------------------------------------------------------
    Dim y As Object
    Dim nrows As Short, ncols As Short, tt As Short, inst As Short
    Dim cat As Short    '*Категория расходов, по которой проводится структурирование расходов
    Dim ii As Short, row_no As Short
    Dim sub_sum As String, err As String, j_sec As String, x As String, mtext As String

    log.println("Validating section: 9. Financial Information")

    '*Проверяем наличие paздела Budget Justification
    err = ""
    y = msw_unesc(cExp)

    If Not msw_find(-1, cExp) Then
      err = cErrSec & y
    Else
      '*Проверяем наличие таблиц выполнения бюджета
      If vInst = 0 Then
        ' With no further performers only the consolidated table is checked, and slot 1 is filled
        ' from slot 0 after the loop.
        tt = -1
      Else
        tt = vInst
      End If

      For inst = -1 To tt

        row_no = -1
        x = ""
        sub_sum = ""

        ' err names the table being checked. It is logged only if a runtime error reaches
        ' not_found in the middle of the loop, and it then shows which table caused the error.
        If inst = -1 Then
          err = cRec
        ElseIf inst = 0 Then
          err = cLead
        Else
          err = cInst & inst
        End If
        err = cErr & y & " - " & err

        ' The table key gets a suffix holding the 1-based performer number. Example: inst -1 uses
        ' cExpTbl alone, inst 0 uses cExpTbl & '-1', and inst 2 uses cExpTbl & '-3'.
        If inst = -1 Then
          j_sec = ""
        Else
          j_sec = "-" & (inst + 1)
        End If

        ' Each table needs both its key paragraph and its heading text. Either one missing is
        ' logged, and the table is marked failed below.
        If Not msw_find(0, cExpTbl & j_sec) Then
          errad(cErrTbn & cExpTbl & j_sec)
        Else

          If inst = -1 Then
            mtext = cExpAll
          ElseIf inst = 0 Then
            mtext = cExpLead
          Else
            mtext = cExpInst & inst
          End If

          j_sec = msw_unesc(mtext)

          If Not msw_find(0, mtext) Then
            errad(cErrTbh & j_sec)
          Else

            '*перевод курсора в начало первой ячейки 1-й таблицы
            With Application.Selection
              .GoTo(wdGoToTable)
            End With

            ' The cursor moves to the next table after the heading. If it does not land inside a
            ' table, the table is reported missing.
            If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
              errad(cErrTbl & j_sec)
            Else
              With Application.Selection
                .Expand(wdTable)
              End With

              Table = Application.Selection.Tables(1)

              '*проверка на количество столбцов в таблицах
              ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)
              ' Example: vYears 3 requires 2*3+7 = 13 columns.
              If ncols <> 2 * vYears + 7 Then
                errad(cErrClms & j_sec)
              Else
                nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
                If nrows <> 28 Then
                  errad(cErrRows & j_sec)
                Else
                  ' Two get_prof calls are made for each year from 0 to vYears, then two for the
                  ' totals. cat rises by one per call, from 4 up to 2*vYears+7, which equals the
                  ' required column count. Example: for vYears 3 the years use 4 to 11 and the
                  ' totals use 12 and 13. Only the total call passes vXoh; the others pass -1. x
                  ' and sub_sum collect marked cells across all calls.
                  cat = 4
                  For ii = 0 To vYears
                    If Not get_prof(vXtbl(inst + 1).Yr(ii).inst, -1, cat, x, sub_sum) Then
                      row_no = 0
                    End If
                    cat = cat + 1
                    If Not get_prof(vXtbl(inst + 1).Yr(ii).DRAVANOR, -1, cat, x, sub_sum) Then
                      row_no = 0
                    End If
                    cat = cat + 1
                  Next ii

                  If Not get_prof(vXtbl(inst + 1).Total.inst, vXoh(inst + 1), cat, x, sub_sum) Then
                    row_no = 0
                  End If
                  cat = cat + 1
                  If Not get_prof(vXtbl(inst + 1).Total.DRAVANOR, -1, cat, x, sub_sum) Then
                    row_no = 0
                  End If
                  If Not chk_fins(inst, x, sub_sum) Then
                    row_no = 0
                  End If
                  ' A fully parsed table skips the error report and the -1 marker below, and all
                  ' other paths fall through to them.
                  If row_no Then Continue For
                End If
              End If
            End If
          End If
        End If
        If x <> "" Or sub_sum <> "" Then
          errad(cErrTbx & j_sec)
          If x <> "" Then errad(cErrBad & x)
          If sub_sum <> "" Then errad(cErrSum & sub_sum)
        End If
        ' The -1 marker is what the final loop tests to decide failure.
        vXtot(inst + 1).Total = -1

      Next inst

      ' With a single performer, the consolidated table is the lead's, so its slot 0 values are
      ' also placed in the lead's slot 1.
      If vInst = 0 Then
        vXtbl(1) = vXtbl(0)
        vXtot(1) = vXtot(0)
        vXoh(1) = vXoh(0)
      End If
      ' Any table still marked -1 fails the check. err is cleared first because the errors were
      ' already logged.
      For inst = -1 To vInst
        If vXtot(inst + 1).Total < 0 Then
          err = ""
          GoTo not_found
        End If
      Next inst

      chk_fin = -1
      log.println("Financial tables parsed.")

      Exit Function
    End If

not_found:
    If err <> "" Then errad(err)
    chk_fin = 0
    log.println("Financial tables contain errors.")

  End Function

  ''' <summary>
  ''' Classifies row i of the current table for the procurement and ODC loops. It returns 'c' for a
  ''' row in a table at least 3 columns wide whose columns 1, 2 and 4 onward are empty (column 3 is
  ''' not examined). It returns 'i0' for the lead label, 'iN' for performer N, 's' for a subtotal,
  ''' 't' for the total, the text itself for a positive item number, and '' for anything else,
  ''' including any conversion error.
  ''' </summary>
  Function row_type(ByRef i As Short) As String
    On Error GoTo empty_row

    Dim x As String = msw_txtc(i, 1)
    Dim l As Short, k As Short, n As Short

    If x = "" Then

      ' The row alone is selected, so wdMaximumNumberOfColumns gives this row's column count.
      Table.Rows(i).Select()
      n = CShort(Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns))
      If n < 3 Then GoTo empty_row

      x = msw_txtc(i, 2)
      If x <> "" Then GoTo empty_row

      For k = 4 To n
        x = msw_txtc(i, k)
        If x <> "" Then GoTo empty_row
      Next k

      row_type = "c"

    Else

      l = Len(cLead)

      If Left(x, l) = cLead Then    '* название закладки - лидера
        row_type = "i0"
      Else

        l = Len(cInst)
        If Left(x, l) = cInst Then
          ' The performer number is the text between the cInst prefix and the first colon, or
          ' everything after the prefix when there is no colon. The colon search starts at the
          ' last prefix character. Assigning the trimmed text to the Short n converts it, and
          ' non-numeric text raises an error that returns ''. Example: the prefix followed by '
          ' 2:' gives 'i2'.
          k = InStr(l, x, ":")
          If k = 0 Then
            k = Len(x)
            x = Right(x, k - l)
          Else
            x = Mid(x, l + 1, k - l - 1)
          End If
          n = Trim(x)
          row_type = "i" & n
        ElseIf x = cEqSubtotal Then
          row_type = "s"
        ElseIf x = cEqTotal Then
          row_type = "t"
        Else
          ' Any other label must convert to a Short. Text raises an error that returns '', and a
          ' zero or negative number leaves the result unset.
          n = CShort(x)
          If n > 0 Then
            row_type = x
          End If
        End If
      End If
    End If

    Exit Function
empty_row:
    row_type = ""

  End Function

  ''' <summary>
  ''' Checks the four procurement tables: equipment (cEquTbk and cEquTbr, header keys '2' and '2-1')
  ''' and materials (cMatTbk and cMatTbr, keys '3' and '3-1'). The same row loop parses each table:
  ''' it groups item rows under performer label rows, checks subtotals and the final total, and
  ''' spreads each item's cost over its quarters into Sek, Ser, Smk or Smr. A failed table sets Tek,
  ''' Ter, Tmk or Tmr to -1. The single-item paragraphs are then checked against the number of
  ''' flagged items.
  ''' </summary>
  Function chk_equ() As Short
    '   проверяем procurements
    Dim sum_dana As Double

    On Error GoTo not_found
    Dim err_count As Short, nrows As Short, ncols As Short, item_no As Short, inst_no As Short
    Dim t As Short, iyr As Short, inst As Short, i As Short, j As Short, sum_step As Short
    Dim x As String, y As String, sktabl As String
    Dim sum_ist As Double, dana As Double
    Dim rowend As String, err As String, sum_err As String
    Dim errcost As Boolean

    log.println("Validating procurement tables...")

    ' err names the section and is logged only if a runtime error reaches not_found.
    err = cErr & msw_unesc(cEqm)

    ' err_count counts item rows across all four tables and ends in Nit. item_no counts the items
    ' whose x flag is set and ends in Nsi.
    err_count = 0
    item_no = 0

    If Not msw_find(-1, cEqm) Then
      err = cErrSec & msw_unesc(cEqm)
    Else
      ' Without an equipment subsection, a nonzero equipment total in the budget gives only an
      ' info, and processing continues with materials.
      If Not msw_find(0, cEqu) Then
        If vXtbl(0).Total.inst.Equ.Total <> 0 Or vXtbl(0).Total.DRAVANOR.Equ.Total <> 0 Then
          infad(cWrnEqu)
        End If
      Else
        ' The paragraph after the subsection heading decides which table follows. If it is not the
        ' first key, the same x is tested at check_tbr as the second key, so either table may
        ' appear on its own.
        x = UCase(msw_next())
        If x <> cEquTbk Then
          If vXtbl(0).Total.DRAVANOR.Equ.Total <> 0 Then
            infad(cWrnEqk)
          End If
        Else

          rowend = ""
          sum_err = ""
          With Application.Selection
            'перевод курсора в начало первой ячейки 1-й таблицы
            .GoTo(wdGoToTable)
          End With
          If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
            errad(cErrTbl & cEquTbk)
          Else
            With Application.Selection
              .Expand(wdTable)
            End With

            Table = Application.Selection.Tables(1)

            '*проверка на количество столбцов в таблицах
            ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)
            ' Procurement tables need 7 columns and at least 7 rows. Rows 1 to 5 are header rows,
            ' and row 2 holds the header text checked by em_hdr. A bad header is logged and marked
            ' but does not set Tek.
            If ncols <> 7 Then
              errad(cErrClms & cEquTbk)
            Else
              '*вычисляем макс. количество строк в таблице
              nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
              If nrows < 7 Then
                errad(cErrRows & cEquTbk)
              Else

                '*проверяем заголовок  таблицы
                If Not em_hdr("2") Then
                  errad(cErrHdr & cEquTbk)
                  msw_markc(2, 1, CLR_BAD)
                End If

                ' The loop increments before reading, so the first row classified is 6. inst is
                ' the current performer (-1 before the first label), sum_ist the running sum of
                ' subtotals, and sum_dana the item total of the current performer. errcost is set
                ' while the rows of a performer numbered above vInst are being skipped.
                i = 5     '*6-я строка таблицы - первая строка с данными
                inst = -1
                sum_ist = 0
                sum_step = 0
                inst_no = 0
                sktabl = "2"
                errcost = False

                Do While i < nrows

                  i = i + 1
                  y = row_type(i)

                  ' A row that cannot be classified is never allowed, and before the first
                  ' performer label only a label or the total row is allowed. Outside a skipped
                  ' performer this stops the table parse and jumps to the error report.
                  If y = "" Or (inst = -1 And Left(y, 1) <> "i" And y <> "t") Then
                    If errcost Then
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                    Else
                      If inst = -1 Then
                        errad(cErrRow & CStr(i) & ": " & cEquTbk & cEquInx)
                      Else
                        errad(cErrRow & CStr(i) & ": " & cEquTbk)
                      End If
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_str_item
                    End If
                  End If

                  ' Performer numbers must strictly increase. Example: labels 0 then 2 are
                  ' accepted, but 2 then 1 is not. A performer number above vInst is reported, and
                  ' that performer's rows are marked instead of parsed.
                  If Left(y, 1) = "i" Then
                    inst_no = inst_no + 1
                    t = CShort(Mid(y, 2))

                    If t <= inst Then
                      errad(cErrInn & i & ": " & cEquTbk)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_str_item
                    End If

                    ' When switching to the next performer, a zero Total for the previous one
                    ' raises WP_EMO_NOSUM. This covers both a missing subtotal row and a zero
                    ' subtotal.
                    If Not errcost And inst >= 0 Then
                      If Sek(inst + 1).Total = 0 Then
                        exc_inst(WP_EMO_NOSUM, inst, sktabl)
                      End If
                    End If

                    If t > vInst Then
                      exc_inst(WP_EMO_XINST, t, sktabl)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      errcost = True
                    Else
                      errcost = False
                    End If
                    inst = t
                    sum_dana = 0
                  Else

                    ' A subtotal must equal the sum of the performer's item totals. It is stored
                    ' as the performer's Total and added to sum_ist.
                    If y = "s" Then
                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        '*Суммарная стоимость
                        dana = msw_dblc(i, 2)

                        If dana = -1 Then
                          rowend = rowend & msw_markc(i, 2, CLR_BAD)
                        Else
                          Sek(inst + 1).Total = dana
                          sum_ist = sum_ist + dana

                          If Math.Abs(dana - sum_dana) > 0.005 Then
                            sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                          End If
                        End If
                      End If

                    ElseIf y = "t" Then
                      ' The total row must be the last row, and its column 2 must equal the sum of
                      ' all subtotals. When only one performer label appeared and it has no
                      ' subtotal, the total is taken as that performer's Total. With several
                      ' performers, a missing subtotal raises WP_EMO_NOSUM.
                      sum_step = -1
                      If i <> nrows Then
                        errad(cErrTotE & cEquTbk)
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      End If
                      '*проверка суммы по выбранному обьекту=total cost category
                      dana = msw_dblc(i, 2)

                      If dana = -1 Then
                        rowend = rowend & msw_markc(i, 2, CLR_BAD)
                      Else
                        If Math.Abs(dana - sum_ist) > 0.005 Then
                          sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                        Else
                          If Not errcost And inst >= 0 Then
                            If Sek(inst + 1).Total = 0 Then
                              If inst_no > 1 Then
                                exc_inst(WP_EMO_NOSUM, inst, sktabl)
                              Else
                                Sek(inst + 1).Total = dana
                              End If
                            End If
                          End If
                        End If
                      End If
                      Exit Do
                    Else
                      ' An item row that comes before any performer label stops the table parse.
                      If inst = -1 Then
                        errad(cErrNoi & cEquTbk)
                        msw_markc(i, 3, CLR_BAD)
                        GoTo table_str_item
                      End If

                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        ' Each item row not classified as 'c' gets a new Sem entry that get_eei
                        ' fills. A non-positive result from get_eei leaves the item out of every
                        ' count and sum.
                        If y <> "c" Then
                          err_count = err_count + 1
                          sem_init(err_count)

                          t = get_eei(i, rowend, sum_err, Sem(err_count))
                          If t > 0 Then
                            Nek(inst + 1) = Nek(inst + 1) + 1
                            If Sem(err_count).x Then
                              Nekx(inst + 1) = Nekx(inst + 1) + 1
                              item_no = item_no + 1
                            End If
                            ' dana is the item total divided by t and rounded to cents, and the
                            ' split must be exact. Example: 100 over t = 4 gives 25 and passes.
                            ' 100 over 3 gives 33.33, and 3 * 33.33 = 99.99 misses by 0.01, so the
                            ' cell is marked.
                            dana = Math.Round(Sem(err_count).Total / t, 2)

                            If Math.Abs(dana * t - Sem(err_count).Total) > 0.005 Then
                              errad(cErrItex & CStr(Sem(err_count).n) & ": " & cEquTbk)
                              msw_markc(i, 4, CLR_SUM)
                            End If

                            ' Each quarter j flagged in Qtr adds dana to year Int((j+3)/4):
                            ' quarters 1-4 go to year 1, 5-8 to year 2 and 9-12 to year 3.
                            ' Quarters 1 and 2 are also added to Yr(0). Items whose Unit exceeds
                            ' 2500 are added to Cek in the same way.
                            For j = 1 To vQuarters
                              If Sem(err_count).Qtr(j) Then

                                If j < 3 Then
                                  Sek(inst + 1).Yr(0) = Sek(inst + 1).Yr(0) + dana
                                  If Sem(err_count).Unit > 2500.005 Then
                                    Cek(inst + 1).Yr(0) = Cek(inst + 1).Yr(0) + dana
                                  End If
                                End If

                                iyr = Int((j + 3) / 4)
                                Sek(inst + 1).Yr(iyr) = Sek(inst + 1).Yr(iyr) + dana
                                If Sem(err_count).Unit > 2500.005 Then
                                  Cek(inst + 1).Yr(iyr) = Cek(inst + 1).Yr(iyr) + dana
                                End If
                              End If
                            Next j
                            sum_dana = sum_dana + Sem(err_count).Total
                          End If
                        End If
                      End If
                    End If
                  End If

                Loop

                ' A table without a total row is reported through exc_str; Tek is set only by the
                ' error report below.
                If Not sum_step Then
                  exc_str(WP_EMO_NOTOT, "2")
                End If

                '*проверяем на наличие нужного комментария
                x = msw_next()
                ' The paragraph right after the table was skipped, and this one, uppercased,
                ' becomes the key tested at check_tbr. On the failure paths x is not advanced and
                ' still holds the first key.
                x = UCase(msw_next())

                If rowend = "" And sum_err = "" Then GoTo check_tbr
              End If
            End If
          End If

' This point is reached after an aborted parse, a wrong table shape, or marked cells. Tek becomes
' -1 in every one of these cases, even when no cell was marked.
table_str_item:
          If rowend <> "" Or sum_err <> "" Then
            errad(cErrTbx & cEquTbk)
            If rowend <> "" Then errad(cErrBad & rowend)
            If sum_err <> "" Then errad(cErrSum & sum_err)
          End If
          Tek = -1
        End If

' The second equipment table follows the same rules, using Ser, Cer and Ner, header key '2-1', and
' Ter as its failure flag.
check_tbr:
        If x <> cEquTbr Then
          If vXtbl(0).Total.inst.Equ.Total <> 0 Then
            infad(cWrnEqr)
          End If
        Else
          rowend = ""
          sum_err = ""

          With Application.Selection
            'перевод курсора в начало первой ячейки 1-й таблицы
            .GoTo(wdGoToTable)
          End With
          If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
            errad(cErrTbl & cEquTbr)
          Else
            With Application.Selection
              .Expand(wdTable)
            End With
            Table = Application.Selection.Tables(1)
            '*проверка на количество столбцов в таблицах
            ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)

            If ncols <> 7 Then
              errad(cErrClms & cEquTbr)
            Else
              '*вычисляем макс. количество строк в таблице
              nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
              If nrows < 7 Then
                errad(cErrRows & cEquTbr)
              Else

                '*проверяем заголовок  таблицы
                If Not em_hdr("2-1") Then
                  errad(cErrHdr & cEquTbr)
                  msw_markc(2, 1, CLR_BAD)
                End If
                i = 5     '*6-я строка таблицы - первая строка с данными
                inst = -1
                sum_ist = 0
                sum_step = 0
                inst_no = 0
                sktabl = "2-1"
                errcost = False
                Do While i < nrows

                  i = i + 1
                  y = row_type(i)

                  If y = "" Or (inst = -1 And Left(y, 1) <> "i" And y <> "t") Then
                    If errcost Then
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                    Else
                      If inst = -1 Then
                        errad(cErrRow & CStr(i) & ": " & cEquTbr & cEquInx)
                      Else
                        errad(cErrRow & CStr(i) & ": " & cEquTbr)
                      End If
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_str_item2
                    End If
                  End If

                  If Left(y, 1) = "i" Then
                    inst_no = inst_no + 1
                    t = CShort(Mid(y, 2))

                    If t <= inst Then
                      errad(cErrInn & i & ": " & cEquTbr)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_str_item2
                    End If

                    If Not errcost And inst >= 0 Then
                      If Ser(inst + 1).Total = 0 Then
                        exc_inst(WP_EMO_NOSUM, inst, sktabl)
                      End If
                    End If

                    If t > vInst Then
                      exc_inst(WP_EMO_XINST, t, sktabl)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      errcost = True
                    Else
                      errcost = False
                    End If

                    inst = t
                    sum_dana = 0

                  Else

                    If y = "s" Then
                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        '*проверка общей суммы
                        dana = msw_dblc(i, 2)

                        If dana = -1 Then
                          rowend = rowend & msw_markc(i, 2, CLR_BAD)
                        Else
                          Ser(inst + 1).Total = dana
                          sum_ist = sum_ist + dana

                          If Math.Abs(dana - sum_dana) > 0.005 Then
                            sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                          End If
                        End If
                      End If

                    ElseIf y = "t" Then
                      sum_step = -1

                      If i <> nrows Then
                        errad(cErrTotE & cEquTbr)
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      End If

                      '*проверка суммы по выбранному обьекту=total cost category
                      dana = msw_dblc(i, 2)

                      If dana = -1 Then
                        rowend = rowend & msw_markc(i, 2, CLR_BAD)
                      Else
                        If Math.Abs(dana - sum_ist) > 0.005 Then
                          sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                        Else
                          If Not errcost And inst >= 0 Then
                            If Ser(inst + 1).Total = 0 Then
                              If inst_no > 1 Then
                                exc_inst(WP_EMO_NOSUM, inst, sktabl)
                              Else
                                Ser(inst + 1).Total = dana
                              End If
                            End If
                          End If
                        End If
                      End If
                      Exit Do

                    Else

                      If inst = -1 Then
                        errad(cErrNoi & cEquTbr)
                        msw_markc(i, 3, CLR_BAD)
                        GoTo table_str_item2
                      End If

                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        If y <> "c" Then

                          err_count = err_count + 1
                          sem_init(err_count)

                          t = get_eei(i, rowend, sum_err, Sem(err_count))

                          If t > 0 Then
                            Ner(inst) = Ner(inst) + 1
                            If Sem(err_count).x Then
                              Nerx(inst) = Nerx(inst) + 1
                              item_no = item_no + 1
                            End If
                            dana = Math.Round(Sem(err_count).Total / t, 2)

                            If Math.Abs(dana * t - Sem(err_count).Total) > 0.005 Then
                              errad(cErrItex & CStr(Sem(err_count).n) & ": " & cEquTbr)
                              msw_markc(i, 4, CLR_SUM)
                            End If

                            For j = 1 To vQuarters
                              If Sem(err_count).Qtr(j) Then

                                If j < 3 Then
                                  Ser(inst + 1).Yr(0) = Ser(inst + 1).Yr(0) + dana
                                  If Sem(err_count).Unit > 2500.005 Then
                                    Cer(inst + 1).Yr(0) = Cer(inst + 1).Yr(0) + dana
                                  End If
                                End If

                                iyr = Int((j + 3) / 4)
                                Ser(inst + 1).Yr(iyr) = Ser(inst + 1).Yr(iyr) + dana
                                If Sem(err_count).Unit > 2500.005 Then
                                  Cer(inst + 1).Yr(iyr) = Cer(inst + 1).Yr(iyr) + dana
                                End If

                              End If
                            Next j
                            sum_dana = sum_dana + Sem(err_count).Total

                          End If
                        End If
                      End If
                    End If
                  End If

                Loop

                If Not sum_step Then
                  exc_str(WP_EMO_NOTOT, sktabl)
                End If

                If rowend = "" And sum_err = "" Then GoTo materials
              End If
            End If
          End If

table_str_item2:
          If rowend <> "" Or sum_err <> "" Then
            errad(cErrTbx & cEquTbr)
            If rowend <> "" Then errad(cErrBad & rowend)
            If sum_err <> "" Then errad(cErrSum & sum_err)
          End If
          Ter = -1

        End If
      End If

      'Procurements: Materials
materials:
      ' Materials follow the same two-table pattern as equipment. get_emi reads the item rows, and
      ' there is no Unit-based split into a second sum.
      If Not msw_find(-1, cMat) Then
        If vXtbl(0).Total.inst.Mat <> 0 Or vXtbl(0).Total.DRAVANOR.Mat <> 0 Then
          infad(cWrnMat)
        End If
      Else

        x = UCase(msw_next())
        If x <> cMatTbk Then
          If vXtbl(0).Total.DRAVANOR.Mat <> 0 Then
            infad(cWrnMtk)
          End If
        Else

          rowend = ""
          sum_err = ""

          With Application.Selection
            'перевод курсора в начало первой ячейки 1-й таблицы
            .GoTo(wdGoToTable)
          End With
          If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
            errad(cErrTbl & cMatTbk)
          Else
            With Application.Selection
              .Expand(wdTable)
            End With
            Table = Application.Selection.Tables(1)

            '*проверка на количество столбцов в таблицах
            ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)

            If ncols <> 7 Then
              errad(cErrClms & cMatTbk)
            Else
              '*вычисляем макс. количество строк в таблице
              nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
              If nrows < 7 Then
                errad(cErrRows & cMatTbk)
              Else

                '*проверяем заголовок  таблицы
                If Not em_hdr("3") Then
                  errad(cErrHdr & cMatTbk)
                  msw_markc(2, 1, CLR_BAD)
                End If

                i = 5     '*6-я строка таблицы - первая строка с данными
                inst = -1
                sum_ist = 0
                sum_step = 0
                inst_no = 0
                sktabl = "3"
                errcost = False
                Do While i < nrows
                  i = i + 1
                  y = row_type(i)

                  If y = "" Or (inst = -1 And Left(y, 1) <> "i" And y <> "t") Then
                    If errcost Then
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                    Else
                      If inst = -1 Then
                        errad(cErrRow & CStr(i) & ": " & cMatTbk & cEquInx)
                      Else
                        errad(cErrRow & CStr(i) & ": " & cMatTbk)
                      End If
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_itr_1
                    End If
                  End If

                  If Left(y, 1) = "i" Then
                    inst_no = inst_no + 1
                    t = CShort(Mid(y, 2))

                    If t <= inst Then
                      errad(cErrInn & i & ": " & cMatTbk)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_itr_1
                    End If

                    If Not errcost And inst >= 0 Then
                      If Smk(inst + 1).Total = 0 Then
                        exc_inst(WP_EMO_NOSUM, inst, sktabl)
                      End If
                    End If

                    If t > vInst Then
                      exc_inst(WP_EMO_XINST, t, sktabl)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      errcost = True
                    Else
                      errcost = False
                    End If

                    inst = t
                    sum_dana = 0

                  Else

                    If y = "s" Then
                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        '*проверка общей суммы
                        dana = msw_dblc(i, 2)

                        If dana = -1 Then
                          rowend = rowend & msw_markc(i, 2, CLR_BAD)
                        Else
                          Smk(inst + 1).Total = dana
                          sum_ist = sum_ist + dana

                          If Math.Abs(dana - sum_dana) > 0.005 Then
                            sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                          End If
                        End If
                      End If

                    ElseIf y = "t" Then
                      sum_step = -1

                      If i <> nrows Then
                        errad(cErrTotE & cMatTbk)
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      End If

                      '*проверка суммы по выбранному обьекту=total cost category
                      dana = msw_dblc(i, 2)

                      If dana = -1 Then
                        rowend = rowend & msw_markc(i, 2, CLR_BAD)
                      Else
                        If Math.Abs(dana - sum_ist) > 0.005 Then
                          sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                        Else
                          If Not errcost And inst >= 0 Then
                            If Smk(inst + 1).Total = 0 Then
                              If inst_no > 1 Then
                                exc_inst(WP_EMO_NOSUM, inst, sktabl)
                              Else
                                Smk(inst + 1).Total = dana
                              End If
                            End If
                          End If
                        End If
                      End If
                      Exit Do

                    Else

                      If inst = -1 Then
                        errad(cErrNoi & cMatTbk)
                        msw_markc(i, 3, CLR_BAD)
                        GoTo table_itr_1
                      End If

                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        If y <> "c" Then
                          err_count = err_count + 1
                          sem_init(err_count)

                          t = get_emi(i, rowend, sum_err, Sem(err_count))

                          If t > 0 Then
                            Nmk(inst) = Nmk(inst) + 1
                            If Sem(err_count).x Then
                              Nmkx(inst) = Nmkx(inst) + 1
                              item_no = item_no + 1
                            End If
                            dana = Math.Round(Sem(err_count).Total / t, 2)

                            If Math.Abs(dana * t - Sem(err_count).Total) > 0.005 Then
                              errad(cErrItex & CStr(Sem(err_count).n) & ": " & cMatTbk)
                              msw_markc(i, 4, CLR_SUM)
                            End If

                            For j = 1 To vQuarters
                              If Sem(err_count).Qtr(j) Then
                                If j < 3 Then
                                  Smk(inst + 1).Yr(0) = Smk(inst + 1).Yr(0) + dana
                                End If
                                iyr = Int((j + 3) / 4)
                                Smk(inst + 1).Yr(iyr) = Smk(inst + 1).Yr(iyr) + dana
                              End If
                            Next j

                            sum_dana = sum_dana + Sem(err_count).Total

                          End If
                        End If
                      End If
                    End If
                  End If

                Loop

                If Not sum_step Then
                  exc_str(WP_EMO_NOTOT, sktabl)
                End If

                '*проверяем на наличие нужного комментария
                x = msw_next()
                x = UCase(msw_next())

                If rowend = "" And sum_err = "" Then GoTo check_mtr
              End If
            End If
          End If

table_itr_1:
          If rowend <> "" Or sum_err <> "" Then
            errad(cErrTbx & cMatTbk)
            If rowend <> "" Then errad(cErrBad & rowend)
            If sum_err <> "" Then errad(cErrSum & sum_err)
          End If
          Tmk = -1
        End If

' The second materials table uses Smr and Nmr, header key '3-1', and Tmr as its failure flag.
check_mtr:
        If x <> cMatTbr Then
          If vXtbl(0).Total.inst.Mat <> 0 Then
            infad(cWrnMtr)
          End If
        Else

          rowend = ""
          sum_err = ""

          With Application.Selection
            'перевод курсора в начало первой ячейки 1-й таблицы
            .GoTo(wdGoToTable)
          End With
          If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
            errad(cErrTbl & cMatTbr)
          Else
            With Application.Selection
              .Expand(wdTable)
            End With
            Table = Application.Selection.Tables(1)

            '*проверка на количество столбцов в таблицах
            ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)

            If ncols <> 7 Then
              errad(cErrClms & cMatTbr)
            Else
              '*вычисляем макс. количество строк в таблице
              nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
              If nrows < 7 Then
                errad(cErrRows & cMatTbr)
              Else

                '*проверяем заголовок  таблицы
                If Not em_hdr("3-1") Then
                  errad(cErrHdr & cMatTbr)
                  msw_markc(2, 1, CLR_BAD)
                End If

                i = 5     '*6-я строка таблицы - первая строка с данными
                inst = -1
                sum_ist = 0
                sum_step = 0
                inst_no = 0
                sktabl = "3-1"
                errcost = False
                Do While i < nrows
                  i = i + 1
                  y = row_type(i)

                  If y = "" Or (inst = -1 And Left(y, 1) <> "i" And y <> "t") Then
                    If errcost Then
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                    Else
                      If inst = -1 Then
                        errad(cErrRow & CStr(i) & ": " & cMatTbr & cEquInx)
                      Else
                        errad(cErrRow & CStr(i) & ": " & cMatTbr)
                      End If
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_itr_2
                    End If
                  End If

                  If Left(y, 1) = "i" Then
                    inst_no = inst_no + 1
                    t = CShort(Mid(y, 2))

                    If t <= inst Then
                      errad(cErrInn & i & ": " & cMatTbr)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      GoTo table_itr_2
                    End If

                    If Not errcost And inst >= 0 Then
                      If Smr(inst + 1).Total = 0 Then
                        exc_inst(WP_EMO_NOSUM, inst, sktabl)
                      End If
                    End If

                    If t > vInst Then
                      exc_inst(WP_EMO_XINST, t, sktabl)
                      rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      errcost = True
                    Else
                      errcost = False
                    End If

                    inst = t
                    sum_dana = 0

                  Else

                    If y = "s" Then
                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        '*проверка общей суммы
                        dana = msw_dblc(i, 2)

                        If dana = -1 Then
                          rowend = rowend & msw_markc(i, 2, CLR_BAD)
                        Else
                          Smr(inst + 1).Total = dana
                          sum_ist = sum_ist + dana

                          If Math.Abs(dana - sum_dana) > 0.005 Then
                            sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                          End If
                        End If
                      End If

                    ElseIf y = "t" Then
                      sum_step = -1

                      If i <> nrows Then
                        errad(cErrTotE & cMatTbr)
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      End If

                      '*проверка суммы по выбранному обьекту=total cost category
                      dana = msw_dblc(i, 2)

                      If dana = -1 Then
                        rowend = rowend & msw_markc(i, 2, CLR_BAD)
                      Else
                        If Math.Abs(dana - sum_ist) > 0.005 Then
                          sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                        Else
                          If Not errcost And inst >= 0 Then
                            If Smr(inst + 1).Total = 0 Then
                              If inst_no > 1 Then
                                exc_inst(WP_EMO_NOSUM, inst, sktabl)
                              Else
                                Smr(inst + 1).Total = dana
                              End If
                            End If
                          End If
                        End If
                      End If
                      Exit Do

                    Else

                      If inst = -1 Then
                        errad(cErrNoi & cMatTbr)
                        msw_markc(i, 3, CLR_BAD)
                        GoTo table_itr_2
                      End If

                      If errcost Then
                        rowend = rowend & msw_markc(i, 1, CLR_BAD)
                      Else
                        If y <> "c" Then
                          err_count = err_count + 1
                          sem_init(err_count)

                          t = get_emi(i, rowend, sum_err, Sem(err_count))

                          If t > 0 Then
                            Nmr(inst + 1) = Nmr(inst + 1) + 1
                            If Sem(err_count).x Then
                              Nmrx(inst + 1) = Nmrx(inst + 1) + 1
                              item_no = item_no + 1
                            End If
                            dana = Math.Round(Sem(err_count).Total / t, 2)

                            If Math.Abs(dana * t - Sem(err_count).Total) > 0.005 Then
                              errad(cErrItex & CStr(Sem(err_count).n) & ": " & cMatTbr)
                              msw_markc(i, 4, CLR_SUM)
                            End If

                            For j = 1 To vQuarters
                              If Sem(err_count).Qtr(j) Then
                                If j < 3 Then
                                  Smr(inst + 1).Yr(0) = Smr(inst + 1).Yr(0) + dana
                                End If
                                iyr = Int((j + 3) / 4)
                                Smr(inst + 1).Yr(iyr) = Smr(inst + 1).Yr(iyr) + dana
                              End If
                            Next j
                            sum_dana = sum_dana + Sem(err_count).Total

                          End If
                        End If
                      End If
                    End If
                  End If

                Loop

                If Not sum_step Then
                  exc_str(WP_EMO_NOTOT, sktabl)
                End If

                If rowend = "" And sum_err = "" Then GoTo table_itr_4
              End If
            End If
          End If

table_itr_2:
          If rowend <> "" Or sum_err <> "" Then
            errad(cErrTbx & cMatTbr)
            If rowend <> "" Then errad(cErrBad & rowend)
            If sum_err <> "" Then errad(cErrSum & sum_err)
          End If
          Tmr = -1

        End If
      End If

' Nit records all item rows parsed in the four tables, and Nsi records the flagged items. With no
' flagged items, any cEquSingle paragraph is an error. Otherwise cItems must exist and be followed
' by exactly item_no cEquSingle paragraphs. Too few sets Nsi to -1 and fails the check; an extra
' one is logged but leaves Nsi unchanged.
table_itr_4:
      Nit = err_count
      Nsi = item_no
      If item_no = 0 Then
        If msw_find(-1, cEquSingle) Then
          errad(cErrItmp)
          Nsi = -1
        End If
      Else
        If Not msw_find(-1, cItems) Then    '* The following items.
          errad(cErrSub & msw_unesc(cItems))
          Nsi = -1
        Else
          For j = 1 To item_no
            If Not msw_find(0, cEquSingle) Then
              errad(cErrItmm)
              Nsi = -1
              GoTo report_error
            End If
          Next j
          If msw_find(0, cEquSingle) Then
            errad(cErrItmp)
          End If
        End If
      End If
report_error:

      err = ""
      ' Success requires all four table flags and Nsi to be non-negative. This function only ever
      ' sets the table flags to -1 and never clears them.
      If Tek >= 0 And Ter >= 0 And Tmk >= 0 And Tmr >= 0 And Nsi >= 0 Then
        chk_equ = -1
        log.println("Procurement tables parsed.")
        Exit Function
      End If
    End If

not_found:
    If err <> "" Then errad(err)
    chk_equ = 0
    log.println("Procurement tables contain errors.")

  End Function


  ''' <summary>
  ''' Checks the header text in row 2, column 1 of the current table against the key for table type
  ''' T. The text must hold a type key (cEquh, cOdch or cMath, with cMaths as an alternative for
  ''' materials), one separator character, cEmh, the project number prjno, a blank, and two trailing
  ''' keys chosen by whether T has a '-1' suffix. The last key must match the remaining text
  ''' exactly. Returns -1 on a match and 0 otherwise, including on any runtime error.
  ''' </summary>
  Function em_hdr(ByRef T As String) As Short
    '*------------------------------------------------
    '*  Проверка заголовка таблицы
    '*------------------------------------------------
    Dim vk As Object
    Dim cadr As Object

    On Error GoTo err1

    Dim hdr_txt As String = msw_txtc(2, 1)
    Dim xid As String
    Dim id As Short

    If (cadr <> "") Then
      hdr_txt = utl_replace(hdr_txt, "C", "С")
    End If

    If hdr_txt = "" Then
      GoTo err1
    End If

    If Left(T, 1) = "2" Then
      xid = cEquh
    ElseIf Left(T, 1) = "4" Then
      xid = cOdch
    Else
      xid = cMath
      vk = cMaths
    End If

    id = Len(xid)
    If Left(hdr_txt, id) <> xid Then
      If (cadr = "") Then
        If Left(T, 1) = "3" Then
          id = Len(vk)
          If Left(hdr_txt, id) <> vk Then
            GoTo err1
          End If
        Else
          GoTo err1
        End If
      Else
        GoTo err1
      End If
    End If
    ' Mid from id + 2 drops the key together with the one character that follows it.
    hdr_txt = utl_trim(Mid(hdr_txt, id + 2))
    id = Len(cEmh)
    If Left(hdr_txt, id) <> cEmh Then
      GoTo err1
    End If
    hdr_txt = utl_trim(Mid(hdr_txt, id + 1))
    id = Len(prjno)
    If Left(hdr_txt, id) <> prjno Then
      GoTo err1
    End If
    ' The character right after prjno must be blank, so a number that only starts with prjno does
    ' not match. Example: with prjno '12', '12 ...' is accepted but '123 ...' is not.
    If utl_trim(Mid(hdr_txt, id + 1, 1)) <> "" Then
      GoTo err1
    End If
    hdr_txt = utl_trimx(Mid(hdr_txt, id + 2))

    ' A Cyrillic "Х" is replaced with a Latin "X" before the key comparisons below.
    hdr_txt = utl_replace(hdr_txt, "Х", "X")

    ' A type with a suffix, such as '2-1', expects the kb key followed by exactly the rx key. A
    ' plain type expects the kx key followed by exactly the rb key.
    If Len(T) > 1 Then

      If Left(T, 1) = "2" Then xid = cEqukb Else _
        If Left(T, 1) = "4" Then xid = cOdckb Else _
        xid = cMatkb
      id = Len(xid)
      If Left(hdr_txt, id) <> xid Then
        GoTo err1
      End If
      hdr_txt = utl_trim(Mid(hdr_txt, id + 2))

      If Left(T, 1) = "2" Then xid = cEqurx Else _
        If Left(T, 1) = "4" Then xid = cOdcrx Else _
        xid = cMatrx
      If hdr_txt <> xid Then
        GoTo err1
      End If

    Else
      If Left(T, 1) = "2" Then xid = cEqukx Else _
                 If Left(T, 1) = "4" Then xid = cOdckx Else _
                 xid = cMatkx
      id = Len(xid)

      If Left(hdr_txt, id) <> xid Then
        GoTo err1

      Else

        hdr_txt = utl_trim(Mid(hdr_txt, id + 2))
        If Left(T, 1) = "2" Then xid = cEqurb Else _
            If Left(T, 1) = "4" Then xid = cOdcrb Else _
            xid = cMatrb

        If hdr_txt <> xid Then
          GoTo err1
        End If

      End If

    End If

    em_hdr = -1

    Exit Function
err1:
    ' By default, return a zero
    em_hdr = 0

  End Function

  ''' <summary>
  ''' Checks the two ODC tables, cOdcTbk and cOdcTbr (header keys '4' and '4-1'), with the same row
  ''' grammar as the procurement tables. Each item is spread over its quarters into Odk or Odr, and
  ''' also into one of five sub-totals chosen by the item's x code. A failed table sets Tdk or Tdr
  ''' to -1. On success Ndi receives the item count; on failure the Odc item array is erased.
  ''' </summary>
  Function chk_odc() As Short
    '*  Раздел 4 и 5 (Financial Tables)
    '*-----------------------------------------------------------------
    Dim sum_dana As Double

    On Error GoTo not_found
    Dim nodc As Short, nrows As Short, ncols As Short, subt_no As Short, t As Short
    Dim iyr As Short, inst As Short, i As Short, j As Short, value As Short
    Dim x As String, y As String
    Dim sum_ist As Double, dana As Double
    ' errcost is a String here and collects marked cells, as rowend does in chk_equ; it is not a
    ' skip flag.
    Dim errcost As String, err As String, sum_err As String

    '*Проверяем наличие таблиц выполнения бюджета
    log.println("Validating ODC tables...")

    err = cErr & msw_unesc(cOdc)

    nodc = 0
    ' Without an ODC section, an info is given only when the budget has ODC totals. The function
    ' still returns -1 unless Tdk or Tdr is already negative.
    If Not msw_find(-1, cOdc) Then

      If vXtbl(0).Total.inst.Odc.Total <> 0 Or vXtbl(0).Total.DRAVANOR.Odc.Total <> 0 Then
        infad(cWrnOdc)
      End If

    Else
      ' As in chk_equ, a first paragraph that is not cOdcTbk is tested again as cOdcTbr at
      ' Subcontracts_In_records.
      y = UCase(msw_next())
      If y <> cOdcTbk Then
        If vXtbl(0).Total.DRAVANOR.Odc.Total <> 0 Then
          infad(cWrnOdk)
        End If

      Else
        errcost = ""
        sum_err = ""
        With Application.Selection
          'перевод курсора в начало первой ячейки 1-й таблицы
          .GoTo(wdGoToTable)
        End With
        If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
          errad(cErrTbl & cOdcTbk)
        Else
          With Application.Selection
            .Expand(wdTable)
          End With
          Table = Application.Selection.Tables(1)
          '*проверка на количество столбцов в таблицах
          ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)
          If ncols <> 7 Then
            errad(cErrClms & cOdcTbk)
          Else
            '*вычисляем макс. количество строк в таблице
            nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
            If nrows < 7 Then
              errad(cErrRows & cOdcTbk)
            Else
              '*проверяем заголовок  таблицы
              If Not em_hdr("4") Then
                errad(cErrHdr & cOdcTbk)
                msw_markc(2, 1, CLR_BAD)
              End If

              i = 5     '*6-я строка таблицы - первая строка с данными
              inst = -1
              sum_ist = 0
              value = 0
              subt_no = 0
              Do While i < nrows
                i = i + 1
                x = row_type(i)

                ' Unlike chk_equ there is no skip mode here, so an unclassifiable row, or a
                ' non-label row before the first performer, always stops the table parse.
                If x = "" Or (inst = -1 And Left(x, 1) <> "i" And x <> "t") Then
                  If inst = -1 Then
                    errad(cErrRow & CStr(i) & ": " & cOdcTbk & cEquInx)
                  Else
                    errad(cErrRow & CStr(i) & ": " & cOdcTbk)
                  End If

                  errcost = errcost & msw_markc(i, 1, CLR_BAD)

                  GoTo checking_next
                End If

                If Left(x, 1) = "i" Then
                  subt_no = subt_no + 1
                  t = CShort(Mid(x, 2))

                  If t <= inst Then    '*inst,номер обьекта, t получаем в строке перед секцией
                    errad(cErrInn & i & ": " & cOdcTbk)
                    errcost = errcost & msw_markc(i, 1, CLR_BAD)
                    GoTo checking_next
                  End If
                  ' Switching performers warns when the previous one has a zero Total, as in
                  ' chk_equ; inst < 0 means there is no previous performer yet. Performer numbers
                  ' are not compared with vInst here.
                  If Not inst < 0 Then
                    If Odk(inst + 1).Total.Total = 0 Then
                      exc_inst(WP_EMO_NOSUM, inst, "4")
                    End If
                  End If

                  inst = t
                  sum_dana = 0

                Else

                  If x = "s" Then
                    '*проверка общей суммы
                    dana = msw_dblc(i, 2)

                    If dana = -1 Then
                      errcost = errcost & msw_markc(i, 2, CLR_BAD)
                    Else
                      Odk(inst + 1).Total.Total = dana
                      sum_ist = sum_ist + dana

                      If Math.Abs(dana - sum_dana) > 0.005 Then
                        sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                      End If
                    End If

                  ElseIf x = "t" Then
                    value = -1
                    If i <> nrows Then
                      errad(cErrTotE & cOdcTbk)
                      errcost = errcost & msw_markc(i, 1, CLR_BAD)
                    End If
                    '*проверка суммы по выбранному обьекту=total cost category
                    dana = msw_dblc(i, 2)

                    If dana = -1 Then
                      errcost = errcost & msw_markc(i, 2, CLR_BAD)
                    Else
                      If Math.Abs(dana - sum_ist) > 0.005 Then
                        sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                      Else
                        If Not inst < 0 Then
                          If Odk(inst + 1).Total.Total = 0 Then
                            If subt_no > 1 Then
                              exc_inst(WP_EMO_NOSUM, inst, "4")
                            Else
                              Odk(inst + 1).Total.Total = dana
                            End If
                          End If
                        End If
                      End If
                    End If
                    Exit Do
                  Else

                    If inst = -1 Then
                      errad(cErrNoi & cOdcTbk)
                      msw_markc(i, 3, CLR_BAD)
                      GoTo checking_next
                    End If
                    If x <> "c" Then

                      nodc = nodc + 1
                      odc_init(nodc)

                      ' get_odc fills Odc(nodc) and returns the divisor t. Only a positive t
                      ' counts the item and adds it to the sums.
                      t = get_odc(i, errcost, sum_err, Odc(nodc))
                      If t > 0 Then
                        Ndk(inst) = Ndk(inst) + 1
                        dana = Math.Round(Odc(nodc).Total / t, 2)

                        If Math.Abs(dana * t - Odc(nodc).Total) > 0.005 Then
                          errad(cErrItex & CStr(Odc(nodc).n) & ": " & cOdcTbk)
                          msw_markc(i, 4, CLR_SUM)
                        End If

                        For j = 1 To vQuarters

                          If Odc(nodc).Qtr(j) Then

                            If j < 3 Then
                              Odk(inst + 1).Yr(0).Total = Odk(inst + 1).Yr(0).Total + dana

                              ' Odc(nodc).x selects the sub-total: 1 Terg, 2 Comm, 3 Subs, 4 Logs,
                              ' 5 Other. Any other value is added to Total only.
                              Select Case Odc(nodc).x
                                Case 1
                                  Odk(inst + 1).Yr(0).Terg = Odk(inst + 1).Yr(0).Terg + dana
                                Case 2
                                  Odk(inst + 1).Yr(0).Comm = Odk(inst + 1).Yr(0).Comm + dana
                                Case 3
                                  Odk(inst + 1).Yr(0).Subs = Odk(inst + 1).Yr(0).Subs + dana
                                Case 4
                                  Odk(inst + 1).Yr(0).Logs = Odk(inst + 1).Yr(0).Logs + dana
                                Case 5
                                  Odk(inst + 1).Yr(0).Other = Odk(inst + 1).Yr(0).Other + dana
                              End Select
                            End If

                            ' Example: quarter 6 gives Int(9/4) = 2, the second year.
                            iyr = Int((j + 3) / 4)

                            Odk(inst + 1).Yr(iyr).Total = Odk(inst + 1).Yr(iyr).Total + dana

                            Select Case Odc(nodc).x
                              Case 1
                                Odk(inst + 1).Yr(iyr).Terg = Odk(inst + 1).Yr(iyr).Terg + dana
                              Case 2
                                Odk(inst + 1).Yr(iyr).Comm = Odk(inst + 1).Yr(iyr).Comm + dana
                              Case 3
                                Odk(inst + 1).Yr(iyr).Subs = Odk(inst + 1).Yr(iyr).Subs + dana
                              Case 4
                                Odk(inst + 1).Yr(iyr).Logs = Odk(inst + 1).Yr(iyr).Logs + dana
                              Case 5
                                Odk(inst + 1).Yr(iyr).Other = Odk(inst + 1).Yr(iyr).Other + dana
                            End Select
                          End If
                        Next j

                        sum_dana = sum_dana + Odc(nodc).Total

                      End If
                    End If
                  End If
                End If
              Loop

              ' value becomes -1 once a total row has been seen.
              If Not value Then
                exc_str(WP_EMO_NOTOT, "4")
              End If
              '*проверяем на наличие нужного комментария
              y = msw_next()
              ' The paragraph after the table was skipped, and this one is read as the second
              ' table's key. On the failure paths y still holds the first key.
              y = UCase(msw_next())

              If errcost = "" And sum_err = "" Then GoTo Subcontracts_In_records
            End If
          End If
        End If

checking_next:
        If errcost <> "" Or sum_err <> "" Then
          errad(cErrTbx & cOdcTbk)
          If errcost <> "" Then errad(cErrBad & errcost)
          If sum_err <> "" Then errad(cErrSum & sum_err)
        End If
        Tdk = -1
      End If

Subcontracts_In_records:

      If y <> cOdcTbr Then
        If vXtbl(0).Total.inst.Odc.Total <> 0 Then
          infad(cWrnOdr)
        End If

      Else
        errcost = ""
        sum_err = ""
        With Application.Selection
          'перевод курсора в начало первой ячейки 1-й таблицы
          .GoTo(wdGoToTable)
        End With
        If Not Application.Selection.Information(Word.WdInformation.wdWithInTable) Then
          errad(cErrTbl & cOdcTbr)
        Else
          With Application.Selection
            .Expand(wdTable)
          End With
          Table = Application.Selection.Tables(1)
          '*проверка на количество столбцов в таблицах
          ncols = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfColumns)
          If ncols <> 7 Then
            errad(cErrClms & cOdcTbr)
          Else
            '*вычисляем макс. количество строк в таблице
            nrows = Application.Selection.Information(Word.WdInformation.wdMaximumNumberOfRows)
            If nrows < 7 Then
              errad(cErrRows & cOdcTbr)
            Else
              '*проверяем заголовок  таблицы
              If Not em_hdr("4-1") Then
                errad(cErrHdr & cOdcTbr)
                msw_markc(2, 1, CLR_BAD)
              End If

              i = 5     '*6-я строка таблицы - первая строка с данными
              inst = -1
              sum_ist = 0
              value = 0
              subt_no = 0
              Do While i < nrows
                i = i + 1
                x = row_type(i)

                If x = "" Or (inst = -1 And Left(x, 1) <> "i" And x <> "t") Then
                  If inst = -1 Then
                    errad(cErrRow & CStr(i) & ": " & cOdcTbr & cEquInx)
                  Else
                    errad(cErrRow & CStr(i) & ": " & cOdcTbr)
                  End If

                  errcost = errcost & msw_markc(i, 1, CLR_BAD)

                  GoTo exit_act
                End If

                If Left(x, 1) = "i" Then
                  subt_no = subt_no + 1
                  t = CShort(Mid(x, 2))

                  If t <= inst Then    '*inst,номер обьекта, t получаем в строке перед секцией
                    errad(cErrInn & i & ": " & cOdcTbr)
                    errcost = errcost & msw_markc(i, 1, CLR_BAD)
                    GoTo exit_act
                  End If
                  If Not inst < 0 Then
                    If Odr(inst + 1).Total.Total = 0 Then
                      exc_inst(WP_EMO_NOSUM, inst, "4-1")
                    End If
                  End If

                  inst = t
                  sum_dana = 0

                Else

                  If x = "s" Then
                    '*проверка общей суммы
                    dana = msw_dblc(i, 2)

                    If dana = -1 Then
                      errcost = errcost & msw_markc(i, 2, CLR_BAD)
                    Else
                      Odr(inst + 1).Total.Total = dana
                      sum_ist = sum_ist + dana

                      If Math.Abs(dana - sum_dana) > 0.005 Then
                        sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                      End If
                    End If

                  ElseIf x = "t" Then
                    value = -1
                    If i <> nrows Then
                      errad(cErrTotE & cOdcTbr)
                      errcost = errcost & msw_markc(i, 1, CLR_BAD)
                    End If
                    '*проверка суммы по выбранному обьекту=total cost category
                    dana = msw_dblc(i, 2)

                    If dana = -1 Then
                      errcost = errcost & msw_markc(i, 2, CLR_BAD)
                    Else
                      If Math.Abs(dana - sum_ist) > 0.005 Then
                        sum_err = sum_err & msw_markc(i, 2, CLR_SUM)
                      Else
                        If Not inst < 0 Then
                          If Odr(inst + 1).Total.Total = 0 Then
                            If subt_no > 1 Then
                              exc_inst(WP_EMO_NOSUM, inst, "4-1")
                            Else
                              Odr(inst + 1).Total.Total = dana
                            End If
                          End If
                        End If
                      End If
                    End If
                    Exit Do
                  Else

                    If inst = -1 Then
                      errad(cErrNoi & cOdcTbr)
                      msw_markc(i, 3, CLR_BAD)
                      GoTo exit_act
                    End If
                    If x <> "c" Then

                      nodc = nodc + 1
                      odc_init(nodc)

                      t = get_odc(i, errcost, sum_err, Odc(nodc))
                      If t > 0 Then
                        Ndr(inst + 1) = Ndr(inst + 1) + 1
                        dana = Math.Round(Odc(nodc).Total / t, 2)

                        If Math.Abs(dana * t - Odc(nodc).Total) > 0.005 Then
                          errad(cErrItex & CStr(Odc(nodc).n) & ": " & cOdcTbr)
                          msw_markc(i, 4, CLR_SUM)
                        End If

                        For j = 1 To vQuarters

                          If Odc(nodc).Qtr(j) Then

                            If j < 3 Then
                              Odr(inst + 1).Yr(0).Total = Odr(inst + 1).Yr(0).Total + dana

                              Select Case Odc(nodc).x
                                Case 1
                                  Odr(inst + 1).Yr(0).Terg = Odr(inst + 1).Yr(0).Terg + dana
                                Case 2
                                  Odr(inst + 1).Yr(0).Comm = Odr(inst + 1).Yr(0).Comm + dana
                                Case 3
                                  Odr(inst + 1).Yr(0).Subs = Odr(inst + 1).Yr(0).Subs + dana
                                Case 4
                                  Odr(inst + 1).Yr(0).Logs = Odr(inst + 1).Yr(0).Logs + dana
                                Case 5
                                  Odr(inst + 1).Yr(0).Other = Odr(inst + 1).Yr(0).Other + dana
                              End Select
                            End If

                            iyr = Int((j + 3) / 4)

                            Odr(inst + 1).Yr(iyr).Total = Odr(inst + 1).Yr(iyr).Total + dana

                            Select Case Odc(nodc).x
                              Case 1
                                Odr(inst + 1).Yr(iyr).Terg = Odr(inst + 1).Yr(iyr).Terg + dana
                              Case 2
                                Odr(inst + 1).Yr(iyr).Comm = Odr(inst + 1).Yr(iyr).Comm + dana
                              Case 3
                                Odr(inst + 1).Yr(iyr).Subs = Odr(inst + 1).Yr(iyr).Subs + dana
                              Case 4
                                Odr(inst + 1).Yr(iyr).Logs = Odr(inst + 1).Yr(iyr).Logs + dana
                              Case 5
                                Odr(inst + 1).Yr(iyr).Other = Odr(inst + 1).Yr(iyr).Other + dana
                            End Select
                          End If
                        Next j

                        sum_dana = sum_dana + Odc(nodc).Total

                      End If
                    End If
                  End If
                End If
              Loop

              If Not value Then
                exc_str(WP_EMO_NOTOT, "4-1")
              End If

              If errcost = "" And sum_err = "" Then GoTo odc_done
            End If
          End If
        End If

exit_act:
        If errcost <> "" Or sum_err <> "" Then
          errad(cErrTbx & cOdcTbr)
          If errcost <> "" Then errad(cErrBad & errcost)
          If sum_err <> "" Then errad(cErrSum & sum_err)
        End If
        Tdr = -1
      End If
    End If

' Both ODC flags must be non-negative, and Ndi is set only on success.
odc_done:
    err = ""
    If Tdk >= 0 And Tdr >= 0 Then
      Ndi = nodc
      chk_odc = -1
      log.println("ODC tables parsed.")
      Exit Function
    End If

not_found:
    If err <> "" Then errad(err)
    ' On failure the collected ODC items are discarded.
    Erase Odc
    chk_odc = 0
    log.println("ODC tables contain errors.")

  End Function

  ''' <summary>
  ''' Grows Sem to ni while keeping the existing entries, then re-creates Qtr with vQuarters+1 slots
  ''' for every entry from 0 to ni. ReDim without Preserve clears Qtr, so earlier items lose their
  ''' quarter flags on each call. The procurement loop reads an item's Qtr right after get_eei,
  ''' before the next call.
  ''' </summary>
  Sub sem_init(ByVal ni As Short)
    '*инициализация обьекта Item для закупок
    ReDim Preserve Sem(ni)
    Dim j As Short
    For j = 0 To ni
      ReDim Sem(j).Qtr(vQuarters)
    Next j
  End Sub

  ''' <summary>
  ''' Does the same for Odc: earlier items' Qtr flags are cleared on every call, so chk_odc uses an
  ''' item's quarters right after get_odc fills them.
  ''' </summary>
  Sub odc_init(ByVal ni As Short)
    '*инициализация обьекта Item для прочих расходов
    ReDim Preserve Odc(ni)
    Dim j As Short
    For j = 0 To ni
      ReDim Odc(j).Qtr(vQuarters)
    Next j
  End Sub

End Module
