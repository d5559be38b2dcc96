' Stand-in for Word, a host program that is not to be had here: only the members that the
' receipts call. A document keeps the text typed into it, and PrintOut prints that text to
' standard output, the printer here. Fonts and borders are taken and not shown.

Public Class Application
    Public Visible As Boolean
    Public ReadOnly Documents As New Documents(Me)
    Public ReadOnly Options As New Options
    Public Selection As Selection

    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Documents
    Private ReadOnly app As Application

    Friend Sub New(ByVal app As Application)
        Me.app = app
    End Sub

    ''' <summary>The new document becomes the active one: the selection types into it.</summary>
    Public Function Add() As Document
        Dim doc As New Document
        app.Selection = New Selection(doc)
        Return doc
    End Function
End Class

Public Class Document
    Friend ReadOnly Inhalt As New System.Text.StringBuilder

    Public Sub PrintOut(Optional ByVal Background As Object = Nothing)
        Console.WriteLine(Inhalt.ToString())
    End Sub
End Class

Public Class Selection
    Private ReadOnly doc As Document
    Public ReadOnly Font As New Font
    Public ReadOnly Borders As New Borders

    Friend Sub New(ByVal doc As Document)
        Me.doc = doc
    End Sub

    Public Sub TypeText(ByVal Text As String)
        doc.Inhalt.Append(Text)
    End Sub

    Public Sub TypeParagraph()
        doc.Inhalt.AppendLine()
    End Sub

    ''' <summary>
    ''' The receipts move up a line to put a border under it and down again to the end, where they
    ''' go on typing: the text is the same as if the selection stays at the end.
    ''' </summary>
    Public Sub MoveUp(ByVal Unit As WdUnits, ByVal Count As Integer, ByVal Extend As Integer)
    End Sub

    Public Sub MoveDown(ByVal Unit As WdUnits, ByVal Count As Integer)
    End Sub
End Class

Public Class Font
    Public Name As String
    Public Size As Single
    Public Italic As Boolean
End Class

Public Class Borders
    Default Public ReadOnly Property Item(ByVal Index As WdBorderType) As Border
        Get
            Return New Border
        End Get
    End Property
End Class

Public Class Border
    Public LineStyle As Integer
    Public LineWidth As Integer
    Public Color As Integer
End Class

Public Class Options
    Public DefaultBorderLineStyle As Integer = 1
    Public DefaultBorderLineWidth As Integer = 4
    Public DefaultBorderColor As Integer = -16777216
End Class

Public Enum WdUnits
    wdLine = 5
End Enum

Public Enum WdSaveOptions
    wdDoNotSaveChanges = 0
End Enum

Public Enum WdBorderType
    wdBorderBottom = -3
End Enum
