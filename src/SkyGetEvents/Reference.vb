Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SkyGetEvents
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GetEventsSoap", [Namespace]:="http://www.serviceintegrator.example/existbus")>  _
    Partial Public Class GetEvents
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor must run before Url is set, and Url takes a copy of the
            ' setting's value at that moment, so a later change to the setting reaches only
            ' proxies created afterwards.
            MyBase.New
            ' The address comes from application settings, so it can be changed in the config file
            ' without rebuilding.
            Me.Url = Global.SkyManager.My.MySettings.Default.SkyManager_SkyGetEvents_GetEvents
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetEvents/getevents", RequestNamespace:="http://www.serviceintegrator.example/existbus", ResponseNamespace:="http://www.serviceintegrator.example/existbus", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getevents(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal codice_utente As String) As <System.Xml.Serialization.XmlElementAttribute("return")> List
            ' Invoke builds a wrapped, literal request: a getevents element in the existbus
            ' namespace with one child per array item, in array order. The items must therefore
            ' stay in the order of the method's parameters. A SOAP fault in the reply is raised by
            ' Invoke as a SoapException, so a fault never reaches the cast below.
            Dim results() As Object = Me.Invoke("getevents", New Object() {codice_hotel, id_chiave_hotel, codice_utente})
            ' The return value comes first in results; with no ByRef parameters it is the only
            ' item, and it holds the List read from the return element.
            Return CType(results(0),List)
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.serviceintegrator.example/existbus")>  _
    Partial Public Class List
        
        '''<remarks/>
        Public id_esito As String
        
        '''<remarks/>
        Public descr_esito As String
        
        ''' <summary>
        ''' One Event element for each event consumed; Nothing when the reply holds none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Event")>  _
        Public [Event]() As EventContent
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.serviceintegrator.example/existbus")>  _
    Partial Public Class EventContent
        
        '''<remarks/>
        Public costo As String
        
        '''<remarks/>
        Public descr_camera As String
        
        '''<remarks/>
        Public tipo_evento As String
        
        '''<remarks/>
        Public data_acquisto As String
        
        '''<remarks/>
        Public descrizione_evento As String
    End Class
End Namespace
