' Wraps the SMS gateway's SOAP service for the rest of the program. SendSMS turns each call into a
' request through the framework's Invoke, which serializes the argument array and posts it to the
' Url set in the constructor. Invoke hands the reply back as an object array whose first item is
' the return value, and each method casts that item to its declared type. The CompletedEventArgs
' classes and their handler delegates carry the outcome of an asynchronous call. They keep the
' same kind of result array and only release its first item after the base class has checked for
' an error or cancellation.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SMSGATE
    
    ''' <summary>
    ''' Client for the SMS gateway's web service (SOAP 1.1, document/literal wrapped). Its address
    ''' comes from the program's setting ObberenSMS_SMSGATE_SendSMS.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SendSMSSoap", [Namespace]:="http://smsgate.example/")>  _
    Public Class SendSMS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The address is read once per instance; Url receives the string, so changing the setting
        ''' afterwards only affects proxies created later, while Url can still be reassigned on an
        ''' existing instance.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.ObberenSMS_SMSGATE_SendSMS
        End Sub
        
        ''' <summary>
        ''' The account's credits as text; a reply that is not a number means the login failed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://smsgate.example/CheckCredits", RequestNamespace:="http://smsgate.example/", ResponseNamespace:="http://smsgate.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckCredits(ByVal UserName As String, ByVal Password As String) As String
            ' The name passed to Invoke must equal this method's name, because the framework finds
            ' the SOAP attributes above through it, and the array must list the values in
            ' parameter order; renaming the method or reordering its parameters without updating
            ' this line breaks the request.
            Dim results() As Object = Me.Invoke("CheckCredits", New Object() {UserName, Password})
            ' results(0) holds the deserialized return value; with Option Strict Off, the explicit
            ' CType is what fixes the type handed to callers.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends each row of the dsSMSBulk table; returns how many failed (0: all sent), or a
        ''' negative value when the service itself failed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://smsgate.example/BulkSMS", RequestNamespace:="http://smsgate.example/", ResponseNamespace:="http://smsgate.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BulkSMS(ByVal UserName As String, ByVal Password As String, ByVal ds As System.Data.DataSet) As Long
            ' The whole DataSet, with its tables, is serialized into the request, and the reply is
            ' only a number, so it tells how many rows failed but not which ones.
            Dim results() As Object = Me.Invoke("BulkSMS", New Object() {UserName, Password, ds})
            ' Reading the result: 0 means every row went out, 3 means three rows failed, and any
            ' negative value means the service failed, so callers must check the sign before
            ' treating it as a count.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' The account's replies with an ID above LastID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://smsgate.example/RepliesDataset", RequestNamespace:="http://smsgate.example/", ResponseNamespace:="http://smsgate.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RepliesDataset(ByVal UserName As String, ByVal Password As String, ByVal LastID As Long) As System.Data.DataSet
            ' Passing the highest ID already handled, say 120, returns only replies with IDs
            ' greater than 120, so the caller must keep the largest ID it has seen between calls
            ' or it will receive the same replies again.
            Dim results() As Object = Me.Invoke("RepliesDataset", New Object() {UserName, Password, LastID})
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
    
    ''' <summary>
    ''' Event data for a CheckCredits call completed asynchronously; it stores the raw reply array
    ''' and converts only when Result is read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckCreditsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the array Invoke returns: item 0 is the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create it; the error, cancel flag and caller's
        ''' state go to the base class, which exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws when the call ended with an error (wrapped in a
        ''' TargetInvocationException) or was cancelled, so Result never yields a value from a
        ''' failed call; check Error and Cancelled first to avoid the exception.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Each delegate here pairs with the event-args class that shares its prefix, and that class is
    ''' the type of the handler's e parameter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub CheckCreditsCompletedEventHandler(ByVal sender As Object, ByVal e As CheckCreditsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub SentDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As SentDatasetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub RepliesDatasetCompletedEventHandler(ByVal sender As Object, ByVal e As RepliesDatasetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub BulkSMSCompletedEventHandler(ByVal sender As Object, ByVal e As BulkSMSCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub SingleSMSCompletedEventHandler(ByVal sender As Object, ByVal e As SingleSMSCompletedEventArgs)
    
    ''' <summary>
    ''' Same structure as CheckCreditsCompletedEventArgs, but its result is a DataSet.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SentDatasetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Like the other constructors, it only stores the array; nothing is cast until Result is
        ''' read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same guard as the other Result properties; a reply that is not a DataSet fails at this
        ''' cast.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RepliesDatasetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Holds the DataSet of replies; after a successful call, the caller should take the
        ''' highest ID it contains as the next LastID.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BulkSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Cast to Long, the same type BulkSMS returns, so the same reading applies: 0 means no
        ''' failures and a negative value means the service failed.
        ''' </summary>
        Public ReadOnly Property Result() As Long
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Long)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SingleSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Also read as a Long, and only after the error and cancellation check.
        ''' </summary>
        Public ReadOnly Property Result() As Long
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Long)
            End Get
        End Property
    End Class
End Namespace
