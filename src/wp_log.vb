''' <summary>
''' The progress log that the checks write to; each line goes to standard output.
''' </summary>
Friend Class wp_log

    Sub println(ByVal s As String)
        Console.WriteLine(s)
    End Sub

End Class
