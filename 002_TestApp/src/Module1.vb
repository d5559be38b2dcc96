' Exercises three ways of handling a travel expense claim. Main runs Testlocal, TestWS and
' TestWord in that order, and the three subs share no state. Testlocal fills the
' de.iX.Reisekosten.GL claim types and calls SaveTemp. TestWS builds the same data with the SOAP
' proxy types from localhost and submits it. TestWord drives Word through COM to type a receipt
' layout, print it and close Word.
Imports TestApp.localhost
Module Module1

    Sub Main()
        Testlocal()
        TestWS()
        TestWord()
    End Sub

    Sub Testlocal()
        Dim abr As New de.iX.Reisekosten.GL.Reisekostenabrechnung
        abr.Personalnummer = 1872
        abr.ReiseGrund = "test"

        Dim pos As New de.iX.Reisekosten.GL.ReisekostenPosition
        pos.Text = "pos1"
        pos.Betrag = "1234,56"
        abr.Positionen.Add(pos)
        pos = New de.iX.Reisekosten.GL.ReisekostenPosition
        pos.Text = "pos2"
        pos.Betrag = "454545,56"
        abr.Positionen.Add(pos)

        abr.SaveTemp()
    End Sub

    Sub TestWS()
        ' Summe, Beginn, Ende, Kostenstelle and MitarbeiterName are not set, so they are sent with
        ' their default values.
        Dim abr As New Reisekostenabrechnung
        abr.Personalnummer = 1872
        abr.ReiseGrund = "test"

        Dim pos As New ReisekostenPosition
        pos.Text = "pos1"
        ' Betrag is a Single in the proxy class, so this string is converted at runtime, and the
        ' current culture decides whether the comma is read as the decimal separator.
        pos.Betrag = "1234,56"
        abr.Positionen.Add(pos)
        pos = New ReisekostenPosition
        pos.Text = "pos2"
        pos.Betrag = "454545,56"
        abr.Positionen.Add(pos)

        Dim ws As New ReisekostenService
        ' The call blocks until the SOAP response arrives and throws on a fault or transport
        ' error; the returned Guid is not kept.
        ws.ReisekostenAbrechnungEinreichen(abr)

    End Sub

    Sub TestWord()
        ' Visible lets the typing be watched; Quit at the end closes this instance.
        Dim app As New Microsoft.Office.Interop.Word.ApplicationClass
        app.Visible = True

        Dim doc As Microsoft.Office.Interop.Word.Document = app.Documents.Add()

        With app
            .Selection.Font.Name = "Arial"
            .Selection.Font.Size = 10
            .Selection.TypeText("Musterverlag")
            .Selection.TypeParagraph()
            .Selection.Font.Size = 18
            .Selection.TypeText("Quittung für Reisekostenübermittlung")
            .Selection.TypeParagraph()
            .Selection.MoveUp(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1, 0) ' um anschließenden Rahmen eine Zeile höher zu setzen

            Dim rahmen As Microsoft.Office.Interop.Word.Border
            ' The bottom border of the selected paragraph takes Word's default border style, width
            ' and colour, so it matches the user's settings.
            rahmen = .Selection.Borders.Item(Microsoft.Office.Interop.Word.WdBorderType.wdBorderBottom)
            rahmen.LineStyle = .Options.DefaultBorderLineStyle
            rahmen.LineWidth = .Options.DefaultBorderLineWidth
            rahmen.Color = .Options.DefaultBorderColor
            ' Clearing the variable drops this reference to the COM Border object.
            rahmen = Nothing

            .Selection.MoveDown(Microsoft.Office.Interop.Word.WdUnits.wdLine, 1) ' und den Rahmen an anschließenden Text übergeben

            ' Size is reset before TypeParagraph so the following lines are typed at 10 points
            ' instead of the heading's 18.
            .Selection.Font.Size = 10
            .Selection.TypeParagraph()
            .Selection.TypeText("Folgende Reisekostenabrechnung wurde erfolgreich übermittelt")
            .Selection.TypeText(":")
            .Selection.TypeParagraph()
            .Selection.TypeText("Antragsteller: ")
            .Selection.TypeParagraph()
            .Selection.TypeText("Reisegrund: ")
            .Selection.TypeParagraph()
            .Selection.TypeText("Summe: ")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()

            .Selection.Font.Italic = True
            ' Now() is turned into text using the current culture's date and time format.
            .Selection.TypeText("Eingereicht am: " & Now())
            .Selection.TypeParagraph()
            .Selection.TypeText("Bestätigungscode: ")

        End With

        ' Background:=False makes PrintOut return only after the job is handed off, so the Quit
        ' below does not cut printing short.
        doc.PrintOut(Background:=False)

        ' The document was never saved, and it is discarded without a prompt.
        app.Quit(SaveChanges:=Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)

    End Sub

End Module
