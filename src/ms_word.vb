' Wraps a single late-bound Word instance for reading and marking documents. msw_open creates or
' reuses the shared Application and records the Windows decimal separator, and msw_close releases
' it. The find and movement functions all act on Application.Selection, so each call starts where
' the previous one left the caret. msw_down walks the text line by line and reports through the
' msw_err, msw_eof and msw_tbl flags. When it stops in a table, the cell readers (msw_txtc,
' msw_intc, msw_lngc, msw_dblc, msw_markc) read from the shared Table field, which must be set
' before they are called.
Imports Microsoft.Office.Interop

Module ms_word
    ''' <summary>
    ''' Filled by msw_open. msw_dblc uses it to rebuild a number with the local separator before
    ''' converting it, so msw_open must run before any double is read from a cell.
    ''' </summary>
    Public DecimalSeparator As String
    ''' <summary>
    ''' Numeric values of Word's enumerations, declared as Short so they can be passed to late-bound
    ''' calls. Some values repeat across groups, such as wdGoToAbsolute and wdGoToFirst both being
    ''' 1, because each group belongs to a different enumeration.
    ''' </summary>
    Public Const wdCharHyphen As Short = 31
    Public Const wdListSeparator As Short = 17
    Public Const wdDecimalSeparator As Short = 18
    Public Const wdThousandsSeparator As Short = 19
    Public Const wdTimeSeparator As Short = 24
    Public Const wdCurrencyCode As Short = 20
    Public Const wd24HourClock As Short = 21
    Public Const wdInternationalAM As Short = 22
    Public Const wdInternationalPM As Short = 23
    Public Const wdDateSeparator As Short = 25
    Public Const wdProductLanguageID As Short = 26
    ' wdField named constants
    Public Const wdFieldEmpty As Short = -1
    Public Const wdFieldPage As Short = 33
    Public Const wdCharacter As Short = 1
    Public Const wdWord As Short = 2
    Public Const wdSentence As Short = 3
    Public Const wdParagraph As Short = 4
    Public Const wdLine As Short = 5
    Public Const wdStory As Short = 6
    Public Const wdScreen As Short = 7
    Public Const wdSection As Short = 8
    Public Const wdColumn As Short = 9
    Public Const wdRow As Short = 10
    Public Const wdWindow As Short = 11
    Public Const wdCell As Short = 12
    Public Const wdTable As Short = 15
    Public Const wdSectionBreakNextPage As Short = 2
    Public Const wdSectionBreakContinuous As Short = 3
    Public Const wdSectionBreakEvenPage As Short = 4
    Public Const wdSectionBreakOddPage As Short = 5
    Public Const wdLineBreak As Short = 6
    Public Const wdPageBreak As Short = 7
    Public Const wdColumnBreak As Short = 8
    Public Const wdMove As Short = 0
    Public Const wdExtend As Short = 1
    Public Const wdGoToSection As Short = 0
    Public Const wdGoToPage As Short = 1
    Public Const wdGoToTable As Short = 2
    Public Const wdGoToLine As Short = 3
    Public Const wdGoToHeading As Short = 11
    Public Const wdGoToAbsolute As Short = 1
    Public Const wdGoToFirst As Short = 1
    Public Const wdGoToLast As Short = -1
    Public Const wdGoToNext As Short = 2
    Public Const wdGoToPrevious As Short = 3
    Public Const wdGoToRelative As Short = 2
    Public Const wdFindStop As Short = 0
    Public Const wdFindContinue As Short = 1
    Public Const wdFindAsk As Short = 2
    Public Const wdReplaceNone As Short = 0
    Public Const wdReplaceOne As Short = 1
    Public Const wdReplaceAll As Short = 2
    Public Const wdCollapseEnd As Short = 0
    Public Const wdCollapseStart As Short = 1
    Public Const wdWithInTable As Short = 12
    Public Const wdMaximumNumberOfRows As Short = 15
    Public Const wdMaximumNumberOfColumns As Short = 18
    Public Const wdSeekMainDocument As Short = 0
    Public Const wdSeekPrimaryHeader As Short = 1
    Public Const wdSeekFirstPageHeader As Short = 2
    Public Const wdSeekEvenPagesHeader As Short = 3
    Public Const wdSeekPrimaryFooter As Short = 4
    Public Const wdSeekFirstPageFooter As Short = 5
    Public Const wdSeekEvenPagesFooter As Short = 6
    Public Const wdSeekFootnotes As Short = 7
    Public Const wdSeekEndnotes As Short = 8
    Public Const wdSeekCurrentPageHeader As Short = 9
    Public Const wdSeekCurrentPageFooter As Short = 10
    Public Const wdStyleNormal As Short = -1
    Public Const wdStyleHeading1 As Short = -2
    Public Const wdStyleHeading2 As Short = -3
    Public Const wdStyleHeading3 As Short = -4
    Public Const wdStyleHeading4 As Short = -5
    Public Const wdStyleNormalIndent As Short = -29
    Public Const wdAuto As Short = 0
    ' Highlight colors
    Public Const wdNoHighlight As Short = 0
    Public Const wdBlack As Short = 1
    Public Const wdBlue As Short = 2
    Public Const wdTurquoise As Short = 3
    Public Const wdBrightGreen As Short = 4
    Public Const wdPink As Short = 5
    Public Const wdRed As Short = 6
    Public Const wdYellow As Short = 7
    Public Const wdWhite As Short = 8
    Public Const wdDarkBlue As Short = 9
    Public Const wdTeal As Short = 10
    Public Const wdGreen As Short = 11
    Public Const wdViolet As Short = 12
    Public Const wdDarkRed As Short = 13
    Public Const wdDarkYellow As Short = 14
    Public Const wdGray50 As Short = 15
    Public Const wdGray25 As Short = 16
    ' Texture consts
    Public Const wdTextureNone As Short = 0
    Public Const wdTexture2Pt5Percent As Short = 25
    Public Const wdTexture5Percent As Short = 50
    Public Const wdTexture7Pt5Percent As Short = 75
    Public Const wdTexture10Percent As Short = 100
    Public Const wdTexture12Pt5Percent As Short = 125
    Public Const wdTexture15Percent As Short = 150
    Public Const wdTexture17Pt5Percent As Short = 175
    Public Const wdTexture20Percent As Short = 200
    Public Const wdTextureSolid As Short = 1000
    Public Const wdTextureDarkHorizontal As Short = -1
    Public Const wdTextureDarkVertical As Short = -2
    Public Const wdTextureDarkDiagonalDown As Short = -3
    Public Const wdTextureDarkDiagonalUp As Short = -4
    Public Const wdTextureDarkCross As Short = -5
    Public Const wdTextureDarkDiagonalCross As Short = -6
    Public Const wdTextureHorizontal As Short = -7
    Public Const wdTextureVertical As Short = -8
    Public Const wdTextureDiagonalDown As Short = -9
    Public Const wdTextureDiagonalUp As Short = -10
    Public Const wdTextureCross As Short = -11
    Public Const wdTextureDiagonalCross As Short = -12
    Public Const wdNoProofing As Short = 1024
    Public Const wdNormalView As Short = 1
    Public Const wdOutlineView As Short = 2
    Public Const wdPageView As Short = 3
    Public Const wdPrintPreview As Short = 4
    Public Const wdMasterView As Short = 5
    Public Const wdOnlineView As Short = 6
    Public Const wdPaneNone As Short = 0
    Public Const wdPanePrimaryHeader As Short = 1
    Public Const wdPaneFirstPageHeader As Short = 2
    Public Const wdPaneEvenPagesHeader As Short = 3
    Public Const wdPanePrimaryFooter As Short = 4
    Public Const wdPaneFirstPageFooter As Short = 5
    Public Const wdPaneEvenPagesFooter As Short = 6
    Public Const wdPaneFootnotes As Short = 7
    Public Const wdPaneEndnotes As Short = 8
    Public Const wdPaneFootnoteContinuationNotice As Short = 9
    Public Const wdPaneFootnoteContinuationSeparator As Short = 10
    Public Const wdPaneFootnoteSeparator As Short = 11
    Public Const wdPaneEndnoteContinuationNotice As Short = 12
    Public Const wdPaneEndnoteContinuationSeparator As Short = 13
    Public Const wdPaneEndnoteSeparator As Short = 14
    Public Const wdPaneComments As Short = 15
    Public Const wdPaneCurrentPageHeader As Short = 16
    ' Wrap consts
    Public Const wdWrapSquare As Short = 0
    Public Const wdWrapTight As Short = 1
    Public Const wdWrapThrough As Short = 2
    Public Const wdWrapNone As Short = 3
    Public Const wdWrapTopBottom As Short = 4
    ' Print constants
    Public Const wdPrintAllDocument As Short = 0
    Public Const wdPrintSelection As Short = 1
    Public Const wdPrintCurrentPage As Short = 2
    Public Const wdPrintFromTo As Short = 3
    Public Const wdPrintRangeOfPages As Short = 4
    Public Const wdDialogFilePrint As Short = 88
    ' Additional dialog constants
    Public Const wdDialogConnect As Short = 420
    Public Const wdDialogControlRun As Short = 235
    Public Const wdDialogConvertObject As Short = 392
    Public Const wdDialogCopyFil As Short = 300
    Public Const wdDialogDocumentStatistics As Short = 78
    Public Const wdDialogDrawAlign As Short = 634
    Public Const wdDialogDrawSnapToGrid As Short = 633
    Public Const wdDialogEditAutoText As Short = 985
    Public Const wdDialogEditFind As Short = 112
    Public Const wdDialogEditGoTo As Short = 896
    Public Const wdDialogEditLinks As Short = 124
    Public Const wdDialogEditObject As Short = 125
    Public Const wdDialogEditPasteSpecial As Short = 111
    Public Const wdDialogEditReplace As Short = 117
    Public Const wdDialogEditTOACategory As Short = 625
    Public Const wdDialogFileFind As Short = 99
    Public Const wdDialogFileNew As Short = 79
    Public Const wdDialogFileOpen As Short = 80
    Public Const wdDialogFilePageSetup As Short = 178
    Public Const wdDialogFilePrintSetup As Short = 97
    Public Const wdDialogFileRoutingSlip As Short = 624
    Public Const wdDialogFileSaveAs As Short = 84
    ' General text alignment and other constants
    Public Const wdAlignParagraphLeft As Short = 0
    Public Const wdAlignParagraphCenter As Short = 1
    Public Const wdAlignParagraphRight As Short = 2
    Public Const wdAlignParagraphJustify As Short = 3
    Public Const wdAlignRowLeft As Short = 0
    Public Const wdAlignRowCenter As Short = 1
    Public Const wdAlignRowRight As Short = 2
    Public Const wdAlignPageNumberLeft As Short = 0
    Public Const wdAlignPageNumberCenter As Short = 1
    Public Const wdAlignPageNumberRight As Short = 2
    Public Const wdListLevelAlignLeft As Short = 0
    Public Const wdListLevelAlignCenter As Short = 1
    Public Const wdListLevelAlignRight As Short = 2
    Public Const wdAlignTabLeft As Short = 0
    Public Const wdAlignTabCenter As Short = 1
    Public Const wdAlignTabRight As Short = 2
    Public Const wdAlignTabDecimal As Short = 3
    Public Const wdAlignTabBar As Short = 4
    Public Const wdAlignTabList As Short = 6
    ''' <summary>
    ''' The one Word instance shared by every function here. Nothing means no instance is held.
    ''' </summary>
    Public Application As Word.Application
    ''' <summary>
    ''' Table the cell functions read from. Row and column indexes start at 1, and msw_close clears
    ''' it.
    ''' </summary>
    Public Table As Word.Table
    ''' <summary>
    ''' Status flags set by msw_down: a trapped error, reaching the end of the document, and
    ''' stopping inside a table.
    ''' </summary>
    Public msw_err As Boolean
    Public msw_eof As Boolean
    Public msw_tbl As Boolean

    ' Code to open msword
    ' Optional string to open file with
    Public Function msw_open(ByRef s As String) As Short
        ' Returns -1 (True as a Short) on success and 0 on failure, so callers can test the result
        ' with If or Not.
        On Error GoTo errh
        DecimalSeparator = utl_decsep()
        ' An instance that is already held is reused. Only when none is held is a new one created
        ' through the late-bound CreateObject.
        If Not IsNothing(Application) Then
            If Application Is Nothing Then Application = CreateObject("Word.Application")
        Else
            Application = CreateObject("Word.Application")
        End If
        If Application Is Nothing Then Return 0
        ' The opened file becomes the active document, which msw_close later closes.
        If s <> "" Then Application.Documents.Open(FileName:=s)
        Return -1
