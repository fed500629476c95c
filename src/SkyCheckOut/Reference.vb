' Defines a SOAP client for the checkout operation on SoapHttpClientProtocol, with the delegate
' and event-args types its asynchronous form uses. It matches the check-in client, except that the
' request carries data_chiusura and the reply yields only a status code and a description.
' checkout sends four strings through Invoke and splits the two-element reply into its return
' value and a ByRef output. checkoutAsync sends the same request through InvokeAsync and reports
' through checkoutCompleted. The endpoint is read from application settings, and a flag links the
' shadowed Url and UseDefaultCredentials so automatic credential choices can be undone while
' explicit ones are kept.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SkyCheckOut
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CheckOutSoap", [Namespace]:="http://www.serviceintegrator.example/existbus")>  _
    Partial Public Class CheckOut
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private checkoutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller set UseDefaultCredentials; while it is true the Url setter
        ''' leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' With MyBase.Url still empty, the setter's local-endpoint test is false and the value
            ' is just stored.
            Me.Url = Global.SkyManager.My.MySettings.Default.SkyManager_SkyCheckOut_CheckOut
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Set after the property call, which had marked it true, so the local-endpoint
                ' default counts as automatic.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the old URL is local, credentials were chosen
                ' automatically, and the new URL is not local; otherwise the current credential
                ' setting stays.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event checkoutCompleted As checkoutCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CheckOut/checkout", RequestNamespace:="http://www.serviceintegrator.example/existbus", ResponseNamespace:="http://www.serviceintegrator.example/existbus", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkout(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_chiusura As String, ByRef descr_esito As String) As <System.Xml.Serialization.XmlElementAttribute("id_esito")> String
            ' The reply array holds id_esito at index 0 and descr_esito at index 1.
            Dim results() As Object = Me.Invoke("checkout", New Object() {codice_hotel, id_chiave_hotel, descr_camera, data_chiusura})
            descr_esito = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkoutAsync(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_chiusura As String)
            Me.checkoutAsync(codice_hotel, id_chiave_hotel, descr_camera, data_chiusura, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkoutAsync(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_chiusura As String, ByVal userState As Object)
            ' Bound lazily once per instance and reused by later asynchronous calls.
            If (Me.checkoutOperationCompleted Is Nothing) Then
                Me.checkoutOperationCompleted = AddressOf Me.OncheckoutOperationCompleted
            End If
            Me.InvokeAsync("checkout", New Object() {codice_hotel, id_chiave_hotel, descr_camera, data_chiusura}, Me.checkoutOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckoutOperationCompleted(ByVal arg As Object)
            ' Skips building the event args when no handler is subscribed to checkoutCompleted.
            If (Not (Me.checkoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkoutCompleted(Me, New checkoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base class; userState must match the value given to
            ' checkoutAsync to cancel that call.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Same rule as the check-in client: host localhost, ignoring case, on port 1024 or higher.
        ''' Nothing returns false before parsing, and a relative string makes the Uri constructor
        ''' throw.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub checkoutCompletedEventHandler(ByVal sender As Object, ByVal e As checkoutCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class checkoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds InvokeCompletedEventArgs.Results unchanged for the typed properties below.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary rethrows the call's error, or throws if the call was
                ' cancelled, before any result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property descr_esito() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
End Namespace
