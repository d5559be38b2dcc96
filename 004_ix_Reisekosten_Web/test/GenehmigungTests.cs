/*
 * Drives the approval page over HTTP. It saves a claim, fetches the page for its Guid and checks
 * the rendered applicant and positions. It then posts the form back to approve the claim, and
 * checks that a malformed Guid gives a server error naming FormatException.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using de.iX.Reisekosten.GL;
using Xunit;

/// <summary>
/// Runs against the page as the script 004_ix_Reisekosten_Web/service serves it.
/// </summary>
public class GenehmigungTests
{
    /// <summary>
    /// The key is appended directly, so the page receives it as its GUID query value.
    /// </summary>
    const string Seite = "http://localhost/iX_Reisekosten_Web/Genehmigung.aspx?GUID=";

    [Fact]
    public void ShowsStoredClaimAndApprovesIt()
    {
        // Stored in the server's working folder, where the page looks for it.
        Environment.CurrentDirectory = Environment.GetEnvironmentVariable("REISEKOSTEN_DATEN");
        Reisekostenabrechnung abr = new Reisekostenabrechnung();
        abr.Personalnummer = 1872;
        abr.MitarbeiterName = "Dr. Max Mustermann";
        abr.NeuePosition("Bahnfahrt", 64.5f);
        abr.NeuePosition("Hotel", 89f);
        Guid key = abr.SaveTemp();

        WebClient client = new WebClient { Encoding = Encoding.UTF8 };
        string html = client.DownloadString(Seite + key);
        Assert.Contains("Antragsteller: Dr. Max Mustermann", html);
        // Amounts render without trailing zeros: 64.5f as 64.5 and 89f as 89.
        Assert.Contains("<td>Bahnfahrt</td><td>64.5</td>", html);
        Assert.Contains("<td>Hotel</td><td>89</td>", html);
        // Before the button is posted, the page must not show the approval text.
        Assert.DoesNotContain("genehmigt", html);

        NameValueCollection form = new NameValueCollection();
        // Copies the hidden ASP.NET fields, whose names start with __, so the server can restore
        // the page's state and treat the post as a postback of this page.
        foreach (Match m in Regex.Matches(html, "name=\"(__\\w+)\" id=\"\\w+\" value=\"([^\"]*)\""))
            form.Add(m.Groups[1].Value, m.Groups[2].Value);
        // Posting the button's name with its value marks Genehmigen as the clicked control.
        form.Add("Genehmigen", "Genehmigen");
        string answer = Encoding.UTF8.GetString(client.UploadValues(Seite + key, form));
        Assert.Contains("Die Reisekostenabrechnung ist genehmigt.", answer);
    }

    [Fact]
    public void MalformedGuidGivesNoClaim()
    {
        WebException ex = Assert.Throws<WebException>(() => new WebClient().DownloadString(Seite + "keine-guid"));
        Assert.Equal(HttpStatusCode.InternalServerError, ((HttpWebResponse)ex.Response).StatusCode);
        Assert.Contains("FormatException", new StreamReader(ex.Response.GetResponseStream()).ReadToEnd());
    }
}
