' Stand-in for Microsoft Word (see README): the Application object that msw_open creates with
' CreateObject("Word.Application"), with only the members that WP Validator calls.
Imports System.Globalization
Imports System.Runtime.InteropServices

<ProgId("Word.Application")>
Public Class Application
    Private ReadOnly docs As New Documents(Me)
    Private ReadOnly win As New Window
    Friend Active As Document

    Public ReadOnly Property Documents As Documents
        Get
            Return docs
        End Get
    End Property

    ''' <summary>The document opened last, or Nothing once it is closed.</summary>
    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Active
        End Get
    End Property

    Public ReadOnly Property Selection As Selection
        Get
            If Active Is Nothing Then Return Nothing
            Return Active.Selection
        End Get
    End Property

    ''' <summary>Decimal separator (18) and date separator (25) of the current culture.</summary>
    Public ReadOnly Property International(ByVal Index As Object) As Object
        Get
            Select Case CInt(Index)
                Case 18 : Return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Case 25 : Return CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
            End Select
            Throw New ArgumentException("International(" & Index & ") is not kept by the stand-in")
        End Get
    End Property

    Public Property Visible As Boolean

    Public ReadOnly Property ActiveWindow As Window
        Get
            Return win
        End Get
    End Property

    Public Sub Quit()
        If Active IsNot Nothing Then Active.Close()
    End Sub
End Class

Public Class Documents
    Private ReadOnly app As Application

    Friend Sub New(ByVal a As Application)
        app = a
    End Sub

    ''' <summary>Reads a .docx; a missing or unreadable file raises an error.</summary>
    Public Function Open(ByVal FileName As Object) As Document
        app.Active = New Document(app, CStr(FileName))
        Return app.Active
    End Function
End Class

Public Class Window
    Private ReadOnly v As New View
    Private ReadOnly p As New Pane

    Public ReadOnly Property View As View
        Get
            Return v
        End Get
    End Property

    Public ReadOnly Property ActivePane As Pane
        Get
            Return p
        End Get
    End Property
End Class

Public Class Pane
    Private ReadOnly v As New View

    Public ReadOnly Property View As View
        Get
            Return v
        End Get
    End Property
End Class

Public Class View
    Public Property SplitSpecial As Integer
    Public Property Type As Integer

    ''' <summary>The stand-in keeps no headers or footers, so there is never a further one.</summary>
    Public Sub NextHeaderFooter()
        Throw New InvalidOperationException("No further header or footer")
    End Sub
End Class

Public Enum WdGoToItem
    wdGoToTable = 2
    wdGoToLine = 3
End Enum

Public Enum WdInformation
    wdWithInTable = 12
    wdMaximumNumberOfRows = 15
    wdMaximumNumberOfColumns = 18
End Enum

Public Enum WdUnits
    wdLine = 5
    wdStory = 6
    wdTable = 15
End Enum
