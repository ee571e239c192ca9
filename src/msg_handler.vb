''' <summary>
''' Collects up to a fixed number of messages in a 1-based array, then returns them joined by line
''' feeds or writes them one per line to a file. Init must run before Add because it sizes the array
''' and resets the count. At the limit, one non-empty overflow text goes into a spare slot, and
''' every later Add is refused.
''' </summary>
Friend Class msg_handler

	Private cnt As Short
	Private mxc As Short
	Private mxs As String
	Private msg() As String

	Sub New()

	End Sub

	Sub Init(ByVal c As Short, ByVal s As String)

		mxc = c
		mxs = s
		cnt = 0
		' Slots 1 to mxc hold messages and slot mxc+1 holds the overflow text; slot 0 stays
		' unused.
		ReDim msg(0 To mxc + 1)

	End Sub

	ReadOnly Property Count As Short
		Get
			Count = cnt
		End Get
	End Property

	ReadOnly Property Text As String
		Get

			If cnt = 0 Then
				Text = ""
				Exit Property
			End If
			Dim i As Short
			Dim s As String = msg(1)
			For i = 2 To cnt
				s = s & Chr(10) & msg(i)
			Next
			Text = s

		End Get
	End Property

	Function Add(ByVal s As String) As Short
		'returns True (-1) if message added, False (0) if not

		If cnt = mxc Then
			' For example, with mxc = 3 the fourth Add stores mxs in slot 4 and raises the count
			' to 4. From then on the cnt > mxc branch refuses every Add.
			If mxs <> "" Then
				cnt = cnt + 1
				msg(cnt) = mxs
			End If
			Add = False
		ElseIf cnt > mxc Then
			Add = False
		Else
			cnt = cnt +1
			msg(cnt) = s
			Add = True
		End If
		Exit Function

	End Function

	Function Message(ByVal k As Short) As String

		Message = ""
		If cnt = 0 Then Exit Function
		If k > cnt Then Exit Function
		If k <= 0 Then Exit Function
		Message = msg(k)
		Exit Function

	End Function

	Sub file(ByVal f As String)

		If cnt = 0 Then Exit Sub
		If f = "" Then Exit Sub
		If Dir(f, FileAttribute.Normal) <> "" Then Kill(f)
		Dim i
		Dim j As Short
		j = FreeFile()
		FileOpen(j, f, OpenMode.Output)
		For i = 1 to cnt
			PrintLine (j, msg(i))
		Next
		FileClose(j)

	End Sub

End Class
