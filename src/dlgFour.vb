''' <summary>
''' The tool dialog of tool_dlg4: dlgThree with a fourth button.
''' </summary>
Public Class dlgFour
    Inherits dlgThree

    Friend ReadOnly Button4 As New Button

    Public Sub New()
        AddButton(Button4)
    End Sub

End Class
