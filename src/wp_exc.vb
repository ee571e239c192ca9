''' <summary>
''' Collects validation messages in three msg_handler lists: errors, warnings and info. exc_init
''' must run first, because it stores the language flag ru and creates the lists that every other
''' routine writes to. Each reporting routine takes a numeric code n and picks English or Russian
''' text by ru. It adds the text to the list that the code's Case branch names, which is not always
''' the list named by the heading comment above it. An unknown code, or a runtime error inside
''' exc_global, exc_inst, exc_str or exc_strstr, ends in an "Unrecognized exception" entry instead.
''' exc_cell also returns a cell marker, and exc_strstr can show a dialog, edit the Word selection
''' and set exc_stop.
''' </summary>
Module wp_exc

    ''''''''''''''''''''''''''''''''''''
    ' Exception handling

    ' Error floods
    Public Const maxErr As Short = 50
    ''' <summary>
    ''' maxErr, maxWrn and maxInf are handed to the matching handler's Init in exc_init, together
    ''' with the overflow text in the current language.
    ''' </summary>
    Public Const maxWrn As Short = 50
    Public Const maxInf As Short = 50

    ' Handlers
    Public errs, wrns, infs As msg_handler
    ' global error flag
    Public erfl(cSum - 1) As Short

    Public erstr As String

    ' Error correction
    Public Const eps As Double = 0.005                  ' allowed fractional discrepancy

    ' keys
    Public Const CLR_BAD As Short = 6   ' цвет ошибки
    ''' <summary>
    ''' CLR_SUM has the same value, 11, as cSum, and CLR_BAD has the same value, 6, as cBad; cSum
    ''' also sizes erfl, so its indices run from 0 to 10.
    ''' </summary>
    Public Const CLR_SUM As Short = 11  ' цвет неизвестной ошибки
    Public Const CLR_INF As Short = 7   ' цвет предупреждения
    Public Const cBad As Short = 6   ' столбец ошибок
    Public Const cSum As Short = 11  ' столбец предупреждений

    ' main exception control flag
    Public exc_stop, exc_ins As Boolean
    Public esc_repl As Boolean

    '''''''''''''''''''''''''''''''''''
    ' initialization
    Public Sub exc_init(ByVal r As Short)

        ' ru is not declared here, but every reporting routine tests it: any nonzero value selects
        ' the Russian texts and zero selects English.
        ru = r

        Dim em1, em2, em3 As String
        If r <> 0 Then
            em1 = "Превышено максимальное число ошибок"
            em2 = "Превышено максимальное число предупреждений"
            em3 = "Превышено максимальное число информационных сообщений"
        Else
            em1 = "Maximum number of errors exceeded"
            em2 = "Maximum number of warnings exceeded"
            em3 = "Maximum number of info messages exceeded"
        End If

        ' New handlers replace whatever lists existed before. Calling exc_init again therefore
        ' starts empty lists, and calling any reporting routine before the first exc_init calls
        ' Add on Nothing.
        errs = New msg_handler
        errs.Init(maxErr, em1)
        wrns = New msg_handler
        wrns.Init(maxWrn, em2)
        infs = New msg_handler
        infs.Init(maxInf, em3)

    End Sub

    '''''''''''''''''''''''''''''''''''''
    ' global message handlers
    Public Sub exc_global(ByVal n As Short)

        ' A runtime error anywhere below, including inside Add, jumps to warn and is reported as
        ' an unrecognized exception.
        On Error GoTo warn

        Select Case n

            ' ERRORS

            Case WP_ERR     ' unknown error
                ' Only the three cases up to the project-duration check end in errs; everything
                ' below the WARNINGS heading goes to wrns except WP_ISTC_NOC1.
                If ru <> 0 Then
                    errs.Add("Неизвестная ошибка - дальнейшая проверка невозможна")
                Else
                    errs.Add("Unknown error - further validation impossible")
                End If

            Case WP_EOF      ' unexpected EOF
                If ru <> 0 Then
                    errs.Add("Неожиданный конец файла - дальнейшая проверка невозможна")
                Else
                    errs.Add("Unexpected end of file - further validation impossible")
                End If

            Case WP_ISTC_DURHI  ' Project duration above 60 months
                If ru <> 0 Then
                    errs.Add("Продолжительность проекта превышает 60 месяцев - автоматическая проверка невозможна")
                Else
                    errs.Add("Project duration above 60 months - automatic validation impossible")
                End If

                '''''''''''''''''''''''''''''''''

                ' WARNINGS

            Case WP_ISTC_TRVHI       ' excessive travel costs
                If ru <> 0 Then
                    wrns.Add("Расходы на командировки превышают 15% полной стоимости проекта")
                Else
                    wrns.Add("Travel expenditures exceed 15% of the total project cost")
                End If

            Case WP_ISTC_C4HI       ' excessive number of days
                If ru <> 0 Then
                    wrns.Add("Число дней по IV категории превышает 10% полных трудозатрат")
                Else
                    wrns.Add("Category IV days exceed 10% of the total project effort")
                End If

            Case WP_ISTC_C4GRHI       ' excessive grants
                If ru <> 0 Then
                    wrns.Add("Гранты по IV категории превышают 10% полной суммы грантов")
                Else
                    wrns.Add("Category IV grants exceed 10% of the total grants")
                End If

            Case WP_ISTC_NOC1 ' no categroy I personnel
                If ru <> 0 Then
                    errs.Add("Нет персонала I категории")
                Else
                    errs.Add("No categroy I personnel")
                End If

            Case Else : GoTo warn
        End Select

        Exit Sub