errh:
        ' Any failure drops the reference, so later checks see no instance and this call returns
        ' 0.
        Application = Nothing
        Return 0
    End Function

    Public Sub msw_close()
        ' Releases the table first, because its cells belong to the document that is about to
        ' close.
        Table = Nothing
        If IsNothing(Application) Then
        ElseIf Application Is Nothing Then
        Else
            ' Only the active document is closed before Word quits.
            If Application.ActiveDocument IsNot Nothing Then
                Application.ActiveDocument.Close()
            End If
            Application.Quit()
            Application = Nothing
        End If
    End Sub

    ' Return decimal separator as currently set in Windows
    Public Function msw_decsep() As Object
        On Error GoTo error_handler
        Dim results As Object
        Dim k As Short
        ' Word is opened only when no instance is held, and k records whether this call opened it.
        ' The instance is then closed again only in that case, so a caller's running instance is
        ' left alone.
        If Application Is Nothing Then
            Dim s As String = ""
            k = msw_open(s)
            ' msw_open returns -1 or 0, so Not k is True only when the open failed.
            If Not k Then
                Return ""
            End If
        Else
            k = 0
        End If
        ' Reads Word's International setting for the decimal separator, passing the constant 18.
        results = Application.International(wdDecimalSeparator)
        If k Then msw_close()
        Return results
