<%@ WebService Language="C#" Class="ix_Reisekosten_Web.ReisekostenService" %>
