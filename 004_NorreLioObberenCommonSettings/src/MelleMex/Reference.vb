' Defines the client-side message types for an XML web service: two XML-serializable reply
' classes, one for registration-style calls and one for update checks, plus a completed-event
' argument class and a handler delegate for each asynchronous operation. An asynchronous reply
' arrives as an object array. The matching args class stores that array together with any error,
' the cancellation flag and the caller's state. Its Result property rethrows a stored failure
' before it casts the first array element to the operation's result type. Each operation's
' delegate, args class and result type must stay aligned, or handlers will not compile against the
' events that raise them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MelleMex
    
    ''' <summary>
    ''' Reply shape for the eight completed-event classes whose Result is clRegister (register,
    ''' manual register, activate, manual activate, reactivate, deactivate, password change and
    ''' registration using a previous release). XmlType ties the class to the service's XML
    ''' namespace, so elements are matched by that namespace as well as by name. An element absent
    ''' from the reply leaves its property at the default: False for Success and Nothing for each
    ''' string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webservice.example/")>  _
    Public Class clRegister
        
        ''' <summary>
        ''' Backing fields, one per property. Each property reads and writes its field with no
        ''' validation, so any value the reply carries, including Nothing or an empty string,
        ''' reaches callers unchanged.
        ''' </summary>
        Private successField As Boolean
        
        Private companyNameField As String
        
        Private passwordField As String
        
        Private errorMessageField As String
        
        Private activationCodeField As String
        
        ''' <summary>
        ''' XmlSerializer only round-trips public properties that have both a getter and a setter.
        ''' Dropping a Set block here would make deserialization skip that element without an error.
        ''' </summary>
        Public Property Success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
        
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Filled from the reply like every other member. No Exception on the event args is raised
        ''' for a reply that deserialized correctly, so a failure reported only through this text or
        ''' through Success must be checked by the caller.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property
        
        Public Property ActivationCode() As String
            Get
                Return Me.activationCodeField
            End Get
            Set
                Me.activationCodeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply to an update check, delivered through UpdatesCheckCompletedEventArgs. The version is
    ''' spread over four integers (Major, Minor, Build and DBVersion) plus the free-text
    ''' BuildString. Nothing in this class keeps BuildString consistent with the numeric fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webservice.example/")>  _
    Public Class clUpdate
        
        ''' <summary>
        ''' With no matching element, the Booleans deserialize as False and the integers as 0. An
        ''' empty reply therefore reads as UpdateAvailable False at version 0.0.0 with DBVersion 0.
        ''' </summary>
        Private updateAvailableField As Boolean
        
        Private majorField As Integer
        
        Private minorField As Integer
        
        Private buildField As Integer
        
        Private dBVersionField As Integer
        
        Private buildStringField As String
        
        ''' <summary>
        ''' Date is a value type, so a missing element leaves Date.MinValue rather than Nothing.
        ''' Comparing against Nothing cannot detect an unset publication date.
        ''' </summary>
        Private datePublishedField As Date
        
        Private canAutoUpdateField As Boolean
        
        Private fileLocationField As String
        
        Private notesField As String
        
        Private versionHistoryField() As Byte
        
        Public Property UpdateAvailable() As Boolean
            Get
                Return Me.updateAvailableField
            End Get
            Set
                Me.updateAvailableField = value
            End Set
        End Property
        
        Public Property Major() As Integer
            Get
                Return Me.majorField
            End Get
            Set
                Me.majorField = value
            End Set
        End Property
        
        Public Property Minor() As Integer
            Get
                Return Me.minorField
            End Get
            Set
                Me.minorField = value
            End Set
        End Property
        
        Public Property Build() As Integer
            Get
                Return Me.buildField
            End Get
            Set
                Me.buildField = value
            End Set
        End Property
        
        Public Property DBVersion() As Integer
            Get
                Return Me.dBVersionField
            End Get
            Set
                Me.dBVersionField = value
            End Set
        End Property
        
        Public Property BuildString() As String
            Get
                Return Me.buildStringField
            End Get
            Set
                Me.buildStringField = value
            End Set
        End Property
        
        Public Property DatePublished() As Date
            Get
                Return Me.datePublishedField
            End Get
            Set
                Me.datePublishedField = value
            End Set
        End Property
        
        Public Property CanAutoUpdate() As Boolean
            Get
                Return Me.canAutoUpdateField
            End Get
            Set
                Me.canAutoUpdateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain text taken from the reply. It is not parsed or checked as a path or address here.
        ''' </summary>
        Public Property FileLocation() As String
            Get
                Return Me.fileLocationField
            End Get
            Set
                Me.fileLocationField = value
            End Set
        End Property
        
        Public Property Notes() As String
            Get
                Return Me.notesField
            End Get
            Set
                Me.notesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The base64Binary data type makes XmlSerializer write the array as one base64 text
        ''' element and decode it back on read, rather than emitting one element per byte. If the
        ''' element is missing, the property stays Nothing instead of becoming an empty array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property VersionHistory() As Byte()
            Get
                Return Me.versionHistoryField
            End Get
            Set
                Me.versionHistoryField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous ComputeHash operation, whose result is a String. Every
    ''' completed-event class in this namespace follows the same pattern. It inherits Error,
    ''' Cancelled and UserState from AsyncCompletedEventArgs and adds only a typed view of the reply
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ComputeHashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply values in call order. Only index 0 is read, so an empty array makes Result throw
        ''' IndexOutOfRangeException once the error and cancellation checks have passed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can construct one. The base constructor records
        ''' exception, cancelled and userState. This constructor keeps the array reference exactly
        ''' as passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException that wraps Error
                ' when the call failed, and an InvalidOperationException when it was cancelled.
                ' Running it first keeps the read below from touching a reply that never arrived.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element comes back as Nothing, so a call that succeeded can still hand
                ' the caller a null string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as ComputeHashCompletedEventArgs and also yields a String. The two classes share
    ''' no code, so a change to one does not carry over to the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReturnIndividualInstallKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' First of the eight args classes whose Result is clRegister. For these, Error is set only
    ''' when the call itself fails. A reply that deserializes correctly raises nothing here even
    ''' when its Success field is False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegisterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                ' If results(0) holds an object of a different type, the CType conversion throws
                ' InvalidCastException. A Nothing element passes through as Nothing.
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Identical to RegisterCompletedEventArgs apart from the type name, so a handler for one
    ''' operation's event cannot receive the other's args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegisterManualCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for the ActivateOnly operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ActivateOnlyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for the manual variant of ActivateOnly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ActivateOnlyManualCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for ReActivation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReActivationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for DeActivation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeActivationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for ChangeActPassword.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChangeActPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a whole DataSet, so the caller receives whatever tables and schema the reply
    ''' carried. Nothing here checks which tables or columns are present.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindDealersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same DataSet-returning shape as FindDealersCompletedEventArgs, kept as a separate class so
    ''' each search has its own event type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindAccountantsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a clUpdate. A failed or cancelled check throws from Result instead of returning an
    ''' object with UpdateAvailable set to False. Treating a failed check as "no update" therefore
    ''' requires catching that exception.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdatesCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clUpdate
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clUpdate)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same clRegister-returning pattern, raised for RegisterUsingPrevRelease.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegisterUsingPrevReleaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As clRegister
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),clRegister)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signatures for the completion events. Each delegate names its own args class, so a
    ''' handler written for one operation cannot be attached to another operation's event without a
    ''' type error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ActivateOnlyCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateOnlyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ActivateOnlyManualCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateOnlyManualCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ChangeActPasswordCompletedEventHandler(ByVal sender As Object, ByVal e As ChangeActPasswordCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ComputeHashCompletedEventHandler(ByVal sender As Object, ByVal e As ComputeHashCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub DeActivationCompletedEventHandler(ByVal sender As Object, ByVal e As DeActivationCompletedEventArgs)
    
    ''' <summary>
    ''' ErrorReport2 and ErrorReport return no value, so their handlers take the base
    ''' AsyncCompletedEventArgs, which exposes only Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ErrorReport2CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ErrorReportCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub FindAccountantsCompletedEventHandler(ByVal sender As Object, ByVal e As FindAccountantsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub FindDealersCompletedEventHandler(ByVal sender As Object, ByVal e As FindDealersCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ReActivationCompletedEventHandler(ByVal sender As Object, ByVal e As ReActivationCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub RegisterCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub RegisterManualCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterManualCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub RegisterUsingPrevReleaseCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterUsingPrevReleaseCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub ReturnIndividualInstallKeyCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnIndividualInstallKeyCompletedEventArgs)
    
    ''' <summary>
    ''' UpdatesCheck handlers receive clUpdate through e.Result, and reading it is the point where a
    ''' stored failure is rethrown.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub UpdatesCheckCompletedEventHandler(ByVal sender As Object, ByVal e As UpdatesCheckCompletedEventArgs)
End Namespace