error_handler:
        Return ""
    End Function

    ' Return date separator as currently set in Windows
    Public Function msw_datesep() As Object
        On Error GoTo error_handler
        Dim results As Object, fs As Object
        ' Same ownership pattern as msw_decsep: fs is True only when this call started Word, and
        ' only then is it closed afterwards.
        If Application Is Nothing Then
            fs = msw_open("")
            If Not fs Then Return ""
        Else
            fs = False
        End If
        results = Application.International(wdDateSeparator)
        If fs Then msw_close()
        Return results
error_handler:
        msw_datesep = ""
    End Function

    ' Returns string with no spaces, decimal or comma
    Public Function msw_normal(ByRef t As String) As String
        On Error GoTo errh
        Dim l As Short : Dim c As Short : Dim s As String
        ' Keeps only characters whose code is above 32 and that are not a comma or a period. For
        ' example, "1 234,5" becomes "12345". The minus sign is kept.
        l = Len(t) : s = ""
        For c = 1 To l : Dim d As String
            d = Mid(t, c, 1)
            If Asc(d) > 32 And d <> "," And d <> "." Then s += d
        Next c
        Return s
errh:
        Return ""
    End Function

    ' Get the current line as a string
    Public Function msw_txt() As String
        On Error GoTo errh
        Dim r As String
        ' Moves the caret to the start of the current line and selects the whole line. The
        ' selection stays on that line after the call, which msw_next and msw_down rely on.
        Application.Selection.HomeKey(Unit:=wdLine)
        Application.Selection.Expand(Unit:=wdLine)
        r = Application.Selection.Text
        Return utl_trimx(r)
