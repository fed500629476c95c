' Defines a SOAP client for the checkin operation on SoapHttpClientProtocol, plus the delegate and
' event-args types its asynchronous form uses. The synchronous checkin posts four strings through
' Invoke and unpacks the reply array into a return value and two ByRef outputs. checkinAsync posts
' the same request through InvokeAsync and reports back through the checkinCompleted event. The
' endpoint comes from application settings at construction. The shadowed Url and
' UseDefaultCredentials properties share a flag, so Windows credentials switch on automatically
' for a local endpoint and off again when leaving it, unless a caller set them explicitly.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SkyCheckIn
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CheckInSoap", [Namespace]:="http://www.serviceintegrator.example/existbus")>  _
    Partial Public Class CheckIn
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private checkinOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has chosen UseDefaultCredentials through the property; while false, a
        ''' later Url change may still switch credentials off automatically.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' MyBase.Url is still empty here, so the Url setter's local check fails and it only
            ' stores the value.
            Me.Url = Global.SkyManager.My.MySettings.Default.SkyManager_SkyCheckIn_CheckIn
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The UseDefaultCredentials setter just called marks the flag true, so it must be
                ' reset afterwards to record the choice as automatic rather than a caller's.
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
                ' Credentials are turned off only when moving from a local endpoint to a non-local
                ' one with no explicit choice made; e.g. going from localhost on port 8080 to a
                ' remote host sets them to false.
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
        Public Event checkinCompleted As checkinCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("CheckIn/checkin", RequestNamespace:="http://www.serviceintegrator.example/existbus", ResponseNamespace:="http://www.serviceintegrator.example/existbus", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkin(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_apertura As String, ByRef descr_esito As String, ByRef pin_corrente As String) As <System.Xml.Serialization.XmlElementAttribute("id_esito")> String
            ' Invoke returns the response elements in declared order: index 0 is id_esito, 1 is
            ' descr_esito and 2 is pin_corrente.
            Dim results() As Object = Me.Invoke("checkin", New Object() {codice_hotel, id_chiave_hotel, descr_camera, data_apertura})
            descr_esito = CType(results(1),String)
            pin_corrente = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkinAsync(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_apertura As String)
            Me.checkinAsync(codice_hotel, id_chiave_hotel, descr_camera, data_apertura, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkinAsync(ByVal codice_hotel As String, ByVal id_chiave_hotel As String, ByVal descr_camera As String, ByVal data_apertura As String, ByVal userState As Object)
            ' The completion delegate is created on the first asynchronous call and reused by
            ' later ones on this instance.
            If (Me.checkinOperationCompleted Is Nothing) Then
                Me.checkinOperationCompleted = AddressOf Me.OncheckinOperationCompleted
            End If
            Me.InvokeAsync("checkin", New Object() {codice_hotel, id_chiave_hotel, descr_camera, data_apertura}, Me.checkinOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckinOperationCompleted(ByVal arg As Object)
            ' checkinCompletedEvent is the hidden delegate field VB creates for the event; with no
            ' handler attached the result is simply dropped.
            If (Not (Me.checkinCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkinCompleted(Me, New checkinCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local when its host is localhost in any letter case and its port is 1024
        ''' or above; port 8080 gives true, the default HTTP port 80 gives false. A Nothing URL
        ''' returns false before parsing, while a relative string makes the Uri constructor throw.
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
    Public Delegate Sub checkinCompletedEventHandler(ByVal sender As Object, ByVal e As checkinCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class checkinCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw reply array, in the same order as in checkin.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so no value is read from a call that
                ' did not complete.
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
        
        '''<remarks/>
        Public ReadOnly Property pin_corrente() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
End Namespace
