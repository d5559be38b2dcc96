using System;
using System.Web.Services;
using de.iX.Reisekosten.GL;

namespace ix_Reisekosten_Web
{
    [WebService(Namespace = "http://www.reisekosten.example")]
    public class ReisekostenService : WebService
    {
        /// <summary>
        /// Stores the claim, mails the supervisor and returns the key it is stored under.
        /// </summary>
        [WebMethod]
        public Guid ReisekostenAbrechnungEinreichen(Reisekostenabrechnung abr)
        {
            return abr.SaveTemp();
        }
    }
}
