Imports System.IO
Imports Xunit

''' <summary>One fault in a correct work plan for each check, found through the start.</summary>
Public Class CheckTests

    <Fact>
    Sub SectionsReadInstitutionsAndDurationAndReportAMissingSection()
        Dim l = WorkPlan.Lines(0)
        ' With the heading line gone the check stops, but the expected values show that
        ' institutions and duration were read first: 33 months matches 11 quarters (33 / 3) and 3
        ' years (33 / 12 = 2.75, rounded up), as 9 months gives 3 and 1 in RulesTests.
        l.Remove("4. Scope of Activities")
        WorkPlan.Check(l)
        Assert.Equal("Section missing : 4. Scope of Activities" & vbLf & "Incorrect section sequence. No further validation done.", errs.Text)
        Assert.Equal({"Lead Institute", "Partner Institute"}, {ip(0), ip(1)})
        Assert.Equal({1, 33, 11, 3}, {vInst, vDur, vQuarters, vYears})
    End Sub

    <Fact>
    Sub WrongScheduleTotalIsReportedInTheErrorsFileTheSummaryAndTheCell()
        Dim l = WorkPlan.Lines(0)
        ' The seven 110s and four 120s add to 770 + 480 = 1250, so 1200 is the one wrong value in
        ' the row.
        WorkPlan.Change(l, "|TOTAL|110|110|110|110|110|110|110|120|120|120|120|1250", "|TOTAL|110|110|110|110|110|110|110|120|120|120|120|1200")
        Dim u = WorkPlan.Check(l)
        Dim err = src_dir & "1234.err"
        Assert.Equal({"Table contains errors: 7. Technical Schedule", "Incorrect values in cells row (TOTAL) column (Total)"}, File.ReadAllLines(err))
        ' Only the first four lines of the first message shown are compared, joined again with
        ' vbLf.
        Assert.Equal("WP Validator 2.2.1" & vbLf & "Validation completed" & vbLf & "Errors listed in file " & err & vbLf & "No warnings", u.Seen(0).Split(vbLf).Take(4).Aggregate(Function(a, b) a & vbLf & b))
        Assert.StartsWith("\", err)
        ' Column 13 is the Total cell: the TOTAL label, eleven quarter cells, then the total.
        Assert.Equal(CLR_SUM, WorkPlan.Shade("7.^wTechnical^wSchedule", 6, 13))
    End Sub

    <Fact>
    Sub DailyRateAboveThirtyFiveIsWarnedAndMarked()
        Dim l = WorkPlan.Lines(0)
        ' Name A's rate rises to 36, above 35, but 36 × 250 still gives 9000; Name B's 20 × 250
        ' still gives 5000; and the days still add to 250 + 250 = 500, as 300 + 200 did. The rate
        ' is therefore the only fault, which is why the errors text is expected to be empty.
        WorkPlan.Change(l, "|Name A|1960|Head|1.1|Manager|30|300|9000", "|Name A|1960|Head|1.1|Manager|36|250|9000")
        WorkPlan.Change(l, "|Name B|1970|Lead|2.1, 4.2|Engineer|25|200|5000", "|Name B|1970|Lead|2.1, 4.2|Engineer|20|250|5000")
        WorkPlan.Check(l)
        Assert.Equal("", errs.Text)
        Assert.Equal("8. Personnel Commitments, Leading Institution, Category I: Daily rate greater than $35 in cell row (Name A) column (Rate)", wrns.Text)
        ' Column 6 is the rate cell of Name A's row: name, year, role, tasks, title, then rate.
        Assert.Equal(CLR_INF, WorkPlan.Shade(cPersCat1, 2, 6))
    End Sub

    <Fact>
    Sub FinancialTableSumErrorsAreMarked()
        Dim l = WorkPlan.Lines(0)
        ' Row 4's three (2) values now add to 5100 + 5000 + 4000 = 14100 against its Total (2) of
        ' 14000, and the same cell upsets Row 8's Y1 (2) value, so two cells are expected.
        WorkPlan.Change(l, "|Row 4||||2500||5000||5000||4000||14000", "|Row 4||||2500||5100||5000||4000||14000")
        WorkPlan.Check(l)
        Assert.Equal("Table contains errors: Estimated Aggregated Expenditures by Leading Institution" & vbLf &
            "Incorrect values in cells row (Row 8) column (Y1 (2)) row (Row 4) column (Total (2))", errs.Text)
        Assert.Equal(CLR_SUM, WorkPlan.Shade("TABLE^w1-1", 8, 7))
    End Sub

    <Fact>
    Sub EquipmentItemTotalOtherThanQuantityTimesUnitPriceIsMarked()
        Dim l = WorkPlan.Lines(0)
        ' The quantity 1 × unit price 2900 no longer gives the total 3000 in column 7.
        WorkPlan.Change(l, "|1|X|Spectrometer|1-2|1|3000|3000", "|1|X|Spectrometer|1-2|1|2900|3000")
        WorkPlan.Check(l)
        Assert.Equal("Table contains errors: TABLE 2" & vbLf & "Incorrect values in cells row (1) column (Total)", errs.Text)
        Assert.Equal(CLR_SUM, WorkPlan.Shade("TABLE 2", 7, 7))
    End Sub

    <Fact>
    Sub OtherDirectCostQuartersOutsideTheProjectAreMarked()
        Dim l = WorkPlan.Lines(0)
        ' With 33 months there are only 11 quarters, so 9-12 reaches past the project; RulesTests
        ' shows get_qts rejecting "9-12" when vQuarters is 11, and the expected subtotal error
        ' follows from that row.
        WorkPlan.Change(l, "|1|5.2|Internet|1-4|1|600|600", "|1|5.2|Internet|9-12|1|600|600")
        WorkPlan.Check(l)
        Assert.Equal("Table contains errors: TABLE 4" & vbLf & "Unrecognizable or misplaced text in cells row (1) column (Quarters)" & vbLf &
            "Incorrect values in cells row (Subtotal:) column (X)", errs.Text)
        ' 6 is the colour index that marking with CLR_BAD leaves in
        ' WordDocumentIsReadWalkedAndMarked.
        Assert.Equal(6, WorkPlan.Shade("TABLE 4", 7, 4))
    End Sub

    <Fact>
    Sub GrantsAndEquipmentThatDifferFromTheirTablesAndLowBankFeesAreReported()
        ' Each replacement in the lead institution's financial data aims at one expected message:
        ' row 4 and row 5 for the two grant categories, and the smaller row 14 figures for the
        ' bank-fee warning.
        Dim lead = WorkPlan.LeadFin.Replace("4:,2500,,5000,", "4:,2500,,4000,").Replace("5:,700,,1500,", "5:,700,,2500,").Replace("14:,50,,100,,100,,50", "14:,25,,50,,50,,50")
        Dim l = WorkPlan.Lines(0, lead)
        ' Moving the spectrometer from quarters 1-2 to 3-4 makes TABLE 2 disagree with Table 1-1
        ' for quarters 1&2, giving the two equipment errors.
        WorkPlan.Change(l, "|1|X|Spectrometer|1-2|1|3000|3000", "|1|X|Spectrometer|3-4|1|3000|3000")
        WorkPlan.Check(l)
        Assert.Equal("Category I grants for Leading Institution in Table 1-1 differ from the value in Personnel Commitments" & vbLf &
            "Category II grants for Leading Institution in Table 1-1 differ from the value in Personnel Commitments" & vbLf &
            "Leading Institution equipment expenditures differ from the value in Table 1-1: quarters 1&2 (2)" & vbLf &
            "Leading Institution capital equipment sum differs from the value in Table 1-1: quarters 1&2 (2)", errs.Text)
        Assert.Equal("Bank fees less that 1% of total grants: Leading Institution", wrns.Text)
    End Sub

    <Fact>
    Sub RussianFaultIsReportedInRussian()
        ' Lines(1) and the language argument 1 of Check choose the Russian plan; the expected text
        ' keeps the English row and column words around the cell names.
        Dim l = WorkPlan.Lines(1)
        WorkPlan.Change(l, "|ИТОГО|110|110|110|110|110|110|110|120|120|120|120|1250", "|ИТОГО|110|110|110|110|110|110|110|120|120|120|120|1200")
        WorkPlan.Check(l, 1)
        Assert.Equal("Ошибки в таблице: 7. Технический календарный план" & vbLf & "Неправильные значения в ячейках row (ИТОГО) column (Total)", errs.Text)
    End Sub

End Class