errh:
        Return ""
    End Function

    ' Returns the contents of a cell
    Public Function msw_txtc(ByVal r As Short, ByVal c As Short) As String
        On Error GoTo errh
        Dim t As String
        ' A row or column outside the table raises an error. That is reported as the text
        ' "<error>", which the numeric readers test for.
        t = Table.Cell(r, c).Range.Text
        Return utl_trim(t)
errh:
        Return "<error>"
    End Function

    ' Returns numeric integer only
    Public Function msw_intc(ByVal r As Short, ByVal c As Short) As Short
        ' Short range only: a cell holding "40,000" is reduced to "40000", which overflows and
        ' returns -1. msw_lngc is the wider version. An empty cell returns 0, and failures return
        ' -1.
        On Error GoTo errh
        Dim s As String : Dim x As String
        s = msw_txtc(r, c) : If s = "<error>" Then GoTo errh
        x = msw_normal(s) : If x = "" Then Return 0
        ' The implicit String-to-Short conversion raises an error on leftover letters, and that
        ' also returns -1.
        Return x
errh:
        Return -1
    End Function

    ' Returns a numeric double.  Works in decimal numbers ( 234.2) or
    '  european (234,2).
    Public Function msw_dblc(ByVal r As Short, ByVal c As Short) As Double
        On Error GoTo errh
        Dim s As String : Dim u As String
        Dim x As String : Dim z As String : Dim f As Short
        s = msw_txtc(r, c) : If s = "<error>" Then GoTo errh
        ' False converts to 0, so an empty cell returns 0.
        If s = "" Then Return False
        f = Len(s)
        ' A separator in the second-to-last position is treated as a decimal point with one digit.
        ' "234,5" has f=5 and a comma at position 4, so it becomes "234" plus the separator plus
        ' "5".
        If f > 1 Then
            z = Mid(s, f - 1, 1)
            If z = "." Or z = "," Then
                u = Left(s, f - 2)
                x = msw_normal(u) & DecimalSeparator & Mid(s, f, 1)
                GoTo process
            End If
        End If
        ' A separator in the third-to-last position means two decimals. "1.234,56" has f=8 and a
        ' comma at 6, so u="1.234", which normalises to "1234", giving 1234 and 56 hundredths. A
        ' separator further left is treated as a thousands mark: "1.234" falls through to 1234.
        If f > 2 Then
            z = Mid(s, f - 2, 1)
            If z = "." Or z = "," Then
                u = Left(s, f - 3)
                x = msw_normal(u) & DecimalSeparator & Mid(s, f - 1, 2)
                GoTo process
            End If
        End If
        x = msw_normal(s)
