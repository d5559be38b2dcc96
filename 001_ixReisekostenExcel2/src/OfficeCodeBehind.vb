' Turns the active worksheet into a travel expense claim, submits it to a SOAP web service and
' prints a Word receipt. Following any hyperlink in the workbook runs the chain: cells are read
' into a Reisekostenabrechnung, the service returns a Guid, and that Guid goes back to the sheet,
' into a message box and onto the receipt. The host must call _Startup first, since every other
' member works through the application and workbook it stores.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Word

Public Class OfficeCodeBehind

    ''' <summary>
    ''' Declared WithEvents, so assigning it in _Startup attaches the handlers below, and setting it
    ''' to Nothing in _Shutdown detaches them.
    ''' </summary>
    Friend WithEvents ThisWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Friend WithEvents ThisApplication As Microsoft.Office.Interop.Excel.Application

	Public Sub _Startup(ByVal [application] As Object, ByVal workbook As Object)
		ThisApplication = CType([application], Microsoft.Office.Interop.Excel.Application)
		ThisWorkbook = CType(workbook, Microsoft.Office.Interop.Excel.Workbook)
	End Sub

	Public Sub _Shutdown()
		ThisApplication = Nothing
		ThisWorkbook = Nothing
	End Sub

	Function FindControl(ByVal name As String) As Object
        FindControl = FindControl(name, CType(ThisWorkbook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet))
	End Function

	Function FindControl(ByVal name As String, ByVal sheet As Microsoft.Office.Interop.Excel.Worksheet) As Object
		Try
			Dim o As Microsoft.Office.Interop.Excel.OLEObject
			' Any failure, such as a name that no embedded object carries, makes the method return
			' Nothing instead of throwing.
			o = sheet.OLEObjects(name)
			FindControl = o.Object
		Catch ex As Exception
			FindControl = Nothing
		End Try
	End Function

    Private Sub ThisWorkbook_Open() Handles ThisWorkbook.Open
    End Sub

	Private Sub ThisWorkbook_BeforeClose(ByRef Cancel As Boolean) Handles ThisWorkbook.BeforeClose
		Cancel = False
	End Sub

    ''' <summary>
    ''' Every followed link on any sheet starts a submission, since Sh and Target are not read. The
    ''' order is required: the Guid from the service feeds both later steps, and an exception stops
    ''' all steps that follow.
    ''' </summary>
    Private Sub LinkClick(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Hyperlink) Handles ThisWorkbook.SheetFollowHyperlink

        Dim abr As de.ix.Reisekostenabrechnung = ErstelleAbrechnungsObjekt()
        Dim id As Guid = AbrechnungVersenden(abr)
        ErgebnisAusgeben(abr, id)
        QuittungErzeugen(abr, id)

    End Sub

    Private Function ErstelleAbrechnungsObjekt() As de.ix.Reisekostenabrechnung
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = CType(ThisWorkbook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)

        'Abrechnungsobjekt erzeugen
        ThisApplication.StatusBar = "Abrechnung wird ausgewertet..."

        Dim abr As New de.ix.Reisekostenabrechnung

        ' Fixed form layout in column B: name in row 5, staff number in 6, cost centre in 7, trip
        ' reason in 11, start and end dates in 12 and 13.
        abr.MitarbeiterName = sheet.Cells(5, 2).Value
        abr.Personalnummer = sheet.Cells(6, 2).Value
        abr.Kostenstelle = sheet.Cells(7, 2).Value
        abr.ReiseGrund = sheet.Cells(11, 2).Value
        abr.Beginn = Date.Parse(sheet.Cells(12, 2).Value)
        abr.Ende = Date.Parse(sheet.Cells(13, 2).Value)
        abr.Positionen = New ArrayList

        ' Rows 17 to 27 hold eleven expense lines: text in A, amount in B, remark in C. An empty
        ' amount cell converts to 0, so blank or zero lines are skipped.
        For n As Integer = 17 To 27
            If (Convert.ToDouble(sheet.Cells(n, 2).value) <> 0) Then
                Dim pos As New de.ix.ReisekostenPosition
                pos.Text = Convert.ToString(sheet.Cells(n, 1).value)
                pos.Betrag = Convert.ToDouble(sheet.Cells(n, 2).value)
                pos.Bemerkung = Convert.ToString(sheet.Cells(n, 3).value)
                ' Summe is summed from the kept lines, e.g. 120.5 and 35 give 155.5; each added
                ' value has passed through the Single field Betrag.
                abr.Summe += pos.Betrag
                abr.Positionen.Add(pos)
            End If
        Next
        Return abr

    End Function

    Private Function AbrechnungVersenden(ByVal abr As de.ix.Reisekostenabrechnung) As Guid
        Dim service As New de.ix.ReisekostenService
        ThisApplication.StatusBar = "Abrechnung wird eingereicht fuer: " & abr.MitarbeiterName
        ' Synchronous call: Excel waits for the answer, and a failure throws before anything is
        ' written to the sheet.
        Return service.ReisekostenAbrechnungEinreichen(abr)
    End Function

    Private Sub ErgebnisAusgeben(ByVal abr As de.ix.Reisekostenabrechnung, ByVal id As Guid)
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = CType(ThisWorkbook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)

        ' B28 is directly under the last expense row; the submission time comes from this
        ' machine's clock.
        sheet.Cells(28, 2) = abr.Summe
        sheet.Cells(30, 1).Value = "Eingereicht am: " & Date.Now
        sheet.Cells(31, 1).Value = "Bestätigungscode: " & id.ToString()

        ThisApplication.StatusBar = "Abrechnung wurde eingereicht fuer: " & abr.MitarbeiterName

        MsgBox("Abrechnung wurde gespeichert unter der Nr. " & id.ToString, MsgBoxStyle.Information, "Reisekostenabrechnung")
    End Sub

    Private Sub QuittungErzeugen(ByVal abr As de.ix.Reisekostenabrechnung, ByVal id As Guid)

        ThisApplication.StatusBar = "Quittung wird gedruckt..."

        Dim wordApp As Microsoft.Office.Interop.Word.Application = New Microsoft.Office.Interop.Word.ApplicationClass
        Try
            wordApp.Visible = True
            Dim docs As Microsoft.Office.Interop.Word.Documents = wordApp.Documents
            Dim doc As Microsoft.Office.Interop.Word.Document = docs.Add()
            With wordApp
                .Selection.Font.Name = "Arial"
                .Selection.Font.Size = 10
                .Selection.TypeText("Beispiel-Verlag")
                .Selection.TypeParagraph()
                .Selection.Font.Size = 18
                .Selection.TypeText("Quittung für Reisekostenübermittlung")
                .Selection.TypeParagraph()
                'border
                .Selection.MoveUp(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1, 0)
                With .Selection.Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderBottom)
                    .LineStyle = wordApp.Options.DefaultBorderLineStyle
                    .LineWidth = wordApp.Options.DefaultBorderLineWidth
                    .Color = wordApp.Options.DefaultBorderColor
                End With
                .Selection.MoveDown(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1)

                .Selection.Font.Size = 10

                .Selection.TypeParagraph()
                .Selection.TypeText("Folgende Reisekostenabrechnung wurde erfolgreich übermittelt")
                .Selection.TypeText(":")
                .Selection.TypeParagraph()
                .Selection.TypeText("Antragsteller: " & abr.MitarbeiterName)
                .Selection.TypeParagraph()
                .Selection.TypeText("Reisegrund: " & abr.ReiseGrund)
                .Selection.TypeParagraph()
                .Selection.TypeText("Summe: " & abr.Summe)
                .Selection.TypeParagraph()
                .Selection.TypeParagraph()
                ' Italic stays on to the end, so the date and the confirmation code are both
                ' italic.
                .Selection.Font.Italic = True

                .Selection.TypeText("Eingereicht am: " & Now())
                .Selection.TypeParagraph()
                .Selection.TypeText("Bestätigungscode: " & id.ToString())

            End With

            ' Printed in the foreground, so Quit waits until the receipt is out.
            doc.PrintOut(Background:=False)
        Finally
            ' The unsaved receipt is closed without asking, also when an automation call fails.
            wordApp.Quit(SaveChanges:=Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)
        End Try

        ThisApplication.StatusBar = "Quittung wurde gedruckt fuer: " & id.ToString()
    End Sub
End Class
