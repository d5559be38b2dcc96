<%@ Page Language="C#" Inherits="ix_Reisekosten_Web.Genehmigung" %>
<%@ Import Namespace="de.iX.Reisekosten.GL" %>
<html>
<head><title>Reisekostengenehmigung</title></head>
<body>
<form runat="server">
<p>Antragsteller: <%= Server.HtmlEncode(Abr.MitarbeiterName) %></p>
<p>Reisegrund: <%= Server.HtmlEncode(Abr.ReiseGrund) %></p>
<p>Beginn: <%= Abr.Beginn %></p>
<p>Ende: <%= Abr.Ende %></p>
<p>Summe: <%= Abr.Summe %></p>
<table>
<tr><th>Text</th><th>Betrag</th><th>Bemerkung</th></tr>
<% foreach (ReisekostenPosition p in Abr.Positionen) { %>
<tr><td><%= Server.HtmlEncode(p.Text) %></td><td><%= p.Betrag %></td><td><%= Server.HtmlEncode(p.Bemerkung) %></td></tr>
<% } %>
</table>
<asp:Button ID="Genehmigen" runat="server" Text="Genehmigen" OnClick="Genehmigen_Click" />
<asp:Label ID="Ergebnis" runat="server" />
</form>
</body>
</html>