process:
        ' The string is converted to Double using the current Windows separator, which is why
        ' DecimalSeparator is spliced in above.
        If x <> "" Then Return x
        Return -1
errh:
        Return -1
    End Function

    ' Highlights a cell and returns a description of its row and column
    Public Function msw_markc(ByVal r As Short, ByVal c As Short, ByVal b As Integer) As String
        On Error GoTo errh
        Dim r1 As Long : Dim t1 As String : Dim t2 As String : Dim t3 As String
        Dim selCells As Object
        ' Selects the cell and colours its background with colour index b, with the texture
        ' cleared so the colour shows solid. The selection stays on that cell.
        Table.Cell(r, c).Select()
        selCells = Application.Selection.Cells
        With selCells.Shading
            .Texture = wdTextureNone
            .BackgroundPatternColorIndex = b
        End With
        ' The row label is the first non-empty cell scanning row r from column 1. Past the last
        ' column msw_txtc returns "<error>", which is not empty, so the loop always ends.
        r1 = 1 : t1 = ""
        While t1 = ""
            t2 = msw_txtc(r, r1)
            t1 = utl_trimx(t2)
            r1 = r1 + 1
        End While
        ' The column label is taken from row 1 of the same column.
        t2 = msw_txtc(1, c)
        t3 = utl_trimx(t2)
        Return (" row (" & t1 & ") column (" & t3 & ")")
