' Stand-in for Microsoft Word (see README): the Selection, with Start and End positions in the
' document's text, and the Find and Font objects it hands out.
Imports System.Text.RegularExpressions

Public Class Selection
    Private ReadOnly doc As Document
    Private s, e As Integer
    Private ReadOnly fnt As New Font

    Friend Sub New(ByVal d As Document)
        doc = d
    End Sub

    Friend Sub SetRange(ByVal start As Integer, ByVal finish As Integer)
        s = start
        e = finish
    End Sub

    Public Property Start As Integer
        Get
            Return s
        End Get
        Set(ByVal value As Integer)
            s = value
            If e < s Then e = s
        End Set
    End Property

    Public Property [End] As Integer
        Get
            Return e
        End Get
        Set(ByVal value As Integer)
            e = value
            If s > e Then s = e
        End Set
    End Property

    ''' <summary>Whether the part from start to finish holds the selection, or the insertion point.</summary>
    Private Function Touches(ByVal start As Integer, ByVal finish As Integer) As Boolean
        Return start < Math.Max(e, s + 1) AndAlso finish > s
    End Function

    Public ReadOnly Property Text As String
        Get
            Return doc.Text.Substring(s, e - s)
        End Get
    End Property

    ''' <summary>
    ''' Both HomeKey and EndKey always return 0 in this stub, whereas Word returns how many
    ''' characters the selection moved.
    ''' </summary>
    Public Function HomeKey(Optional ByVal Unit As Object = WdUnits.wdLine, Optional ByVal Extend As Object = 0) As Integer
        Dim p = If(CInt(Unit) = WdUnits.wdStory, 0, doc.LineOf(doc.LineAt(s)).Start)
        If CInt(Extend) = 1 Then s = p Else SetRange(p, p)
        Return 0
    End Function

    Public Function EndKey(Optional ByVal Unit As Object = WdUnits.wdLine, Optional ByVal Extend As Object = 0) As Integer
        Dim p = If(CInt(Unit) = WdUnits.wdStory, doc.Text.Length, doc.LineOf(doc.LineAt(s)).Finish) - 1
        If CInt(Extend) = 1 Then e = p Else SetRange(p, p)
        Return 0
    End Function

    ''' <summary>wdLine: the whole current line with its end mark; wdTable: the whole table.</summary>
    Public Function Expand(Optional ByVal Unit As Object = 2) As Integer
        Dim n = e - s
        Select Case CInt(Unit)
            Case WdUnits.wdLine
                Dim l = doc.LineOf(doc.LineAt(s))
                SetRange(l.Start, l.Finish)
            Case WdUnits.wdTable
                Dim t = doc.TableAt(s)
                If t Is Nothing Then Throw New InvalidOperationException("The selection is not in a table")
                SetRange(t.Start, t.Finish)
            Case WdUnits.wdStory
                SetRange(0, doc.Text.Length)
            Case Else
                ' The default unit 2 is wdWord, which Word expands to the whole current word; this
                ' stub throws for it instead.
                Throw New NotSupportedException("Expand(" & Unit & ") is not kept by the stand-in")
        End Select
        Return e - s - n
    End Function

    ''' <summary>1 (wdCollapseStart, the default) to the start; 0 (wdCollapseEnd, or Nothing) to the end.</summary>
    Public Sub Collapse(Optional ByVal Direction As Object = 1)
        If CInt(Direction) = 1 Then e = s Else s = e
    End Sub

    ''' <summary>wdGoToLine: start of the next line; on the last line the selection does not move.</summary>
    Public Function GoToNext(ByVal What As Object) As Object
        If CInt(What) <> WdGoToItem.wdGoToLine Then Return [GoTo](What)
        Dim i = doc.LineAt(s)
        If i + 1 < doc.LineCount Then
            Dim p = doc.LineOf(i + 1).Start
            SetRange(p, p)
        End If
        Return Nothing
    End Function

    ''' <summary>wdGoToTable: the first cell of the next table after the selection.</summary>
    Public Function [GoTo](Optional ByVal What As Object = WdGoToItem.wdGoToTable) As Object
        If CInt(What) <> WdGoToItem.wdGoToTable Then Throw New NotSupportedException("GoTo(" & What & ") is not kept by the stand-in")
        doc.Lay()
        For Each b In doc.Blocks
            Dim t = TryCast(b, Table)
            If t IsNot Nothing AndAlso t.Start > s Then
                SetRange(t.Start, t.Start)
                Exit For
            End If
        Next
        Return Nothing
    End Function

    Public Function Information(ByVal Type As Object) As Object
        Dim t = doc.TableAt(s)
        Select Case CInt(Type)
            Case WdInformation.wdWithInTable
                Return t IsNot Nothing
            Case WdInformation.wdMaximumNumberOfRows, WdInformation.wdMaximumNumberOfColumns
                If t Is Nothing Then Return -1
                Dim rows = 0, cols = 0
                For Each r In t.RowList
                    If Touches(r.Start, r.Finish) Then
                        rows += 1
                        cols = Math.Max(cols, r.CellList.Count)
                    End If
                Next
                Return If(CInt(Type) = WdInformation.wdMaximumNumberOfRows, rows, cols)
        End Select
        Throw New NotSupportedException("Information(" & Type & ") is not kept by the stand-in")
    End Function

    Public ReadOnly Property Find As Find
        Get
            Return New Find(Me, doc)
        End Get
    End Property

    Public Function Tables(ByVal Index As Integer) As Table
        Dim t = doc.TableAt(s)
        If t Is Nothing OrElse Index <> 1 Then Throw New IndexOutOfRangeException("No such table in the selection")
        Return t
    End Function

    ''' <summary>The cells of the selection's table that the selection touches.</summary>
    Public ReadOnly Property Cells As Cells
        Get
            Dim t = Tables(1), l As New List(Of Cell)
            For Each r In t.RowList
                For Each c In r.CellList
                    If Touches(c.Start, c.Finish) Then l.Add(c)
                Next
            Next
            Return New Cells(l)
        End Get
    End Property

    ''' <summary>
    ''' This Font's Bold and Italic are plain flags, unlike Word's Selection.Font, which reads and
    ''' sets the formatting of the selected text.
    ''' </summary>
    Public ReadOnly Property Font As Font
        Get
            Return fnt
        End Get
    End Property

    ''' <summary>Replaces the selection; a Chr(13) in the text starts a new paragraph.</summary>
    Public Sub TypeText(ByVal Text As String)
        doc.Edit(s, e, Text)
        SetRange(s + Text.Length, s + Text.Length)
    End Sub

    Public Sub TypeParagraph()
        TypeText(Chr(13))
    End Sub

    Public Sub WholeStory()
        SetRange(0, doc.Text.Length)
    End Sub

    ''' <summary>
    ''' LanguageID is only stored here, whereas Word applies the language to the selected text.
    ''' </summary>
    Public Property LanguageID As Integer

    Public Function InsertRowsBelow(Optional ByVal NumRows As Object = 1) As Object
        Dim t = Tables(1), last = 0
        For i = 0 To t.RowList.Count - 1
            If Touches(t.RowList(i).Start, t.RowList(i).Finish) Then last = i
        Next
        For k = 1 To CInt(NumRows)
            Dim r As New Row(t)
            For Each c In t.RowList(last).CellList
                r.CellList.Add(New Cell(r, ""))
            Next
            t.RowList.Insert(last + 1, r)
        Next
        doc.Changed()
        Return Nothing
    End Function
