''' <summary>
''' The tool dialog of tool_dlg3: a prompt and three buttons. A click sets fri to the button's
''' number and hides the dialog, which ends tool_dlg3's wait.
''' </summary>
Public Class dlgThree
    Inherits Form

    Friend ReadOnly Prompt As New Label
    Friend ReadOnly Button1 As New Button, Button2 As New Button, Button3 As New Button
    Private ReadOnly buttons As New List(Of Button)

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(Prompt)
        AddButton(Button1)
        AddButton(Button2)
        AddButton(Button3)
    End Sub

    ''' <summary>
    ''' Places b after the buttons already there and widens the dialog to hold them.
    ''' </summary>
    Protected Sub AddButton(ByVal b As Button)
        buttons.Add(b)
        b.SetBounds(12 + 100 * (buttons.Count - 1), 150, 90, 28)
        AddHandler b.Click, AddressOf Clicked
        Controls.Add(b)
        ClientSize = New Drawing.Size(Math.Max(420, 14 + 100 * buttons.Count), 190)
        Prompt.SetBounds(12, 12, ClientSize.Width - 24, 130)
    End Sub

    Private Sub Clicked(ByVal sender As Object, ByVal e As EventArgs)
        fri = buttons.IndexOf(sender) + 1
        Hide()
    End Sub

End Class
