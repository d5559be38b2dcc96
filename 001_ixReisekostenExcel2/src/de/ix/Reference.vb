' Client proxy and data types for the travel expense SOAP web service. ReisekostenService sends a
' Reisekostenabrechnung with its ReisekostenPosition lines as literal document-style XML and gets
' back a Guid, either blocking or through the Begin/End pair. The data classes are public fields
' mapped to elements in the service namespace.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.ix
    
    ''' <summary>
    ''' XmlInclude of ReisekostenPosition lets the serializer write the items of the untyped
    ''' ArrayList Positionen.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReisekostenServiceSoap", [Namespace]:="http://www.reisekosten.example"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReisekostenPosition)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Object()))>  _
    Public Class ReisekostenService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Default endpoint on the local machine; callers can set Url after construction to
            ' reach another server.
            Me.Url = "http://localhost/ix_Reisekosten_Web/ReisekostenService.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.reisekosten.example/ReisekostenAbrechnungEinreichen", RequestNamespace:="http://www.reisekosten.example", ResponseNamespace:="http://www.reisekosten.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReisekostenAbrechnungEinreichen(ByVal abr As Reisekostenabrechnung) As System.Guid
            ' Invoke returns the response parts as an object array; the first one holds the
            ' returned Guid.
            Dim results() As Object = Me.Invoke("ReisekostenAbrechnungEinreichen", New Object() {abr})
            Return CType(results(0),System.Guid)
        End Function
        
        ''' <summary>
        ''' Must be paired with EndReisekostenAbrechnungEinreichen on the returned IAsyncResult to
        ''' obtain the Guid.
        ''' </summary>
        Public Function BeginReisekostenAbrechnungEinreichen(ByVal abr As Reisekostenabrechnung, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ReisekostenAbrechnungEinreichen", New Object() {abr}, callback, asyncState)
        End Function
        
        Public Function EndReisekostenAbrechnungEinreichen(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.reisekosten.example")>  _
    Public Class Reisekostenabrechnung
        
        Public MitarbeiterName As String
        
        Public ReiseGrund As String
        
        Public Personalnummer As Long
        
        Public Kostenstelle As Long
        
        Public Beginn As Date
        
        Public Ende As Date
        
        ''' <summary>
        ''' Not computed by this class; the Excel code fills it with the sum of the line amounts.
        ''' </summary>
        Public Summe As Double
        
        Public Positionen As System.Collections.ArrayList
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.reisekosten.example")>  _
    Public Class ReisekostenPosition
        
        Public Text As String
        
        ''' <summary>
        ''' Single, so amounts set from a Double keep only about seven significant digits.
        ''' </summary>
        Public Betrag As Single
        
        Public Bemerkung As String
    End Class
End Namespace
