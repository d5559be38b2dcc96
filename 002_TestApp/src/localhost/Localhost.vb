' Client proxy for a SOAP service that accepts a travel expense claim and returns a Guid.
' ReisekostenService posts to a fixed local URL set in its constructor. It offers a blocking call
' and a Begin/End asynchronous pair for the same operation. Reisekostenabrechnung and
' ReisekostenPosition are plain data classes whose public fields the XML serializer writes into
' the request under the service namespace, with the positions carried in an untyped ArrayList.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost

    ''' <summary>
    ''' The XmlInclude attributes let the serializer recognise ReisekostenPosition and object arrays
    ''' as items of the untyped Positionen list, so any other item type placed there has to be
    ''' listed here as well.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="ReisekostenServiceSoap",  [Namespace]:="http://www.reisekosten.example")>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(Object())),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReisekostenPosition)),  _
     DebuggerStepThrough(),  _
     DesignerCategory("code")>  _
    Public Class ReisekostenService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            ' Callers can overwrite Url after construction to reach another server.
            Me.Url = "http://localhost/ix_Reisekosten_Web/ReisekostenService.asmx"
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.reisekosten.example/ReisekostenAbrechnungEinreichen", RequestNamespace:="http://www.reisekosten.example", ResponseNamespace:="http://www.reisekosten.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReisekostenAbrechnungEinreichen(ByVal abr As Reisekostenabrechnung) As System.Guid
            ' Invoke sends the claim as the single wrapped parameter and returns the response
            ' values in an array whose first element is the Guid.
            Dim results() As Object = Me.Invoke("ReisekostenAbrechnungEinreichen", New Object() {abr})
            Return CType(results(0),System.Guid)
        End Function

        Public Function BeginReisekostenAbrechnungEinreichen(ByVal abr As Reisekostenabrechnung, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' EndReisekostenAbrechnungEinreichen must be given the IAsyncResult returned here to
            ' collect the Guid.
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

        ''' <summary>
        ''' Personalnummer and Kostenstelle are Long, so they are serialized as 64-bit integers.
        ''' </summary>
        Public Personalnummer As Long

        Public Kostenstelle As Long

        Public Beginn As Date

        Public Ende As Date

        Public Summe As Double

        Public Positionen As System.Collections.ArrayList

        Public Sub New()
            MyBase.New
            ' Positionen is created here so callers can Add positions straight away, as TestWS
            ' does.
            Me.Positionen = New System.Collections.ArrayList()
        End Sub
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.reisekosten.example")>  _
    Public Class ReisekostenPosition

        Public Text As String

        ''' <summary>
        ''' As a Single, Betrag holds values between 262144 and 524288 only in steps of 1/32, so
        ''' 454545.56 is stored as 454545.5625.
        ''' </summary>
        Public Betrag As Single

        Public Bemerkung As String

        Public Sub New()
            MyBase.New
        End Sub
    End Class
End Namespace
