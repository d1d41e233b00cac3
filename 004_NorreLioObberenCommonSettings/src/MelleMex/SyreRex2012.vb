Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MelleMex
    
    ''' <summary>
    ''' Client for the licensing and support web service. Each operation has a blocking method that
    ''' returns the reply or throws, plus two Async overloads that report through a matching
    ''' Completed event. The binding name and namespace must match what the service publishes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SyreRex2012Soap", [Namespace]:="http://mellemex.co.za/")>  _
    Public Class SyreRex2012
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This callback runs when a ComputeHash async call finishes. It stays Nothing until the
        ''' first ComputeHashAsync call creates it, and after that the same delegate serves every
        ''' later call on this instance.
        ''' </summary>
        Private ComputeHashOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnIndividualInstallKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterManualOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateOnlyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateOnlyManualOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReActivationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeActivationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeActPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErrorReport2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErrorReportOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindDealersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindAccountantsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdatesCheckOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the last of the per-operation callbacks. An operation added to this client needs
        ''' a field like this, a Completed event, a blocking method, two Async overloads and an
        ''' On...OperationCompleted method, all keyed on the same operation name.
        ''' </summary>
        Private RegisterUsingPrevReleaseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor turned default credentials on for a local endpoint and
        ''' nothing has set them since. True means the Url setter must leave credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Setting Me.Url runs the shadowed setter while the explicit flag still has its default
        ''' False. The branch below then decides the flag from the configured address.
        ''' </summary>
        Public Sub New()
            ' The base protocol defaults are in place before this class assigns its address and
            ' credentials, so the steps below replace them rather than being replaced.
            MyBase.New
            ' Every new instance starts at the address held in the application settings. Callers
            ' can reassign Url afterwards to reach another endpoint.
            Me.Url = My.MySettings.Default.PallComLibSt_MelleMex_SyreRex2012
            ' A localhost address on port 8080 counts as local and gets default credentials. The
            ' same host with no port, which means port 80 for http, does not, and neither does any
            ' other host name.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' With True, each request carries the credentials of the account the process runs
                ' under, as given by CredentialCache.DefaultCredentials.
                Me.UseDefaultCredentials = true
                ' This must come after the assignment above. Setting UseDefaultCredentials through
                ' this class always marks the choice as explicit. Clearing the flag here records
                ' that credentials were switched on automatically for a local endpoint, so a later
                ' move to a remote Url can switch them off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as an explicit choice from the start, so later Url
                ' changes never touch credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This is Shadows, not Overrides. Code holding this object as a SoapHttpClientProtocol
        ''' sets the base Url directly and skips the credential handling below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' This reads straight from the base, so a value set through the base type shows
                ' here too.
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the current address is local, credentials were
                ' switched on automatically, and the new address is not local. Example: built with
                ' localhost on port 8080, then given a remote address, credentials go off. Given
                ' localhost on port 9000 instead, they stay on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes MyBase rather than Me so the explicit flag stays False. Going
                    ' through the shadowed property would record the change as the caller's own
                    ' choice, and later Url changes would stop adjusting credentials.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The check above reads the old address from MyBase.Url, so this store must come
                ' after it. In the reverse order the check would compare the new address with
                ' itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is also Shadows, so only calls through this class mark the choice. Any assignment,
        ''' even False, counts as explicit, and after it a Url change never alters credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This returns the base value, which may have been set through the base type
                ' without marking the flag.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value is stored on the base first and then the flag is set. After this, even
                ' a move from a local to a remote Url keeps whatever value was assigned here.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completion is posted through the synchronization context captured when the async call
        ''' started. A call started on a Windows Forms UI thread therefore raises its event on that
        ''' thread, where handlers may touch controls.
        ''' </summary>
        Public Event ComputeHashCompleted As ComputeHashCompletedEventHandler
        
        ''' <summary>
        ''' Only the async path raises these Completed events. Each blocking method such as
        ''' ReturnIndividualInstallKey returns its reply or throws, and never raises one.
        ''' </summary>
        Public Event ReturnIndividualInstallKeyCompleted As ReturnIndividualInstallKeyCompletedEventHandler
        
        Public Event RegisterCompleted As RegisterCompletedEventHandler
        
        Public Event RegisterManualCompleted As RegisterManualCompletedEventHandler
        
        Public Event ActivateOnlyCompleted As ActivateOnlyCompletedEventHandler
        
        Public Event ActivateOnlyManualCompleted As ActivateOnlyManualCompletedEventHandler
        
        Public Event ReActivationCompleted As ReActivationCompletedEventHandler
        
        Public Event DeActivationCompleted As DeActivationCompletedEventHandler
        
        Public Event ChangeActPasswordCompleted As ChangeActPasswordCompletedEventHandler
        
        Public Event ErrorReport2Completed As ErrorReport2CompletedEventHandler
        
        Public Event ErrorReportCompleted As ErrorReportCompletedEventHandler
        
        Public Event FindDealersCompleted As FindDealersCompletedEventHandler
        
        Public Event FindAccountantsCompleted As FindAccountantsCompletedEventHandler
        
        ''' <summary>
        ''' The updater's Main calls the blocking UpdatesCheck and waits for the reply, so it does
        ''' not use this event.
        ''' </summary>
        Public Event UpdatesCheckCompleted As UpdatesCheckCompletedEventHandler
        
        Public Event RegisterUsingPrevReleaseCompleted As RegisterUsingPrevReleaseCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action and the request and response namespaces must match the server exactly.
        ''' In document/literal wrapped style each parameter name becomes an XML element name, so
        ''' renaming a parameter changes the request sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ComputeHash", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComputeHash(ByVal InputString As String) As String
            ' The array must follow the parameter order of this method. The reply's return value
            ' comes back as results(0).
            Dim results() As Object = Me.Invoke("ComputeHash", New Object() {InputString})
            ' With Option Strict Off this cast is not checked at compile time. A reply carrying no
            ' value gives Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This passes Nothing as userState. Use the other overload when the call must be
        ''' identified in the handler or cancelled.
        ''' </summary>
        Public Overloads Sub ComputeHashAsync(ByVal InputString As String)
            Me.ComputeHashAsync(InputString, Nothing)
        End Sub
        
        Public Overloads Sub ComputeHashAsync(ByVal InputString As String, ByVal userState As Object)
            ' The callback delegate is created on the first async call and reused for every later
            ' one. There is one such field per operation.
            If (Me.ComputeHashOperationCompleted Is Nothing) Then
                Me.ComputeHashOperationCompleted = AddressOf Me.OnComputeHashOperationCompleted
            End If
            ' userState travels to the Completed event and is the key CancelAsync uses. Calls that
            ' overlap need distinct userState objects to be told apart.
            Me.InvokeAsync("ComputeHash", New Object() {InputString}, Me.ComputeHashOperationCompleted, userState)
        End Sub
        
        Private Sub OnComputeHashOperationCompleted(ByVal arg As Object)
            ' With no handler attached the outcome is discarded, including any exception in
            ' invokeArgs.Error. Async callers must subscribe before starting the call.
            If (Not (Me.ComputeHashCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs to every callback registered
                ' through InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through unchanged. Handlers should check them
                ' before reading the result.
                RaiseEvent ComputeHashCompleted(Me, New ComputeHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first argument of Invoke must equal this method's name. The base class finds the
        ''' method by that name and reads this attribute to build the request, so the attribute, the
        ''' method name and the string change together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ReturnIndividualInstallKey", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnIndividualInstallKey(ByVal uidVal As String, ByVal uidVal2 As String) As String
            ' This has the same shape as ComputeHash, with two string parameters. A fault returned
            ' by the server surfaces here as a SoapException, and a network failure as a
            ' WebException, before any result is read.
            Dim results() As Object = Me.Invoke("ReturnIndividualInstallKey", New Object() {uidVal, uidVal2})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReturnIndividualInstallKeyAsync(ByVal uidVal As String, ByVal uidVal2 As String)
            Me.ReturnIndividualInstallKeyAsync(uidVal, uidVal2, Nothing)
        End Sub
        
        Public Overloads Sub ReturnIndividualInstallKeyAsync(ByVal uidVal As String, ByVal uidVal2 As String, ByVal userState As Object)
            If (Me.ReturnIndividualInstallKeyOperationCompleted Is Nothing) Then
                Me.ReturnIndividualInstallKeyOperationCompleted = AddressOf Me.OnReturnIndividualInstallKeyOperationCompleted
            End If
            ' Passing a userState that an unfinished call on this instance still holds makes
            ' InvokeAsync throw ArgumentException. Reuse a state object only after its Completed
            ' event has run.
            Me.InvokeAsync("ReturnIndividualInstallKey", New Object() {uidVal, uidVal2}, Me.ReturnIndividualInstallKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this through the callback registered above, once for each call that
        ''' finishes, fails or is cancelled.
        ''' </summary>
        Private Sub OnReturnIndividualInstallKeyOperationCompleted(ByVal arg As Object)
            ' VB creates the hidden ReturnIndividualInstallKeyCompletedEvent field for the event.
            ' It is Nothing while no handler is attached, and this test checks it before any event
            ' arguments are built.
            If (Not (Me.ReturnIndividualInstallKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReturnIndividualInstallKeyCompleted(Me, New ReturnIndividualInstallKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Register, RegisterManual, ActivateOnly, ActivateOnlyManual, ReActivation, DeActivation,
        ''' ChangeActPassword and RegisterUsingPrevRelease all return clRegister, so one type
        ''' carries every licensing reply and a change to it affects all eight.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/Register", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Register(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer) As clRegister
            ' Nineteen values go out in signature order, ending with ProductNumber as an integer
            ' element. Reordering the array without the signature sends values under the wrong
            ' names.
            Dim results() As Object = Me.Invoke("Register", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber})
            ' The reply is deserialized into clRegister, so that type's members must match the
            ' response elements.
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub RegisterAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer)
            ' This overload adds Nothing as a twentieth argument and passes every other value
            ' through in the same order.
            Me.RegisterAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes last, after ProductNumber, here and in every other second Async overload
        ''' of this class.
        ''' </summary>
        Public Overloads Sub RegisterAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer, ByVal userState As Object)
            If (Me.RegisterOperationCompleted Is Nothing) Then
                Me.RegisterOperationCompleted = AddressOf Me.OnRegisterOperationCompleted
            End If
            ' This builds the same nineteen-value array as the blocking Register. The two arrays
            ' must be edited together, because nothing in the code ties one to the other.
            Me.InvokeAsync("Register", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber}, Me.RegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array goes into RegisterCompletedEventArgs without a cast,
                ' together with Error, Cancelled and UserState from the base class.
                RaiseEvent RegisterCompleted(Me, New RegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RegisterManual sends eighteen values: Register's first sixteen, from InstallKey through
        ''' MachineName, then ActKey, then ProductNumber.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/RegisterManual", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterManual(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal ActKey As String, ByVal ProductNumber As Integer) As clRegister
            ' Unlike Register, this sends ActKey in place of OSv and SoftV.
            Dim results() As Object = Me.Invoke("RegisterManual", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, ActKey, ProductNumber})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub RegisterManualAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal ActKey As String, ByVal ProductNumber As Integer)
            Me.RegisterManualAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, ActKey, ProductNumber, Nothing)
        End Sub
        
        Public Overloads Sub RegisterManualAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal ActKey As String, ByVal ProductNumber As Integer, ByVal userState As Object)
            If (Me.RegisterManualOperationCompleted Is Nothing) Then
                Me.RegisterManualOperationCompleted = AddressOf Me.OnRegisterManualOperationCompleted
            End If
            ' These are the same eighteen values in the same order as the blocking RegisterManual
            ' above.
            Me.InvokeAsync("RegisterManual", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, ActKey, ProductNumber}, Me.RegisterManualOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterManualOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterManualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler receives RegisterManualCompletedEventArgs, a type separate from
                ' Register's even though both replies are clRegister.
                RaiseEvent RegisterManualCompleted(Me, New RegisterManualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ActivateOnly sends ten values: InstallKey, HDDSerial, ProductID, the two uid values,
        ''' MachineName, OSv, SoftV, Pwd and ProductNumber, with the password second to last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ActivateOnly", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateOnly(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal Pwd As String, ByVal ProductNumber As Integer) As clRegister
            ' This carries Pwd but no company or contact details.
            Dim results() As Object = Me.Invoke("ActivateOnly", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV, Pwd, ProductNumber})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub ActivateOnlyAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal Pwd As String, ByVal ProductNumber As Integer)
            ' Nothing is appended as userState after ProductNumber, and the ten values pass
            ' through unchanged.
            Me.ActivateOnlyAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV, Pwd, ProductNumber, Nothing)
        End Sub
        
        Public Overloads Sub ActivateOnlyAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal Pwd As String, ByVal ProductNumber As Integer, ByVal userState As Object)
            If (Me.ActivateOnlyOperationCompleted Is Nothing) Then
                Me.ActivateOnlyOperationCompleted = AddressOf Me.OnActivateOnlyOperationCompleted
            End If
            ' The ten-value array here must match the blocking ActivateOnly element for element.
            Me.InvokeAsync("ActivateOnly", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV, Pwd, ProductNumber}, Me.ActivateOnlyOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateOnlyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateOnlyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The arguments type is ActivateOnlyCompletedEventArgs. Handlers of ActivateOnly
                ' and ActivateOnlyManual get different types.
                RaiseEvent ActivateOnlyCompleted(Me, New ActivateOnlyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ActivateOnlyManual sends nine values: the first six of ActivateOnly, then ActKey, Pwd
        ''' and ProductNumber.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ActivateOnlyManual", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateOnlyManual(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal ActKey As String, ByVal Pwd As String, ByVal ProductNumber As Integer) As clRegister
            ' This is the manual form of ActivateOnly, with ActKey in place of OSv and SoftV.
            Dim results() As Object = Me.Invoke("ActivateOnlyManual", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, ActKey, Pwd, ProductNumber})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub ActivateOnlyManualAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal ActKey As String, ByVal Pwd As String, ByVal ProductNumber As Integer)
            Me.ActivateOnlyManualAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, ActKey, Pwd, ProductNumber, Nothing)
        End Sub
        
        Public Overloads Sub ActivateOnlyManualAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal ActKey As String, ByVal Pwd As String, ByVal ProductNumber As Integer, ByVal userState As Object)
            If (Me.ActivateOnlyManualOperationCompleted Is Nothing) Then
                Me.ActivateOnlyManualOperationCompleted = AddressOf Me.OnActivateOnlyManualOperationCompleted
            End If
            ' This is the same nine-value order as the blocking ActivateOnlyManual.
            Me.InvokeAsync("ActivateOnlyManual", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, ActKey, Pwd, ProductNumber}, Me.ActivateOnlyManualOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateOnlyManualOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateOnlyManualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateOnlyManualCompleted(Me, New ActivateOnlyManualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ReActivation sends eight strings and, unlike the register and activate calls, no
        ''' ProductNumber.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ReActivation", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReActivation(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String) As clRegister
            ' ReActivation and DeActivation send identical argument lists, and only the operation
            ' name differs. A wrong name here sends the opposite request with no type error to
            ' catch it.
            Dim results() As Object = Me.Invoke("ReActivation", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub ReActivationAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String)
            Me.ReActivationAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV, Nothing)
        End Sub
        
        Public Overloads Sub ReActivationAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal userState As Object)
            If (Me.ReActivationOperationCompleted Is Nothing) Then
                Me.ReActivationOperationCompleted = AddressOf Me.OnReActivationOperationCompleted
            End If
            ' These eight strings are in the same order as the blocking ReActivation. Only the
            ' operation name separates this request from DeActivationAsync.
            Me.InvokeAsync("ReActivation", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV}, Me.ReActivationOperationCompleted, userState)
        End Sub
        
        Private Sub OnReActivationOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReActivationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReActivationCompleted(Me, New ReActivationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeActivation also sends eight strings and no ProductNumber.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/DeActivation", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeActivation(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String) As clRegister
            ' This has the same argument list as ReActivation. Only the operation name selects
            ' deactivation.
            Dim results() As Object = Me.Invoke("DeActivation", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub DeActivationAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String)
            Me.DeActivationAsync(InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV, Nothing)
        End Sub
        
        Public Overloads Sub DeActivationAsync(ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal userState As Object)
            If (Me.DeActivationOperationCompleted Is Nothing) Then
                Me.DeActivationOperationCompleted = AddressOf Me.OnDeActivationOperationCompleted
            End If
            ' The eight-value array matches ReActivationAsync exactly. The operation name and the
            ' callback field are what make this a deactivation.
            Me.InvokeAsync("DeActivation", New Object() {InstallKey, HDDSerial, ProductID, uidVal, uidVal2, MachineName, OSv, SoftV}, Me.DeActivationOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeActivationOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeActivationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeActivationCompleted(Me, New DeActivationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ChangeActPassword sends five strings: the install key, the two uid values and the two
        ''' passwords. No HDDSerial, ProductID or MachineName goes with it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ChangeActPassword", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChangeActPassword(ByVal InstallKey As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal OldPwd As String, ByVal NewPwd As String) As clRegister
            ' The old and new passwords are passed as separate elements in this order. Swapping
            ' them still compiles because both are strings.
            Dim results() As Object = Me.Invoke("ChangeActPassword", New Object() {InstallKey, uidVal, uidVal2, OldPwd, NewPwd})
            ' The reply is a clRegister, like those of the activation calls.
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub ChangeActPasswordAsync(ByVal InstallKey As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal OldPwd As String, ByVal NewPwd As String)
            Me.ChangeActPasswordAsync(InstallKey, uidVal, uidVal2, OldPwd, NewPwd, Nothing)
        End Sub
        
        Public Overloads Sub ChangeActPasswordAsync(ByVal InstallKey As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal OldPwd As String, ByVal NewPwd As String, ByVal userState As Object)
            If (Me.ChangeActPasswordOperationCompleted Is Nothing) Then
                Me.ChangeActPasswordOperationCompleted = AddressOf Me.OnChangeActPasswordOperationCompleted
            End If
            ' The five values follow the blocking method's order, with OldPwd fourth and NewPwd
            ' fifth.
            Me.InvokeAsync("ChangeActPassword", New Object() {InstallKey, uidVal, uidVal2, OldPwd, NewPwd}, Me.ChangeActPasswordOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeActPasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeActPasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeActPasswordCompleted(Me, New ChangeActPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ErrorReport2 sends five strings, with EmailAddress third, between uidVal2 and vMessage.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ErrorReport2", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ErrorReport2(ByVal uidVal As String, ByVal uidVal2 As String, ByVal EmailAddress As String, ByVal vMessage As String, ByVal vStack As String)
            ' There is no return value, but a fault reported by the server still throws from
            ' Invoke.
            Me.Invoke("ErrorReport2", New Object() {uidVal, uidVal2, EmailAddress, vMessage, vStack})
        End Sub
        
        Public Overloads Sub ErrorReport2Async(ByVal uidVal As String, ByVal uidVal2 As String, ByVal EmailAddress As String, ByVal vMessage As String, ByVal vStack As String)
            Me.ErrorReport2Async(uidVal, uidVal2, EmailAddress, vMessage, vStack, Nothing)
        End Sub
        
        Public Overloads Sub ErrorReport2Async(ByVal uidVal As String, ByVal uidVal2 As String, ByVal EmailAddress As String, ByVal vMessage As String, ByVal vStack As String, ByVal userState As Object)
            If (Me.ErrorReport2OperationCompleted Is Nothing) Then
                Me.ErrorReport2OperationCompleted = AddressOf Me.OnErrorReport2OperationCompleted
            End If
            ' These are the same five strings as the blocking ErrorReport2, with EmailAddress in
            ' third place.
            Me.InvokeAsync("ErrorReport2", New Object() {uidVal, uidVal2, EmailAddress, vMessage, vStack}, Me.ErrorReport2OperationCompleted, userState)
        End Sub
        
        Private Sub OnErrorReport2OperationCompleted(ByVal arg As Object)
            If (Not (Me.ErrorReport2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' There is no result to carry, so the plain AsyncCompletedEventArgs is used and
                ' handlers see only Error, Cancelled and UserState.
                RaiseEvent ErrorReport2Completed(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ErrorReport sends four strings: the two uid values, then vMessage and vStack.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/ErrorReport", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ErrorReport(ByVal uidVal As String, ByVal uidVal2 As String, ByVal vMessage As String, ByVal vStack As String)
            ' Like ErrorReport2 this is a Sub, so the result array from Invoke is dropped and
            ' success shows only as the absence of an exception.
            Me.Invoke("ErrorReport", New Object() {uidVal, uidVal2, vMessage, vStack})
        End Sub
        
        Public Overloads Sub ErrorReportAsync(ByVal uidVal As String, ByVal uidVal2 As String, ByVal vMessage As String, ByVal vStack As String)
            Me.ErrorReportAsync(uidVal, uidVal2, vMessage, vStack, Nothing)
        End Sub
        
        Public Overloads Sub ErrorReportAsync(ByVal uidVal As String, ByVal uidVal2 As String, ByVal vMessage As String, ByVal vStack As String, ByVal userState As Object)
            If (Me.ErrorReportOperationCompleted Is Nothing) Then
                Me.ErrorReportOperationCompleted = AddressOf Me.OnErrorReportOperationCompleted
            End If
            ' These four values follow the blocking ErrorReport's order.
            Me.InvokeAsync("ErrorReport", New Object() {uidVal, uidVal2, vMessage, vStack}, Me.ErrorReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnErrorReportOperationCompleted(ByVal arg As Object)
            If (Not (Me.ErrorReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This is the same as ErrorReport2, without the email address.
                RaiseEvent ErrorReportCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FindDealers and FindAccountants are the only operations here with no parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/FindDealers", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindDealers() As System.Data.DataSet
            ' New Object(-1) {} is an empty array. The operation takes no parameters.
            Dim results() As Object = Me.Invoke("FindDealers", New Object(-1) {})
            ' The reply is a whole DataSet. Its tables and columns are whatever the server sends.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' With no parameters, this overload only supplies Nothing as userState.
        ''' </summary>
        Public Overloads Sub FindDealersAsync()
            Me.FindDealersAsync(Nothing)
        End Sub
        
        Public Overloads Sub FindDealersAsync(ByVal userState As Object)
            If (Me.FindDealersOperationCompleted Is Nothing) Then
                Me.FindDealersOperationCompleted = AddressOf Me.OnFindDealersOperationCompleted
            End If
            ' The async request also carries the empty array, so it has the same body as the
            ' blocking call.
            Me.InvokeAsync("FindDealers", New Object(-1) {}, Me.FindDealersOperationCompleted, userState)
        End Sub
        
        Private Sub OnFindDealersOperationCompleted(ByVal arg As Object)
            If (Not (Me.FindDealersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler gets FindDealersCompletedEventArgs, which holds the raw Results
                ' array with the DataSet in it.
                RaiseEvent FindDealersCompleted(Me, New FindDealersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FindAccountants has the same shape as FindDealers: no parameters and a DataSet reply
        ''' whose tables the server decides.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/FindAccountants", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindAccountants() As System.Data.DataSet
            Dim results() As Object = Me.Invoke("FindAccountants", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub FindAccountantsAsync()
            Me.FindAccountantsAsync(Nothing)
        End Sub
        
        Public Overloads Sub FindAccountantsAsync(ByVal userState As Object)
            If (Me.FindAccountantsOperationCompleted Is Nothing) Then
                Me.FindAccountantsOperationCompleted = AddressOf Me.OnFindAccountantsOperationCompleted
            End If
            ' This sends the same empty parameter array as FindDealersAsync, under the
            ' FindAccountants operation name.
            Me.InvokeAsync("FindAccountants", New Object(-1) {}, Me.FindAccountantsOperationCompleted, userState)
        End Sub
        
        Private Sub OnFindAccountantsOperationCompleted(ByVal arg As Object)
            If (Not (Me.FindAccountantsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FindAccountantsCompleted(Me, New FindAccountantsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' In the updater this call gets 2012 as YearRelease, the product number from its command
        ''' line as Product and the installed build as BuildOn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/UpdatesCheck", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdatesCheck(ByVal uidVal As String, ByVal uidVal2 As String, ByVal YearRelease As Integer, ByVal Product As Integer, ByVal BuildOn As Integer) As clUpdate
            ' YearRelease, Product and BuildOn go out as integer elements. The reply is
            ' deserialized into clUpdate.
            Dim results() As Object = Me.Invoke("UpdatesCheck", New Object() {uidVal, uidVal2, YearRelease, Product, BuildOn})
            ' The updater reads UpdateAvailable, Build, BuildString, DBVersion, DatePublished,
            ' Notes, VersionHistory, CanAutoUpdate and FileLocation from this clUpdate, so those
            ' members must be filled by deserialization.
            Return CType(results(0),clUpdate)
        End Function
        
        Public Overloads Sub UpdatesCheckAsync(ByVal uidVal As String, ByVal uidVal2 As String, ByVal YearRelease As Integer, ByVal Product As Integer, ByVal BuildOn As Integer)
            Me.UpdatesCheckAsync(uidVal, uidVal2, YearRelease, Product, BuildOn, Nothing)
        End Sub
        
        Public Overloads Sub UpdatesCheckAsync(ByVal uidVal As String, ByVal uidVal2 As String, ByVal YearRelease As Integer, ByVal Product As Integer, ByVal BuildOn As Integer, ByVal userState As Object)
            If (Me.UpdatesCheckOperationCompleted Is Nothing) Then
                Me.UpdatesCheckOperationCompleted = AddressOf Me.OnUpdatesCheckOperationCompleted
            End If
            ' The three integers keep the blocking method's order: YearRelease, Product, BuildOn.
            Me.InvokeAsync("UpdatesCheck", New Object() {uidVal, uidVal2, YearRelease, Product, BuildOn}, Me.UpdatesCheckOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdatesCheckOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdatesCheckCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdatesCheckCompletedEventArgs gets the Results array that holds the clUpdate
                ' reply, along with the error and cancel flags.
                RaiseEvent UpdatesCheckCompleted(Me, New UpdatesCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With twenty values, RegisterUsingPrevRelease has the longest parameter list of any
        ''' operation here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://mellemex.co.za/RegisterUsingPrevRelease", RequestNamespace:="http://mellemex.co.za/", ResponseNamespace:="http://mellemex.co.za/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterUsingPrevRelease(ByVal InstallKey2011 As String, ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer) As clRegister
            ' InstallKey2011 comes before InstallKey. The other nineteen values follow Register's
            ' order.
            Dim results() As Object = Me.Invoke("RegisterUsingPrevRelease", New Object() {InstallKey2011, InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber})
            Return CType(results(0),clRegister)
        End Function
        
        Public Overloads Sub RegisterUsingPrevReleaseAsync(ByVal InstallKey2011 As String, ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer)
            Me.RegisterUsingPrevReleaseAsync(InstallKey2011, InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber, Nothing)
        End Sub
        
        Public Overloads Sub RegisterUsingPrevReleaseAsync(ByVal InstallKey2011 As String, ByVal InstallKey As String, ByVal HDDSerial As String, ByVal ProductID As String, ByVal uidVal As String, ByVal uidVal2 As String, ByVal CoName As String, ByVal Contact As String, ByVal Address As String, ByVal City As String, ByVal Prov As String, ByVal Postal As String, ByVal Country As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal MachineName As String, ByVal OSv As String, ByVal SoftV As String, ByVal ProductNumber As Integer, ByVal userState As Object)
            If (Me.RegisterUsingPrevReleaseOperationCompleted Is Nothing) Then
                Me.RegisterUsingPrevReleaseOperationCompleted = AddressOf Me.OnRegisterUsingPrevReleaseOperationCompleted
            End If
            ' InstallKey2011 leads the array here as in the blocking method. Leaving it out or
            ' moving it would send every later value under the next element's name.
            Me.InvokeAsync("RegisterUsingPrevRelease", New Object() {InstallKey2011, InstallKey, HDDSerial, ProductID, uidVal, uidVal2, CoName, Contact, Address, City, Prov, Postal, Country, Phone, Fax, Email, MachineName, OSv, SoftV, ProductNumber}, Me.RegisterUsingPrevReleaseOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterUsingPrevReleaseOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterUsingPrevReleaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RegisterUsingPrevReleaseCompletedEventArgs is the last of the result-carrying
                ' event argument types built in this class.
                RaiseEvent RegisterUsingPrevReleaseCompleted(Me, New RegisterUsingPrevReleaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This only forwards to the base class. A call can be cancelled only through the userState
        ''' object it was started with.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' When the state matches an unfinished call, the request is aborted and that call's
            ' completion runs with Cancelled set. A state that matches no unfinished call has no
            ' effect.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host name is localhost, in any letter case,
        ''' with a port of 1024 or higher. Nothing returns False before parsing. Text that is not an
        ''' absolute URI makes New Uri throw UriFormatException, which then comes out of the
        ''' constructor or the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing happens only after the Nothing check, so an unset Url never reaches the Uri
            ' constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost on port 8080 gives True. localhost on port 80 gives False because
            ' 80 is below 1024. The loopback address written as numbers gives False even on 8080,
            ' because only the host name localhost is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
