' Stand-in for Microsoft Word (see README): a document read from a .docx and kept as Word shows it
' to code. A paragraph's text ends with Chr(13), a cell's with Chr(13) & Chr(7), and so does each
' table row; a "line" is one body paragraph or one whole table row.
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Public Class Document
    Private ReadOnly app As Application
    ''' <summary>Body paragraphs (String) and tables (Table), in document order.</summary>
    Friend ReadOnly Blocks As New List(Of Object)
    Friend ReadOnly Selection As Selection
    Private allText As String
    Private lines As List(Of Line)

    Friend Class Line
        Public Start, Finish, Block, Row As Integer
    End Class

    Friend Sub New(ByVal a As Application, ByVal FileName As String)
        app = a
        Using pkg = WordprocessingDocument.Open(FileName, False)
            For Each el In pkg.MainDocumentPart.Document.Body.ChildElements
                If TypeOf el Is W.Paragraph Then
                    Blocks.Add(ParaText(el))
                ElseIf TypeOf el Is W.Table Then
                    Dim t As New Table(Me)
                    For Each tr In el.Elements(Of W.TableRow)()
                        Dim r As New Row(t)
                        For Each tc In tr.Elements(Of W.TableCell)()
                            Dim ps As New List(Of String)
                            For Each p In tc.Elements(Of W.Paragraph)()
                                ps.Add(ParaText(p))
                            Next
                            r.CellList.Add(New Cell(r, String.Join(Chr(13), ps)))
                        Next
                        t.RowList.Add(r)
                    Next
                    Blocks.Add(t)
                End If
            Next
        End Using
        ' Word always ends a document with a paragraph, also after a closing table.
        If Blocks.Count = 0 OrElse TypeOf Blocks(Blocks.Count - 1) Is Table Then Blocks.Add("")
        Selection = New Selection(Me)
    End Sub

    Private Shared Function ParaText(ByVal p As DocumentFormat.OpenXml.OpenXmlElement) As String
        Dim s As New Text.StringBuilder
        For Each el In p.Descendants()
            If TypeOf el Is W.Text Then
                s.Append(CType(el, W.Text).Text)
            ElseIf TypeOf el Is W.TabChar Then
                s.Append(vbTab)
            ElseIf TypeOf el Is W.Break Then
                s.Append(Chr(11))
            End If
        Next
        Return s.ToString()
    End Function

    Public Sub Close()
        If app.Active Is Me Then app.Active = Nothing
    End Sub

    ''' <summary>Called after every change, so that positions are laid out anew.</summary>
    Friend Sub Changed()
        allText = Nothing
    End Sub

    Friend ReadOnly Property Text As String
        Get
            Lay()
            Return allText
        End Get
    End Property

    ''' <summary>Lays out the positions of lines, tables, rows and cells, where a change left them.</summary>
    Friend Sub Lay()
        If allText IsNot Nothing Then Return
        Dim sb As New Text.StringBuilder
        lines = New List(Of Line)
        For b = 0 To Blocks.Count - 1
            If TypeOf Blocks(b) Is String Then
                Dim l As New Line With {.Start = sb.Length, .Block = b}
                sb.Append(Blocks(b)).Append(Chr(13))
                l.Finish = sb.Length
                lines.Add(l)
            Else
                Dim t As Table = Blocks(b)
                t.Start = sb.Length
                For i = 0 To t.RowList.Count - 1
                    Dim r = t.RowList(i)
                    r.Start = sb.Length
                    For Each c In r.CellList
                        c.Start = sb.Length
                        sb.Append(c.Text).Append(Chr(13)).Append(Chr(7))
                        c.Finish = sb.Length
                    Next
                    sb.Append(Chr(13)).Append(Chr(7))
                    r.Finish = sb.Length
                    lines.Add(New Line With {.Start = r.Start, .Finish = r.Finish, .Block = b, .Row = i + 1})
                Next
                t.Finish = sb.Length
            End If
        Next
        allText = sb.ToString()
    End Sub

    ''' <summary>Index of the line that holds position p; past the end, the last line.</summary>
    Friend Function LineAt(ByVal p As Integer) As Integer
        Lay()
        For i = 0 To lines.Count - 1
            If p < lines(i).Finish Then Return i
        Next
        Return lines.Count - 1
    End Function

    Friend Function LineOf(ByVal i As Integer) As Line
        Lay()
        Return lines(i)
    End Function

    Friend ReadOnly Property LineCount As Integer
        Get
            Lay()
            Return lines.Count
        End Get
    End Property

    ''' <summary>The table that holds position p, or Nothing.</summary>
    Friend Function TableAt(ByVal p As Integer) As Table
        Dim l = LineOf(LineAt(p))
        If l.Row = 0 OrElse p >= l.Finish Then Return Nothing
        Return Blocks(l.Block)
    End Function

    ''' <summary>Replaces the text from start to finish with s, in body paragraphs or in one cell.</summary>
    Friend Sub Edit(ByVal start As Integer, ByVal finish As Integer, ByVal s As String)
        Dim i1 = LineAt(start), i2 = LineAt(Math.Max(start, finish - 1))
        Dim l1 = LineOf(i1), l2 = LineOf(i2)
        Dim t = TableAt(start)
        If t IsNot Nothing Then
            For Each c In t.RowList(l1.Row - 1).CellList
                If start >= c.Start AndAlso finish <= c.Finish - 2 Then
                    c.Text = c.Text.Remove(start - c.Start, finish - start).Insert(start - c.Start, s)
                    Changed()
                    Return
                End If
            Next
            Throw New NotSupportedException("The stand-in edits one cell at a time")
        End If
        Dim b1 = l1.Block, b2 = l2.Block
        Dim body As New Text.StringBuilder
        For b = b1 To b2
            If Not TypeOf Blocks(b) Is String Then Throw New NotSupportedException("The stand-in does not edit across a table")
            body.Append(Blocks(b)).Append(Chr(13))
        Next
        Dim x = body.ToString().Remove(start - l1.Start, finish - start).Insert(start - l1.Start, s)
        ' A deleted paragraph mark joins the paragraph that follows.
        If Not x.EndsWith(Chr(13)) AndAlso b2 + 1 < Blocks.Count AndAlso TypeOf Blocks(b2 + 1) Is String Then
            b2 += 1
            x &= Blocks(b2) & Chr(13)
        End If
        If Not x.EndsWith(Chr(13)) Then x &= Chr(13)
        Blocks.RemoveRange(b1, b2 - b1 + 1)
        Blocks.InsertRange(b1, x.Substring(0, x.Length - 1).Split(Chr(13)))
        Changed()
    End Sub
End Class