' warn is reached both from Case Else and from a runtime error; here, unlike the other routines,
' the unknown code goes to the warnings list.
warn:

        If ru <> 0 Then
            wrns.Add("Неизвестное прерывание #" & n)
        Else
            wrns.Add("Unrecognized exception #" & n)
        End If

    End Sub

    '''''''''''''''''''''''''''''''''''''
    ' Programmatic exceptions
    Public Function exc_cell(ByVal n As Short, ByVal i As Short, ByVal T As String, ByVal r As Short, ByVal c As Short) As String

        ' On a runtime error this function jumps to shut and returns m without adding any message.
        On Error GoTo shut

        ' s becomes the message prefix: the unescaped personnel caption, then the lead or
        ' institute part, then the category.
        Dim s As String = ms_word.msw_unesc(cPers)
        Dim m As String

        ' i selects the prefix part: 0 gives ", " & cLead, 3 gives ", " & cInst & "3", and any
        ' negative i adds nothing.
        If i = 0 Then
            m = ", " & cLead
        ElseIf i > 0 Then
            m = ", " & cInst & i
        Else
            m = ""
        End If

        If ru <> 0 Then
            s = s & m & ", Категория " & T & ": "
        Else
            s = s & m & ", Category " & T & ": "
        End If

        ' m is reused here and now holds the cell marker built from row r and column c in colour
        ' CLR_INF. It is set as the return value before any message is added, so the caller gets
        ' the marker whichever branch runs.
        m = ms_word.msw_markc(r, c, CLR_INF)
        exc_cell = m

        Select Case n

            ' WARNINGS

            Case WP_TECH_DAYSFLOAT  ' DAY - cell must conatin int or half-int 
                ' The technical-schedule message uses only the cell marker and leaves out the
                ' personnel prefix s.
                If ru <> 0 Then
                    wrns.Add("Технический календарный план: Число дней должно быть целым или полуцелым в ячейке" & m)
                Else
                    wrns.Add("Technical Schedule: the number of days must be integer or half-integer in cell" & m)
                End If

            Case WP_PERS_BADRATE ' rate must be integer
                If ru <> 0 Then
                    wrns.Add(s & "Дневная ставка должна быть целой в ячейке" & m)
                Else
                    wrns.Add(s & "Daily rate must be integer in cell" & m)
                End If

            Case WP_PERS_RATEHI ' rate too big
                If ru <> 0 Then
                    wrns.Add(s & "Дневная ставка больше $35 в ячейке" & m)
                Else
                    wrns.Add(s & "Daily rate greater than $35 in cell" & m)
                End If

            Case WP_PERS_RATELO ' rate too small
                If ru <> 0 Then
                    wrns.Add(s & "Дневная ставка меньше $10 в ячейке" & m)
                Else
                    wrns.Add(s & "Daily rate below $10 in cell" & m)
                End If

            Case WP_PERS_DAYSHI ' more than 250 days per person per year
                If ru <> 0 Then
                    wrns.Add(s & "Уровень занятости больше 250 в год в ячейке" & m)
                Else
                    wrns.Add(s & "More than 250 days per participant per year in cell" & m)
                End If


            Case WP_PERS_DAYSFLOAT  ' number of days must be integer?
                If ru <> 0 Then
                    wrns.Add(s & "Число дней должно быть целым или полуцелым в ячейке" & m)
                Else
                    wrns.Add(s & "The number of days must be integer or half-integer in cell" & m)
                End If

            ' WP_PERS_EMPTY and WP_PERS_NULL concern the whole table, so they go to infs with the
            ' prefix but no cell marker.
            Case WP_PERS_EMPTY  ' table must be empty
                If ru <> 0 Then
                    infs.Add(s & "Рекомендуется убрать пустую таблицу")
                Else
                    infs.Add(s & "Empty table should rather be omitted")
                End If

            Case WP_PERS_NULL  ' "NONE" must stand insteat of the table, not within it
                If ru <> 0 Then
                    infs.Add(s & "Отсутствие персонала указывается словом ""Нет"" вместо а не внутри таблицы")
                Else
                    infs.Add(s & "The keyword ""None"" should stand instead of the table rather than inside it")
                End If

            ' WP_PERS_NAME to WP_PERS_NOWPN are recorded as errors even though they sit under the
            ' WARNINGS heading.
            Case WP_PERS_NAME ' empty Name
                If ru <> 0 Then
                    errs.Add(s & "Имя не не должо быть пустым в ячейке" & m)
                Else
                    errs.Add(s & "Name must not be empty in cell" & m)
                End If

            Case WP_PERS_FUNC ' empty Role in project
                If ru <> 0 Then
                    errs.Add(s & "Не указана роль в проекте в ячейке" & m)
                Else
                    errs.Add(s & "Function in project is missing in cell" & m)
                End If

            Case WP_PERS_WPN ' incorrect weapon expertise code
                If ru <> 0 Then
                    errs.Add(s & "Неправильный код оружейной деятельности в ячейке" & m)
                Else
                    errs.Add(s & "Incorrect weapon expertise code in cell" & m)
                End If

            Case WP_PERS_NOWPN ' empty weapon expertise code
                If ru <> 0 Then
                    errs.Add(s & "Не указан код оружейной деятельности в ячейке" & m)
                Else
                    errs.Add(s & "Weapon expertise code is missing in cell" & m)
                End If

            ' Unknown codes here are recorded in the errors list, not in warnings as in
            ' exc_global.
            Case Else : GoTo warn

        End Select

        Exit Function