errh:
        ' On failure, returns the raw coordinates with a question mark, for example " (3,2)?".
        Return (" (" & r & "," & c & ")?")
    End Function

    ' Finds a string of text, goto it.
    Public Function msw_find(ByVal m As Short, ByRef s As String) As Short
        On Error GoTo errh
        ' A non-zero m restarts the search at the top of the document. Otherwise the selection
        ' collapses to its end, so a repeated search continues after the previous hit instead of
        ' finding it again.
        If m Then
            Application.Selection.HomeKey(Unit:=wdStory, Extend:=wdMove)
        Else
            Application.Selection.Collapse(wdCollapseEnd)
        End If
        With Application.Selection.Find
            ' On success Execute selects the found text. Wrap is set to stop, so the search never
            ' restarts from the top, and the result comes back as -1 or 0.
            msw_find = .Execute(FindText:=s, MatchSoundsLike:=False, MatchWholeWord:=False,
                MatchWildCards:=False, MatchCase:=False, MatchAllWordForms:=False,
                Forward:=True, Wrap:=wdFindStop, Format:=False)
        End With
        Exit Function
errh:
        msw_find = False
    End Function

    ' Returns the next to be encountered string (sgl. non whitespace) in the
    ' document and also goes to the item
    Public Function msw_next() As String
        On Error GoTo errh
        Dim r As String = ""
        Dim c As Integer
        ' Steps one line at a time. If GoToNext leaves the start position unchanged, the document
        ' has ended and an empty string is returned. Lines inside tables are skipped, and so are
        ' lines that trim to nothing.
        While (r = "")
            Application.Selection.Collapse(wdCollapseStart)
            c = Application.Selection.Start
            Application.Selection.GoToNext(wdGoToLine)
            If Application.Selection.Start = c Then Exit While
            If Not Application.Selection.Information(wdWithInTable) Then
                r = msw_txt()
            End If
        End While
        Return r
errh:
        Return ""
    End Function

    Public Sub msw_viewnormal()
        ' Applies normal view to the active pane when the window is not split, and otherwise to
        ' the window's view.
        If Application.ActiveWindow.View.SplitSpecial = wdPaneNone Then
            Application.ActiveWindow.ActivePane.View.Type = wdNormalView
        Else
            Application.ActiveWindow.View.Type = wdNormalView
        End If
    End Sub

    Public Function msw_leave() As Short
        On Error GoTo errh
        Dim direction As Object
        ' Expanding the selection to the enclosing table and then collapsing it takes the caret
        ' out of the table. Any error returns False.
        Application.Selection.Expand(wdTable)
        Application.Selection.Collapse(direction)
        Return True
errh:
        Return False
    End Function

    ' Identical to msw_find, except it uses wildcards
    Public Function msw_findwc(ByVal m As Short, ByRef s As String) As Short
        On Error GoTo errh
        If m Then
            Application.Selection.HomeKey(Unit:=wdStory, Extend:=wdMove)
        Else
            Application.Selection.Collapse(wdCollapseEnd)
        End If
        With Application.Selection.Find
            ' Same as msw_find, except that s is interpreted with Word's wildcard syntax.
            msw_findwc = .Execute(FindText:=s, MatchSoundsLike:=False, MatchWholeWord:=False,
                MatchWildCards:=True, MatchCase:=False, MatchAllWordForms:=False,
                Forward:=True, Wrap:=wdFindStop, Format:=False)
        End With
        Exit Function
