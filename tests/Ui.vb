Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Runs the program as its users start it, in this process: the path goes to the standard input
''' that the file dialog stand-in reads, and a Windows Forms timer answers each dialog and message
''' box the program opens, recording what they said.
''' </summary>
Friend Class Ui
    Implements IDisposable

    <DllImport("libc")> Private Shared Function pipe(ByVal fds() As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function dup2(ByVal a As Integer, ByVal b As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal n As IntPtr) As IntPtr
    End Function

    Private ReadOnly t As New Timer With {.Interval = 50}
    Private ReadOnly replies As Queue(Of String)
    ''' <summary>Each dialog and message box seen: its caption, a line feed, then its text.</summary>
    Public ReadOnly Seen As New List(Of String)

    ''' <summary>replies: the button to click on each tool dialog, or "Yes" / "No" for a question.</summary>
    Sub New(ParamArray replies() As String)
        Me.replies = New Queue(Of String)(replies)
        AddHandler t.Tick, AddressOf Tick
        t.Start()
    End Sub

    ''' <summary>A new folder for a test's documents and reports.</summary>
    Shared Function Folder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    End Function

    ''' <summary>Starts wp.exe's Sub Main and gives it path as the document chosen.</summary>
    Shared Function Run(ByVal path As String, ParamArray replies() As String) As Ui
        Dim fds(1) As Integer, b = Text.Encoding.UTF8.GetBytes(path & vbLf)
        pipe(fds)
        dup2(fds(0), 0)
        write(fds(1), b, New IntPtr(b.Length))
        Dim u As New Ui(replies)
        wp_main.Main()
        u.Dispose()
        Return u
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible Then Continue For
            Dim d = TryCast(f, wp.dlgThree)
            If d IsNot Nothing Then
                Seen.Add(d.Text & vbLf & d.Prompt.Text)
                Dim reply = replies.Dequeue()
                For Each b In d.Controls.OfType(Of Button)()
                    If b.Text = reply Then b.PerformClick()
                Next
            Else
                ' A message box keeps its text in a field of its own.
                Dim text = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f))).
                    FirstOrDefault(Function(x) x <> "" AndAlso x <> f.Text)
                Seen.Add(f.Text & vbLf & text)
                If replies.Count > 0 AndAlso (replies.Peek() = "Yes" Or replies.Peek() = "No") Then
                    f.DialogResult = If(replies.Dequeue() = "Yes", DialogResult.Yes, DialogResult.No)
                Else
                    f.DialogResult = DialogResult.OK
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        t.Dispose()
    End Sub

End Class