' No Exit precedes shut, so after the unknown-code message control falls through and the marker is
' returned as usual.
warn:

        If ru <> 0 Then
            errs.Add("Неизвестное прерывание #" & n & " - " & s & m)
        Else
            errs.Add("Unrecognized exception #" & n & " - " & s & m)
        End If

shut:

        exc_cell = m

        Exit Function
    End Function

    '''''''''''''''''''''''''''''''''''''
    ' Programmatic exceptions - warnings or info
    Public Sub exc_inst(ByVal n As Short, ByVal i As Short, ByVal T As String)

        ' As in exc_global, a runtime error is reported as an unrecognized exception with code n.
        On Error GoTo warn
        Dim s As String

        ' s names the lead for i = 0 and the institute for i > 0, for example cInst & "2" for i =
        ' 2; a negative i leaves it empty.
        If i = 0 Then
            s = cLead
        ElseIf i > 0 Then
            s = cInst & i
        Else
            s = ""
        End If

        Select Case n

            ' INFO

            Case WP_PERS_NOTC    ' Table không có
                ' Only this code goes to the info list; the caption text T is shown in brackets
                ' after the lead or institute name.
                If ru <> 0 Then
                    infs.Add(s & ": Заголовок без таблицы (" & T & ")")
                Else
                    infs.Add(s & ": a table caption without a table to follow (" & T & ")")
                End If

                ' ERRORS

            Case WP_EMO_NOSUM    ' Missing cATV_SUM
                If ru <> 0 Then
                    errs.Add("Не задана оценочная стоимость - Таблица " & T & ", " & s)
                Else
                    errs.Add("Missing Subtotal - Table " & T & ", " & s)
                End If

            Case WP_EMO_XINST ' no such institute
                If ru <> 0 Then
                    errs.Add("Таблица " & T & ": Институт отсутствует в проекте: " & s)
                Else
                    errs.Add("Table " & T & " - No such institute in the project: " & s)
                End If


            ' The bank-fee checks sit under the ERRORS heading but are added as warnings.
            Case WP_ISTC_NOBF  ' no bank fees
                If ru <> 0 Then
                    wrns.Add("Нет банковских сборов: " & s)
                Else
                    wrns.Add("No bank fees: " & s)
                End If

            Case WP_ISTC_BFLO  ' insufficient bank fees
                If ru <> 0 Then
                    wrns.Add("Банковские сборы меньше 1% от суммы грантов: " & s)
                Else
                    wrns.Add("Bank fees less that 1% of total grants: " & s)
                End If

                ' MISSED
            Case Else : GoTo warn
        End Select

        Exit Sub
