/*
 * Checks the claim layer against a fixed data set. It covers employee lookup by personnel number
 * with its chain of supervisors. It also covers SaveTemp, which stores a claim under a new Guid
 * and leaves a mail for the supervisor in a maildir under the folder named by REISEKOSTEN_DATEN.
 * Each save test saves first, then reloads the claim through GetByID with the Guid's string form.
 */
using System;
using System.IO;
using System.Linq;
using de.iX.Reisekosten.GL;
using Xunit;

public class AbrechenmodulTests
{
    [Fact]
    public void KnownNumberLoadsEmployeeAndSupervisorChain()
    {
        Mitarbeiter m = new Mitarbeiter(1872);
        Assert.Equal("Dr. Max Mustermann", m.Name);
        Assert.Equal(12345, m.Kostenstelle);
        Assert.Equal("erika.musterfrau@firma.example", m.Vorgesetzer.EMail);
        Assert.Equal(6789, m.Vorgesetzer.Personalnummer);
        // The supervisor's own Vorgesetzer is an object, not null, but it carries no loaded name;
        // reading Name on null would throw instead.
        Assert.Null(m.Vorgesetzer.Vorgesetzer.Name);
    }

    [Fact]
    public void UnknownNumberLeavesDefaults()
    {
        Mitarbeiter m = new Mitarbeiter(4711);
        Assert.Null(m.Name);
        Assert.Equal(0, m.Personalnummer);
        // An unknown number leaves Vorgesetzer null, unlike a known employee whose chain ends in
        // an empty object.
        Assert.Null(m.Vorgesetzer);
    }

    [Fact]
    public void SaveTempStoresClaimAndMailsSupervisor()
    {
        Reisekostenabrechnung abr = new Reisekostenabrechnung();
        abr.Personalnummer = 1872;
        abr.MitarbeiterName = "Dr. Max Mustermann";
        abr.NeuePosition("Bahn", 120.5f);
        abr.NeuePosition("Hotel", 89f);
        Guid key = abr.SaveTemp();

        Reisekostenabrechnung stored = Reisekostenabrechnung.GetByID(key.ToString());
        Assert.Equal(new[] { "Bahn", "Hotel" }, stored.Positionen.Cast<ReisekostenPosition>().Select(p => p.Text));
        // Positions keep the order of the NeuePosition calls, so index 1 is the hotel entry.
        Assert.Equal(89f, ((ReisekostenPosition)stored.Positionen[1]).Betrag);

        string maildir = Path.Combine(Environment.GetEnvironmentVariable("REISEKOSTEN_DATEN"), "mail", "new");
        // The mail is picked among every file in new by the approval link with this key, so mails
        // from earlier runs may stay in the folder; Single fails if none or two match.
        string mail = Directory.GetFiles(maildir).Select(File.ReadAllText)
            .Single(t => t.Contains("Genehmigung.aspx?GUID=" + key));
        Assert.Contains("X-RcptTo: erika.musterfrau@firma.example", mail);
        Assert.Matches("Content-Disposition: attachment; filename=.*" + key + ".xml", mail);
    }

    [Fact]
    public void SaveTempWithoutSupervisorAddressStillReturnsKey()
    {
        // 0 has no supervisor, 6789's supervisor has no address.
        foreach (long nummer in new long[] { 0, 6789 })
        {
            Reisekostenabrechnung abr = new Reisekostenabrechnung();
            abr.Personalnummer = nummer;
            Assert.Equal(nummer, Reisekostenabrechnung.GetByID(abr.SaveTemp().ToString()).Personalnummer);
        }
    }
}
