' Needs the web service and the mail server running (004_ix_Reisekosten_Web/service start) and a
' display for the message box.
Public Class ReisekostenExcelTests
    ''' <summary>
    ''' Setting Environment.CurrentDirectory changes the working folder for the whole process, and
    ''' it stays changed after this call returns, so later code in the same run also resolves
    ''' relative paths from REISEKOSTEN_DATEN.
    ''' </summary>
    Private Shared Function GespeicherteAbrechnung(ByVal key As Guid) As Global.de.iX.Reisekosten.GL.Reisekostenabrechnung
        ' Stored in the web service's working folder.
        Environment.CurrentDirectory = Environment.GetEnvironmentVariable("REISEKOSTEN_DATEN")
        Return Global.de.iX.Reisekosten.GL.Reisekostenabrechnung.GetByID(key.ToString())
    End Function

    <Fact>
    Public Sub LinkClickSubmitsClaimWritesResultAndPrintsReceipt()
        ' GetTempFileName creates an empty file; the edited rows are written into it so the
        ' workbook run saves into this copy and Reisekosten.csv itself stays unchanged.
        Dim datei As String = Path.GetTempFileName()
        ' Indexes are zero-based, so zeilen(4) is sheet row 5; the template must have at least 19
        ' lines or the assignments below throw.
        Dim zeilen() As String = File.ReadAllLines("Reisekosten.csv")
        zeilen(4) = "Name;Dr. Max Mustermann"
        zeilen(5) = "Personalnummer;1872"
        zeilen(6) = "Kostenstelle;12345"
        zeilen(10) = "Reisegrund;Messe"
        zeilen(11) = "Beginn;2026-12-01"
        zeilen(12) = "Ende;2026-12-03"
        zeilen(16) = "Bahn;120;Hin und zurück"
        ' The two amounts give 120 + 35 = 155, the Summe checked after the run; the empty third
        ' cell is read as Nothing.
        zeilen(18) = "Hotel;35;"
        File.WriteAllLines(datei, zeilen)

        ' Closes the message box.
        Dim timer As New Timer With {.Interval = 500}
        ' ToList copies OpenForms first, because closing a form while enumerating the live
        ' collection would change it mid-loop.
        AddHandler timer.Tick, Sub() Application.OpenForms.Cast(Of Form).ToList().ForEach(Sub(f) f.Close())
        timer.Start()
        Dim konsole As TextWriter = Console.Out
        Dim ausgabe As New StringWriter
        ' Status bar text and printed Word documents both go to Console, so capturing it here lets
        ' the receipt text be asserted afterwards.
        Console.SetOut(ausgabe)
        Try
            ' Main loads this assembly, starts OfficeCodeBehind, raises Open, raises
            ' SheetFollowHyperlink because a cell starts with '#', then BeforeClose, and saves the
            ' sheet back to datei unless cancelled.
            Microsoft.Office.Interop.Excel.Host.Main({datei, GetType(ix_Reisekosten_Excel2.OfficeCodeBehind).Assembly.Location})
        Finally
            ' Restoring the console and stopping the timer in Finally keeps a failing run from
            ' leaving output captured or forms being closed for later tests.
            Console.SetOut(konsole)
            timer.Stop()
        End Try

        ' Index 27 is sheet row 28; the sum, submission date and confirmation code are read from
        ' the saved file.
        zeilen = File.ReadAllLines(datei)
        Assert.Equal("Summe;155", zeilen(27))
        Assert.StartsWith("Eingereicht am: ", zeilen(29))
        ' New Guid throws on text that is not a Guid, which fails the test.
        Dim key As Guid = New Guid(zeilen(30).Substring("Bestätigungscode: ".Length))
        Assert.Equal(2, GespeicherteAbrechnung(key).Positionen.Count)
        Assert.Contains("Antragsteller: Dr. Max Mustermann", ausgabe.ToString())
        Assert.Contains("Bestätigungscode: " & key.ToString(), ausgabe.ToString())
    End Sub

    <Fact>
    Public Sub FindControlGivesControlOrNothing()
        Dim datei As String = Path.GetTempFileName()
        Dim book As New Microsoft.Office.Interop.Excel.Workbook(datei)
        Dim knopf As New Button
        CType(book.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet).Controls.Add("Einreichen", knopf)
        Dim codeBehind As New ix_Reisekosten_Excel2.OfficeCodeBehind
        codeBehind._Startup(New Microsoft.Office.Interop.Excel.Application, book)
        Assert.Same(knopf, codeBehind.FindControl("Einreichen"))
        ' "Fehlt" is not in the sheet's Controls, for which OLEObjects throws; the assertion
        ' requires FindControl to give Nothing instead.
        Assert.Null(codeBehind.FindControl("Fehlt"))
    End Sub

    <Fact>
    Public Sub ServiceStoresSubmittedClaim()
        Dim abr As New ix_Reisekosten_Excel2.de.ix.Reisekostenabrechnung
        abr.MitarbeiterName = "Dr. Max Mustermann"
        abr.Personalnummer = 1872
        abr.Positionen = New ArrayList
        abr.Positionen.Add(New ix_Reisekosten_Excel2.de.ix.ReisekostenPosition With {.Text = "Taxi", .Betrag = 18})
        abr.Positionen.Add(New ix_Reisekosten_Excel2.de.ix.ReisekostenPosition With {.Text = "Parken", .Betrag = 6})
        Dim key As Guid = New ix_Reisekosten_Excel2.de.ix.ReisekostenService().ReisekostenAbrechnungEinreichen(abr)

        Dim gespeichert = GespeicherteAbrechnung(key)
        Assert.Equal("Dr. Max Mustermann", gespeichert.MitarbeiterName)
        ' Index 1 is the second item added, so this checks that the stored list keeps its order.
        Assert.Equal("Parken", gespeichert.Positionen(1).Text)
    End Sub
End Class