warn:

        ' The unknown-code entry repeats the lead or institute name so the source can still be
        ' found.
        If ru <> 0 Then
            errs.Add("Неизвестное прерывание #" & n & " - " & s)
        Else
            errs.Add("Unrecognized exception #" & n & " - " & s)
        End If

    End Sub

    '''''''''''''''''''''''''''''''''''''
    ' Programmatic exceptions - old-style errors
    Public Sub exc_str(ByVal n As Short, ByVal T As String)

        On Error GoTo warn

        Select Case n

            Case WP_FMT_HD  ' programmatic error (нет заголовка)
                ' s is declared inside this Case, so it exists only for the heading-missing
                ' message.
                Dim s As String
                If ru <> 0 Then
                    s = "Отсутствует заголовок: "
                Else
                    s = "Heading missing: "
                End If

                errs.Add(s & T)

                ' WARNINGS

            Case WP_ISTC_DURLO  ' (Project duration is less than %s months)
                ' T is inserted as the month count, so the caller passes the threshold already
                ' formatted as text.
                If ru <> 0 Then
                    wrns.Add("Продолжительность проекта менее " & T & " месяцев")
                Else
                    wrns.Add("Project duration below " & T & " months")
                End If

                ' ERRORS

            Case WP_EMO_NOTOT ' no subtotal - общая оценочная стоимость
                If ru <> 0 Then
                    errs.Add("Нет строки 'Общая оценочная стоимость' - Таблица " & T)
                Else
                    errs.Add("No table row with 'Estimated TOTAL COST' - Table " & T)
                End If

            Case WP_ISTC_PDGOH  ' PDG overhead is not zero
                If ru <> 0 Then
                    errs.Add("PDG не должны иметь накладных расходов (в РП " & T & ")")
                Else
                    errs.Add("Overhead must be zero for PDG (" & T & " in the WP)")
                End If

            Case WP_ISTC_PDGEQ  ' PDG costs are not zero
                If ru <> 0 Then
                    errs.Add("PDG не должны иметь расходов на оборудование (в РП " & T & ")")
                Else
                    errs.Add("Equipment expenses must be zero for PDG (" & T & " in the WP)")
                End If

            Case WP_ISTC_PDGGR  ' incorrect proportion of PDG grants
                If ru <> 0 Then
                    errs.Add("Гранты в PDG не должны быть меньше 50% полных расходов (в РП: " & T & ")")
                Else
                    errs.Add("Grants must be over 50% of total expensesfor PDG (currently, " & T & ")")
                End If

            Case Else : GoTo warn
        End Select

        Exit Sub
