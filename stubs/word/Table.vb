' Stand-in for Microsoft Word (see README): tables, rows, cells and their shading. Cell(r, c)
' counts the cells of row r, which may hold fewer cells than another row where cells are merged.

Public Class Table
    Friend ReadOnly Doc As Document
    Friend ReadOnly RowList As New List(Of Row)
    Friend Start, Finish As Integer

    Friend Sub New(ByVal d As Document)
        Doc = d
    End Sub

    ''' <summary>A cell that is not there raises an error.</summary>
    Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
        Return RowList(Row - 1).CellList(Column - 1)
    End Function

    Public ReadOnly Property Rows As Rows
        Get
            Return New Rows(Me)
        End Get
    End Property

    Public ReadOnly Property Columns As Columns
        Get
            Return New Columns(Me)
        End Get
    End Property
End Class

Public Class Rows
    Private ReadOnly t As Table

    Friend Sub New(ByVal table As Table)
        t = table
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return t.RowList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Row
        Get
            Return t.RowList(Index - 1)
        End Get
    End Property
End Class

Public Class Columns
    Private ReadOnly t As Table

    Friend Sub New(ByVal table As Table)
        t = table
    End Sub

    ''' <summary>The largest number of cells in a row.</summary>
    Public ReadOnly Property Count As Integer
        Get
            Dim n = 0
            For Each r In t.RowList
                n = Math.Max(n, r.CellList.Count)
            Next
            Return n
        End Get
    End Property
End Class

Public Class Row
    Friend ReadOnly Table As Table
    Friend ReadOnly CellList As New List(Of Cell)
    Friend Start, Finish As Integer

    Friend Sub New(ByVal t As Table)
        Table = t
    End Sub

    Public Sub [Select]()
        Table.Doc.Lay()
        Table.Doc.Selection.SetRange(Start, Finish)
    End Sub

    Public ReadOnly Property Cells As Cells
        Get
            Return New Cells(CellList)
        End Get
    End Property
End Class

Public Class Cells
    Private ReadOnly list As List(Of Cell)

    Friend Sub New(ByVal l As List(Of Cell))
        list = New List(Of Cell)(l)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Cell
        Get
            Return list(Index - 1)
        End Get
    End Property

    Public ReadOnly Property Shading As Shading
        Get
            Return New Shading(list)
        End Get
    End Property

    ''' <summary>Joins the cells of one row into the first of them.</summary>
    Public Sub Merge()
        Dim texts As New List(Of String)
        For Each c In list
            If c.Text <> "" Then texts.Add(c.Text)
            If c IsNot list(0) Then c.Row.CellList.Remove(c)
        Next
        list(0).Text = String.Join(Chr(13), texts)
        list(0).Row.Table.Doc.Changed()
    End Sub
End Class

Public Class Cell
    Friend ReadOnly Row As Row
    Friend Text As String
    Friend Start, Finish, Texture, Color As Integer

    Friend Sub New(ByVal r As Row, ByVal s As String)
        Row = r
        Text = s
    End Sub

    Public ReadOnly Property Range As Range
        Get
            Return New Range(Me)
        End Get
    End Property

    Public Sub [Select]()
        Row.Table.Doc.Lay()
        Row.Table.Doc.Selection.SetRange(Start, Finish)
    End Sub
End Class

Public Class Range
    Private ReadOnly c As Cell

    Friend Sub New(ByVal cell As Cell)
        c = cell
    End Sub

    ''' <summary>The cell's text with its end mark Chr(13) & Chr(7).</summary>
    Public Property Text As String
        Get
            Return c.Text & Chr(13) & Chr(7)
        End Get
        Set(ByVal value As String)
            c.Text = value
            c.Row.Table.Doc.Changed()
        End Set
    End Property
End Class

''' <summary>The shading of the cells it was taken from; setting it shades each of them.</summary>
Public Class Shading
    Private ReadOnly list As List(Of Cell)

    Friend Sub New(ByVal l As List(Of Cell))
        list = l
    End Sub

    Public Property Texture As Integer
        Get
            ' This gives the first cell's value even when the cells differ, whereas Word gives
            ' wdUndefined for mixed shading; BackgroundPatternColorIndex below does the same.
            Return list(0).Texture
        End Get
        Set(ByVal value As Integer)
            For Each c In list
                c.Texture = value
            Next
        End Set
    End Property

    Public Property BackgroundPatternColorIndex As Integer
        Get
            Return list(0).Color
        End Get
        Set(ByVal value As Integer)
            For Each c In list
                c.Color = value
            Next
        End Set
    End Property
End Class
