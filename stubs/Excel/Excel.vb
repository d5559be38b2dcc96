' Stand-in for Excel, a host program that is not to be had here: only the members that the
' workbook customization calls, and Excel's part as the host of the customization (Host.Main).
' A workbook is a plain text file, one sheet: one row a line, cells separated by ';'. A number
' is read as a Double, an empty cell as Nothing, and a cell whose text begins with '#' is a
' hyperlink.

Public Module Host
    ''' <summary>
    ''' Excel.exe WORKBOOK CUSTOMIZATION.dll: opens the workbook, loads the customization, raises
    ''' Open, follows the sheet's link, raises BeforeClose and saves the workbook unless cancelled.
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Dim app As New Application
        Dim book As New Workbook(args(0))
        Dim typ As Type = System.Reflection.Assembly.LoadFrom(args(1)).GetTypes().First(Function(t) t.Name = "OfficeCodeBehind")
        Dim codeBehind As Object = Activator.CreateInstance(typ)
        codeBehind._Startup(app, book)
        book.Run()
        codeBehind._Shutdown()
    End Sub
End Module

Public Class Application
    ''' <summary>Excel shows it to the user; here it goes to the console.</summary>
    Public WriteOnly Property StatusBar As Object
        Set(ByVal value As Object)
            Console.WriteLine(value)
        End Set
    End Property
End Class

Public Class Workbook
    Public Event Open()
    Public Event BeforeClose(ByRef Cancel As Boolean)
    Public Event SheetFollowHyperlink(ByVal Sh As Object, ByVal Target As Hyperlink)

    Private ReadOnly datei As String
    Private ReadOnly sheet As New Worksheet

    Public Sub New(ByVal datei As String)
        Me.datei = datei
        For Each line As String In File.ReadAllLines(datei)
            sheet.AddRow(line.Split(";"c))
        Next
    End Sub

    Public ReadOnly Property ActiveSheet As Object
        Get
            Return sheet
        End Get
    End Property

    Friend Sub Run()
        RaiseEvent Open()
        If sheet.HasHyperlink Then RaiseEvent SheetFollowHyperlink(sheet, New Hyperlink)
        Dim cancel As Boolean = False
        RaiseEvent BeforeClose(cancel)
        If Not cancel Then File.WriteAllLines(datei, sheet.Lines())
    End Sub
End Class

Public Class Hyperlink
End Class

Public Class Worksheet
    Private ReadOnly rows As New List(Of List(Of Object))

    ''' <summary>The OLE objects (controls) on the sheet, by name.</summary>
    Public ReadOnly Controls As New Dictionary(Of String, Object)

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 0, 0)
        End Get
    End Property

    ''' <summary>Fails for a name that the sheet does not have, as Excel does.</summary>
    Public Function OLEObjects(ByVal name As Object) As OLEObject
        Return New OLEObject With {.Object = Controls(CStr(name))}
    End Function

    Friend Sub AddRow(ByVal texts() As String)
        Dim row As New List(Of Object)
        For Each text As String In texts
            Dim number As Double
            If text = "" Then
                row.Add(Nothing)
            ElseIf Double.TryParse(text, number) Then
                row.Add(number)
            Else
                row.Add(text)
            End If
        Next
        rows.Add(row)
    End Sub

    Friend ReadOnly Property HasHyperlink As Boolean
        Get
            Return rows.Any(Function(r) r.Any(Function(v) TypeOf v Is String AndAlso CStr(v).StartsWith("#")))
        End Get
    End Property

    Friend Function Lines() As IEnumerable(Of String)
        Return rows.Select(Function(r) String.Join(";", r))
    End Function

    Friend Property Value(ByVal row As Integer, ByVal column As Integer) As Object
        Get
            If row > rows.Count OrElse column > rows(row - 1).Count Then Return Nothing
            Return rows(row - 1)(column - 1)
        End Get
        Set(ByVal value As Object)
            While rows.Count < row
                rows.Add(New List(Of Object))
            End While
            While rows(row - 1).Count < column
                rows(row - 1).Add(Nothing)
            End While
            rows(row - 1)(column - 1) = value
        End Set
    End Property
End Class

''' <summary>A cell, or with Item(row, column) the cells of a sheet.</summary>
Public Class Range
    Private ReadOnly sheet As Worksheet
    Private ReadOnly row, column As Integer

    Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer)
        Me.sheet = sheet
        Me.row = row
        Me.column = column
    End Sub

    ''' <summary>Gets the cell; setting it sets the cell's value, as in Excel.</summary>
    Default Public Property Item(ByVal row As Integer, ByVal column As Integer) As Object
        Get
            Return New Range(sheet, row, column)
        End Get
        Set(ByVal value As Object)
            sheet.Value(row, column) = value
        End Set
    End Property

    Public Property Value As Object
        Get
            Return sheet.Value(row, column)
        End Get
        Set(ByVal value As Object)
            sheet.Value(row, column) = value
        End Set
    End Property
End Class

Public Class OLEObject
    Public [Object] As Object
End Class
