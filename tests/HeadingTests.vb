Imports Xunit

''' <summary>The Missing Heading dialog of the heading check, answered as a user would.</summary>
Public Class HeadingTests

    ''' <summary>
    ''' The dialog's lines, joined with vbLf: title, the heading found, and the heading expected.
    ''' </summary>
    Private Const Dialog = "Missing Heading" & vbLf & "Incorrect heading:" & vbLf & "Workplan" & vbLf & "Expected:" & vbLf & "Work Plan"

    Private Shared Function Answered(ByVal reply As String) As Ui
        Dim l = WorkPlan.Lines(0)
        ' Misspelling the heading raises the dialog, and reply is the single answer given to it.
        WorkPlan.Change(l, "Work Plan", "Workplan")
        Return WorkPlan.Check(l, 0, {reply})
    End Function

    <Fact>
    Sub ReplaceSkipAndCancel()
        Dim u = Answered("Replace")
        Assert.Equal(Dialog, u.Seen(0))
        Assert.Equal("", errs.Text)
        ' After Replace, a search from the start of the document (-1) finds the corrected heading.
        msw_find(-1, "Work^wPlan")
        Assert.Equal("Work Plan", msw_txt())

        u = Answered("Skip")
        Assert.Equal(Dialog, u.Seen(0))
        Assert.Equal("Heading missing: Work Plan", errs.Text)
        ' After Skip the check runs on, so a second message names the errors file; Cancel instead
        ' ends the run with the format error.
        Assert.Contains("Errors listed in file ", u.Seen(1))

        u = Answered("Cancel")
        Assert.Equal(Dialog, u.Seen(0))
        Assert.Equal("Heading missing: Work Plan" & vbLf & "Incorrect document format - validation terminated", errs.Text)
    End Sub

    <Fact>
    Sub InsertAddsTheMissingLineAndTheNextHeadingsPass()
        Dim l = WorkPlan.Lines(0)
        l.Remove("ANNEX I")
        Dim u = WorkPlan.Check(l, 0, {"Insert"})
        Assert.Equal(2, u.Seen.Count)
        Assert.Equal("Missing Heading" & vbLf & "Incorrect heading:" & vbLf & "Work Plan" & vbLf & "Expected:" & vbLf & "ANNEX I", u.Seen(0))
        Assert.Equal("", errs.Text)
        ms_word.Application.Selection.HomeKey(Unit:=wdStory)
        Assert.Equal({"ANNEX I", "Work Plan"}, {msw_down(), msw_down()})
    End Sub

End Class
