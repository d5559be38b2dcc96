using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using de.iX.Reisekosten.GL;

namespace ix_Reisekosten_Web
{
    /// <summary>
    /// The approval page that the supervisor's mail links to: shows the claim stored under GUID.
    /// </summary>
    public class Genehmigung : Page
    {
        protected Reisekostenabrechnung Abr;
        protected Label Ergebnis;

        protected void Page_Load(object sender, EventArgs e)
        {
            Abr = Reisekostenabrechnung.GetByID(Request.QueryString["GUID"]);
        }

        protected void Genehmigen_Click(object sender, EventArgs e)
        {
            if (Abr.SaveFinal())
                Ergebnis.Text = "Die Reisekostenabrechnung ist genehmigt.";
        }
    }
}