End Class

Public Class Find
    Private ReadOnly sel As Selection
    Private ReadOnly doc As Document

    Friend Sub New(ByVal s As Selection, ByVal d As Document)
        sel = s
        doc = d
    End Sub

    ''' <summary>
    ''' Searches forward from the end of the selection, not case-sensitive and with no wrap; "^w"
    ''' matches any run of white space. A match becomes the selection.
    ''' </summary>
    Public Function Execute(Optional ByVal FindText As Object = "", Optional ByVal MatchCase As Object = False,
                            Optional ByVal MatchWholeWord As Object = False, Optional ByVal MatchWildcards As Object = False,
                            Optional ByVal MatchSoundsLike As Object = False, Optional ByVal MatchAllWordForms As Object = False,
                            Optional ByVal Forward As Object = True, Optional ByVal Wrap As Object = 0,
                            Optional ByVal Format As Object = False) As Boolean
        Dim parts = CStr(FindText).Split(New String() {"^w"}, StringSplitOptions.None)
        For i = 0 To parts.Length - 1
            parts(i) = Regex.Escape(parts(i))
        Next
        ' MatchCase, MatchWholeWord, MatchWildcards, MatchSoundsLike, MatchAllWordForms, Forward,
        ' Wrap and Format are all ignored here, while Word honours each of them.
        Dim m = New Regex(String.Join("[ \t\u00A0]+", parts), RegexOptions.IgnoreCase).Match(doc.Text, sel.End)
        If Not m.Success Then Return False
        sel.SetRange(m.Index, m.Index + m.Length)
        Return True
    End Function
End Class

Public Class Font
    Public Property Bold As Boolean
    Public Property Italic As Boolean
End Class
