Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one after another because Ui.Run rebinds the process's standard input with dup2, and
''' every run uses the same Word application.
''' </summary>
Public Class StartTests

    Private Const NoInfo = "Information:" & vbLf & "No category III personnel: Participant Institution 1" & vbLf & "No category IV personnel: Participant Institution 1"

    <Fact>
    Sub CorrectEnglishPlanGivesNoErrorsAndNoWarnings()
        Dim dir = Ui.Folder()
        WorkPlan.Save(dir & "/1234-we.docx", WorkPlan.Lines(0))
        Dim u = Ui.Run(dir & "/1234-we.docx")
        ' A correct plan produces exactly one message box: its caption, then the status lines.
        Assert.Equal({"WP Validator 2.2.1" & vbLf & "Validation completed" & vbLf & "No errors" & vbLf & "No warnings" & vbLf & NoInfo}, u.Seen)
        ' Once the run ends, the folder must not hold any file named after the project number.
        Assert.Empty(Directory.GetFiles(dir, "1234.*"))
        Assert.True(ms_word.Application.Visible)
    End Sub

    <Fact>
    Sub RefusesABadNameAFileThatCannotBeOpenedAndNoAnswer()
        Dim dir = Ui.Folder()
        File.WriteAllText(dir & "/1234-we.doc", "not a document")
        Dim path = dir.Replace("/", "\")
        ' The entry begins with a line feed, so the incorrect-name box has an empty caption; the
        ' path is shown with backslashes.
        Assert.Equal({vbLf & "Incorrect file name:" & vbLf & path & "\report.docx" & vbLf & "File name must be N-we.doc or N-wr.doc, where N stands for the project number"},
                     Ui.Run(dir & "/report.docx").Seen)
        ' 1234-we.docx was never created, and a missing file gets the same message as the plain
        ' text file.
        Assert.Equal({"WP Validator 2.2.1" & vbLf & "File cannot be opened" & vbLf & path & "\1234-we.docx"}, Ui.Run(dir & "/1234-we.docx").Seen)
        Assert.Equal({"WP Validator 2.2.1" & vbLf & "File cannot be opened" & vbLf & path & "\1234-we.doc"}, Ui.Run(dir & "/1234-we.doc").Seen)
        ' An empty path shows no box at all.
        Assert.Empty(Ui.Run("").Seen)
    End Sub

    <Fact>
    Sub CorrectRussianPlanGivesNoErrorsAndNoWarnings()
        Dim dir = Ui.Folder()
        WorkPlan.Save(dir & "/1234-wr.docx", WorkPlan.Lines(1))
        Dim u = Ui.Run(dir & "/1234-wr.docx")
        Assert.Equal({"WP Validator 2.2.1" & vbLf & "Проверка завершена" & vbLf & "Ошибок не обнаружено" & vbLf & "Предупреждений нет" & vbLf & "Примите к сведению:" & vbLf &
            "Отсутствует категория III в списке персонала: Институт-Участник 1" & vbLf & "Отсутствует категория IV в списке персонала: Институт-Участник 1"}, u.Seen)
    End Sub

End Class