warn:

        ' Unknown codes and runtime errors go to errs with T appended.
        If ru <> 0 Then
            errs.Add("Неизвестное прерывание #" & n & " - " & T)
        Else
            errs.Add("Unrecognized exception #" & n & " - " & T)
        End If

    End Sub

    '''''''''''''''''''''''''''''''''''''
    ' Programmatic exceptions - two texts: the heading expected and the one found, or two values
    Public Sub exc_strstr(ByVal n As Short, ByVal T1 As String, ByVal T2 As String)

        ' exc_stop is cleared on every call, so a cancel from an earlier call does not carry over;
        ' the caller should read it right after this call returns.
        exc_stop = False
        On Error GoTo warn

        Select Case n

            Case WP_FMT_AI, WP_FMT_WP, WP_FMT_I, WP_FMT_PT  ' heading differs: T1 expected, T2 found on the current line
                ' The four buttons read insert, replace, skip and cancel, and the body shows the
                ' text found (T2) above the text expected (T1).
                tool_dlg4(kwd(ru, k_hd), cErrPch & vbLf & T2 & vbLf & cErrPcx & vbLf & T1, kwd(ru, k_ins), kwd(ru, k_rep), kwd(ru, k_skp), kwd(ru, k_can))
                ' fri holds the button chosen: 1 inserts, 2 replaces, 3 skips, and any other value
                ' is treated as cancel.
                Select Case fri
                    Case 1, 2  ' Insert T1 above the line found, or Replace the line with it
                        ' For insert, collapsing the selection to its start makes TypeText add T1
                        ' before the found line. For replace the selection is left as it is, so
                        ' the typed text takes its place.
                        If fri = 1 Then Application.Selection.Collapse(wdCollapseStart)
                        Dim p As Integer = Application.Selection.Start
                        ' Chr(13) ends the typed heading as a paragraph of its own in Word.
                        Application.Selection.TypeText(T1 & Chr(13))
                        ' The cursor stays on the line typed, so the next heading check reads the
                        ' line after it.
                        Application.Selection.Start = p
                    ' Skipping leaves the document unchanged but still records a heading-missing
                    ' error for T1.
                    Case 3  ' Skip
                        exc_str(WP_FMT_HD, T1)
                    ' Cancel records the same error and also sets exc_stop so the caller can end
                    ' the check.
                    Case Else  ' Cancel, or the dialog failed
                        exc_str(WP_FMT_HD, T1)
                        exc_stop = True
                End Select

                ' WARNINGS

            Case WP_ISTC_GRLO  ' grants less than 50% of funding (T1 grants, T2 funding)
                ' With grants T1 = "40000" and funding T2 = "100000", the entry reads cWrnNgr & "
                ' (40000 / 100000)"; an empty T1 leaves only cWrnNgr.
                If T1 <> "" Then
                    wrns.Add(cWrnNgr & " (" & T1 & " / " & T2 & ")")
                Else
                    wrns.Add(cWrnNgr)
                End If

            Case Else : GoTo warn
        End Select

        Exit Sub
warn:

        ' Only T1 is appended to the unknown-code error; T2 is dropped.
        If ru <> 0 Then
            errs.Add("Неизвестное прерывание #" & n & " - " & T1)
        Else
            errs.Add("Unrecognized exception #" & n & " - " & T1)
        End If

    End Sub

    '''''''''''''''''''''''''''''''''''''
    Public Sub errad(ByVal s As String)
        ' Adds preformatted text to the errors list as it is, without a code or a language choice.
        errs.Add(s)
    End Sub

    '''''''''''''''''''''''''''''''''''''
    Public Sub wrnad(ByVal s As String)
        ' Same as errad, but for the warnings list.
        wrns.Add(s)
    End Sub

    '''''''''''''''''''''''''''''''''''''
    Public Sub infad(ByVal s As String)
        ' Same as errad, but for the info list.
        infs.Add(s)
    End Sub


End Module