errh:
        msw_findwc = False
    End Function

    ' Converts strange esc sequences beginning with ^ in the original text
    '  strings to usable text.  Thus, ^n becomes a space.
    ' Assumes a string is always terminated with a sequence
    Public Function msw_unesc(ByRef s As String) As String
        On Error GoTo errh
        Dim t As String : Dim b As Short : Dim w As Short : Dim q As Short
        ' Each "^" and the single character after it become one space. "a^nb" gives b=4; q=2 adds
        ' "a " and sets w=4; then w=b appends "b", giving "a b". For "a^n", w becomes 4, which is
        ' past b=3, so the loop stops with "a ".
        t = "" : b = Len(s) : w = 1
        Do While True
            ' When only the last character remains, it is appended as is, whether or not it is a
            ' "^".
            If w = b Then
                t = t & Mid(s, w) : Exit Do
            End If
            q = InStr(w, s, "^")
            If q > 0 Then
                t = t & Mid(s, w, q - w) & " " : w = q + 2
            Else
                t = t & Mid(s, w) : Exit Do
            End If
            If w > b Then Exit Do
        Loop
        Return t
errh:
        Return s
    End Function

    ' Sets document language to no proofing, preventing Word from
    ' highlighting spelling errors incorrectly.
    Public Sub msw_noproof()
        ' Selects the whole story and marks it as not proofed. The selection is left covering the
        ' entire story.
        Application.Selection.WholeStory()
        Application.Selection.LanguageID = wdNoProofing
    End Sub

    ' Returns False when it's unable to go to the next header anymore.
    Public Function msw_nexthf() As Short
        On Error GoTo errh
        ' Relies on Word raising an error once no further header or footer exists. That error is
        ' what turns into the False result.
        Application.ActiveWindow.ActivePane.View.NextHeaderFooter()
        Return True
errh:
        Return False
    End Function

    ' Returns numeric integer only
    Public Function msw_lngc(ByVal r As Short, ByVal c As Short) As Integer
        ' Same as msw_intc, but returns a 32-bit Integer, so values such as 40000 convert instead
        ' of failing.
        On Error GoTo errh
        Dim s As String : Dim x As String
        s = msw_txtc(r, c) : If s = "<error>" Then GoTo errh
        x = msw_normal(s)
        If x = "" Then Return 0
        Return x
errh:
        Return -1
    End Function

    ' Moves down.  Like msw_next only more
    Public Function msw_down() As String
        On Error GoTo errh
        Dim n As String
        ' Flags are reset on every call, so each result describes only this move.
        msw_err = False : msw_eof = False
        ' When already in a table, the move first leaves it, and the text read next is the line
        ' after the table.
        If Application.Selection.Information(wdWithInTable) Then
            msw_leave()
        Else
            Application.Selection.GoToNext(wdGoToLine)
        End If
        msw_tbl = False : n = msw_txt()
        ' Skips lines that trim to empty. The loop stops without text in two cases: the caret
        ' cannot advance, which sets msw_eof, or the caret has entered a table. In either case n
        ' stays "".
        Do While n = ""
            Dim c As Integer
            Application.Selection.Collapse(wdCollapseStart)
            c = Application.Selection.Start
            Application.Selection.GoToNext(wdGoToLine)
            If Application.Selection.Start = c Then msw_eof = True : Exit Do
            If Application.Selection.Information(wdWithInTable) Then Exit Do
            n = msw_txt()
        Loop
        ' msw_tbl tells the caller that the caret stopped inside a table, so the cell functions
        ' should be used instead of the returned text.
        If Application.Selection.Information(wdWithInTable) Then msw_tbl = True
        Return n
errh:
        ' Any error returns an empty string with msw_err set, which separates a failure from an
        ' ordinary empty result.
        msw_err = True
        Return ""
    End Function
End Module
