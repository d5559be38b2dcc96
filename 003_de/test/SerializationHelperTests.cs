/*
 * Round-trips a one-position claim through the binary, SOAP and XML paths of SerializationHelper,
 * both through a file and in memory, and checks that the name and amount survive.
 */
using System.IO;
using System.Text;
using de.drarerex;
using de.iX.Reisekosten.GL;
using Xunit;

public class SerializationHelperTests
{
    static Reisekostenabrechnung Claim()
    {
        Reisekostenabrechnung abr = new Reisekostenabrechnung();
        abr.MitarbeiterName = "Erika Musterfrau";
        abr.NeuePosition("Taxi", 12.5f);
        return abr;
    }

    static void AssertClaim(object o)
    {
        Reisekostenabrechnung abr = (Reisekostenabrechnung)o;
        Assert.Equal("Erika Musterfrau", abr.MitarbeiterName);
        Assert.Equal(12.5f, ((ReisekostenPosition)abr.Positionen[0]).Betrag);
    }

    [Fact]
    public void FileRoundTrips()
    {
        // The three formats reuse this one temporary path in turn, each read following its own
        // write.
        string datei = Path.GetTempFileName();
        SerializationHelper.Bin_Serialize(Claim(), datei);
        AssertClaim(SerializationHelper.Bin_Deserialize(datei));
        // Mono's SoapFormatter cannot read back a DateTime field, so SOAP takes a position alone.
        SerializationHelper.Soap_Serialize(Claim().Positionen[0], datei);
        Assert.Equal("Taxi", ((ReisekostenPosition)SerializationHelper.Soap_Deserialize(datei)).Text);
        SerializationHelper.Xml_Serialize(Claim(), datei);
        // The XML reader needs the target type passed in, unlike the binary and SOAP readers.
        AssertClaim(SerializationHelper.Xml_Deserialize(typeof(Reisekostenabrechnung), datei));
        File.Delete(datei);
    }

    [Fact]
    public void MemoryRoundTrips()
    {
        // Without a path, Bin_Serialize returns something Bin_Deserialize accepts directly, and
        // Xml_Serialize returns the XML as a string.
        AssertClaim(SerializationHelper.Bin_Deserialize(SerializationHelper.Bin_Serialize(Claim())));
        string xml = SerializationHelper.Xml_Serialize(Claim());
        AssertClaim(SerializationHelper.Xml_Deserialize_String(typeof(Reisekostenabrechnung), xml));
        // ASCII bytes of plain letters read back unchanged, so the test does not depend on which
        // encoding MS_To_String uses.
        Assert.Equal("Taxi", SerializationHelper.MS_To_String(new MemoryStream(Encoding.ASCII.GetBytes("Taxi"))));
    }
}
