using System;
using System.Collections;
using System.Xml.Serialization;
using de.drarerex;

namespace de.iX.Reisekosten.GL
{
	/// <summary>
	/// Mitarbeiter-Datenmodell
	/// </summary>
    public class Mitarbeiter
    {
        public string Name;
        public long Personalnummer;
        public long Kostenstelle;
        public string UserID;
        public string EMail;
        public Mitarbeiter Vorgesetzer;

        /// <summary>
        /// Only personnel numbers 1872 and 6789 fill the fields. Any other number leaves every
        /// field at its default, including a null Vorgesetzer.
        /// </summary>
        public Mitarbeiter(long Personalnummer)
        {
            //Dummies
            if (Personalnummer== 1872)
                this.GetMitarbeiterByID("MM");
            if (Personalnummer== 6789)
                this.GetMitarbeiterByID("EM");
        }

        public Mitarbeiter(string Username)
        {
            this.GetMitarbeiterByID(Username);
        }

        /// <summary>
        /// IDs other than "MM" and "EM" leave the object unchanged. Each match builds its
        /// supervisor through the string constructor, so loading "MM" also loads "EM" as its
        /// Vorgesetzer.
        /// </summary>
        private void GetMitarbeiterByID(string ID)
        {
            //Dummies
            if (ID == "MM")
            {
                Name = "Dr. Max Mustermann";
                Personalnummer = 1872;
                UserID = "MaxMustermann";
                Kostenstelle = 12345;
                EMail = "max.mustermann@firma.example";
                Vorgesetzer = new Mitarbeiter("EM");
            }
            if (ID == "EM")
            {
                Name = "Erika Musterfrau";
                Personalnummer = 6789;
                UserID = "ErikaMusterfrau";
                Kostenstelle = 2324;
                EMail = "erika.musterfrau@firma.example";
                Vorgesetzer = new Mitarbeiter("JD");
            }
        }
    }

	/// <summary>
	/// Reisekostenabrechnung
	/// Diese Klasse speichert alle Daten zu extern gleisteten Reisekosten
	/// </summary>
    // XmlInclude lets XmlSerializer recognise ReisekostenPosition items inside the untyped
    // Positionen ArrayList when reading and writing.
    [Serializable, XmlInclude(typeof(ReisekostenPosition))]
	public class Reisekostenabrechnung
	{			
		#region Properties

		private const string DATASTORE = @"d:\Daten\";
		private const string SMTPSERVER = "smtp.firma.example";

		/// <summary>
		/// Ermittelt die Abrechen-Objekte
		/// </summary>
		/// <param name="GUID"></param>
		/// <returns></returns>
		public static Reisekostenabrechnung GetByID(string GUID)
		{
            // Parsing into a Guid turns the key into the lowercase hyphenated form that SaveTemp
            // uses in the file name. A malformed string throws FormatException before any file is
            // opened.
            Guid Key = new Guid(GUID);
            return (Reisekostenabrechnung)SerializationHelper.Xml_Deserialize(typeof(Reisekostenabrechnung), DATASTORE + Key.ToString() + ".xml");							
		}

		//Anfang der Reise
		public DateTime Beginn;
		//Ende der Reise
		public DateTime Ende;
		//Gesamtreisekosten
		public double Summe;
		//andere Properties
		public string MitarbeiterName="";
		public string ReiseGrund="";
		public long Personalnummer=0;
		public long Kostenstelle=0;
		//Liste mit Detailpositionen
		public System.Collections.ArrayList Positionen=new System.Collections.ArrayList();
		#endregion

		public Reisekostenabrechnung()
		{
		}

		#region Methoden
		/// <summary>
		/// Legt eine neue Reisekosten Detailposition an
		/// </summary>
		/// <param name="Text"></param>
		/// <param name="Betrag"></param>
        public void NeuePosition(string Text, float Betrag)
		{
			// Summe is a separate field and is not recalculated when a position is added.
			ReisekostenPosition P = new ReisekostenPosition();
			P.Text=Text;
			P.Betrag=Betrag;
			Positionen.Add(P);
		}

		/// <summary>
		/// Nach dem Anlegen wird die Reisekosten-Abrechnung vor Genehmigung zwischengespeichert und eine E-Mail an die übergeordnete Instanz versendet.
		/// </summary>
		/// <returns></returns>
		public System.Guid SaveTemp()
		{
			// Every call makes a fresh Guid, so saving the same claim twice gives two files under
			// different keys.
			Guid Key=System.Guid.NewGuid();
            // The file must exist before the attachment below is created from the same path.
            SerializationHelper.Xml_Serialize(this, DATASTORE + Key.ToString() + ".xml");
			//EMail vorbereiten
			string TextBlock="";
			TextBlock+="Folgende Reisekostenabrechnung wurde eingereicht:\n";
			TextBlock+="Antragsteller: "+MitarbeiterName+"\n";
			TextBlock+="Reisegrund: "+ReiseGrund+"\n";
			TextBlock+="Summe: "+Summe+"\n";
			TextBlock+="Klicken Sie auf dne nachfolgenden Link, um den Antrag zu genehmigen!\n";
			//Link zum Controller
			TextBlock+="http://localhost/iX_Reisekosten_Web/Genehmigung.aspx?GUID="+Key.ToString()+"\n";			
			System.Web.Mail.SmtpMail.SmtpServer=System.Configuration.ConfigurationManager.AppSettings["SmtpServer"] ?? SMTPSERVER;
		    // The supervisor address is looked up by Personalnummer. Without a known supervisor
		    // address no mail is sent, and the stored claim is still returned under its key.
		    Mitarbeiter M = new Mitarbeiter(Personalnummer);
		    if (M.Vorgesetzer == null || M.Vorgesetzer.EMail == null)
		        return Key;
			System.Web.Mail.MailMessage Mes = new System.Web.Mail.MailMessage();
			Mes.From= "Reisekosten@firma.example";
			Mes.To=M.Vorgesetzer.EMail;
			Mes.Subject="Reisekostengenehmigung";
			Mes.Body= TextBlock;
			//Anlagen
			System.Web.Mail.MailAttachment MesAnhang = new System.Web.Mail.MailAttachment(DATASTORE+Key.ToString()+".xml", System.Web.Mail.MailEncoding.Base64);
			Mes.Attachments.Add(MesAnhang);
			System.Web.Mail.SmtpMail.Send(Mes);
			// The returned key is the only handle to the stored file, and GetByID needs it to
			// reload the claim.
			return Key;
		}

        public bool SaveFinal()
		{			
			return true;
		}
		#endregion
	}

	/// <summary>
	/// Reisekostenposition
	/// </summary>
    [Serializable]
	public class ReisekostenPosition
	{
		public string Text;
		public float Betrag;
		public string Bemerkung;

		public ReisekostenPosition()
		{
		}		
	}	
}
