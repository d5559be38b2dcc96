' Needs the web service and the mail server running (004_ix_Reisekosten_Web/service start).
Public Class TestAppTests
    <Fact>
    Public Sub TestAppStoresBothClaimsAndPrintsReceipt()
        ' Run as the README says: in the web service's working folder.
        Dim daten As String = Environment.GetEnvironmentVariable("REISEKOSTEN_DATEN")
        ' Only files created during this run are examined, by removing this snapshot with Except.
        Dim vorher() As String = Directory.GetFiles(daten)
        Dim start As New ProcessStartInfo("mono", Path.Combine(AppContext.BaseDirectory, "TestApp.exe")) With {
            .WorkingDirectory = daten, .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(start)
        ' Reading standard output to the end before WaitForExit keeps the child from blocking on a
        ' full pipe.
        Dim ausgabe As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()

        Assert.Equal(0, p.ExitCode)
        Assert.Contains("Folgende Reisekostenabrechnung wurde erfolgreich", ausgabe)
        ' Filtering on ReiseGrund "test" ignores other XML files written meanwhile; exactly two
        ' claims with two items each are expected.
        Dim neu = Directory.GetFiles(daten).Except(vorher).Where(Function(f) f.EndsWith(".xml")).
            Select(Function(f) CType(de.drarerex.SerializationHelper.Xml_Deserialize(GetType(Reisekostenabrechnung), f), Reisekostenabrechnung)).
            Where(Function(a) a.ReiseGrund = "test").ToList()
        Assert.Equal(2, neu.Count)
        Assert.All(neu, Sub(a) Assert.Equal(2, a.Positionen.Count))
    End Sub
End Class
