Module vb_tools

    Function tool_dlg3(ByRef c As String, ByRef p As String, ByRef b1 As String, ByRef b2 As String, ByRef b3 As String) As Short
        Dim d As New wp.dlgThree
        On Error GoTo err_main
        fri = 0
        d.Text = c
        d.Prompt.Text = p
        d.Button1.Text = b1
        d.Button2.Text = b2
        d.Button3.Text = b3
        d.Show()
        While d.Visible
            MsgWaitObj(1000, 0, 0)
        End While
        d.Close()

        tool_dlg3 = -1
        Exit Function

err_main:
        d.Close()
        tool_dlg3 = 0

        Exit Function

    End Function

    Function tool_dlg4(ByRef c As String, ByRef p As String, ByRef b1 As String, ByRef b2 As String, ByRef b3 As String, ByRef b4 As String) As Short
        Dim d As New wp.dlgFour
        On Error GoTo err_main
        fri = 0
        d.Text = c
        d.Prompt.Text = p
        d.Button1.Text = b1
        d.Button2.Text = b2
        d.Button3.Text = b3
        d.Button4.Text = b4
        d.Show()
        While d.Visible
            MsgWaitObj(1000, 0, 0)
        End While
        d.Close()

        tool_dlg4 = -1
        Exit Function

err_main:
        d.Close()
        tool_dlg4 = 0

        Exit Function

    End Function

End Module
