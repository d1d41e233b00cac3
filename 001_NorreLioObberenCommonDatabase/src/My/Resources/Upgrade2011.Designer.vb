Option Strict Off
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class Upgrade2011

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NorreLio.Obberen.Common.Database.Upgrade2011", GetType(Upgrade2011).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Database100002() As String
            Get
                Return ResourceManager.GetString("Database100002", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100003() As String
            Get
                Return ResourceManager.GetString("Database100003", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100004() As String
            Get
                Return ResourceManager.GetString("Database100004", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100005() As String
            Get
                Return ResourceManager.GetString("Database100005", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100006() As String
            Get
                Return ResourceManager.GetString("Database100006", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100007() As String
            Get
                Return ResourceManager.GetString("Database100007", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100008() As String
            Get
                Return ResourceManager.GetString("Database100008", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database100009() As String
            Get
                Return ResourceManager.GetString("Database100009", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1022() As String
            Get
                Return ResourceManager.GetString("Database1022", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1023() As String
            Get
                Return ResourceManager.GetString("Database1023", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1024() As String
            Get
                Return ResourceManager.GetString("Database1024", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1025() As String
            Get
                Return ResourceManager.GetString("Database1025", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1026() As String
            Get
                Return ResourceManager.GetString("Database1026", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1027() As String
            Get
                Return ResourceManager.GetString("Database1027", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1028() As String
            Get
                Return ResourceManager.GetString("Database1028", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1029() As String
            Get
                Return ResourceManager.GetString("Database1029", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1030() As String
            Get
                Return ResourceManager.GetString("Database1030", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database49() As String
            Get
                Return ResourceManager.GetString("Database49", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database50() As String
            Get
                Return ResourceManager.GetString("Database50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database51() As String
            Get
                Return ResourceManager.GetString("Database51", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database52() As String
            Get
                Return ResourceManager.GetString("Database52", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database53() As String
            Get
                Return ResourceManager.GetString("Database53", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database54() As String
            Get
                Return ResourceManager.GetString("Database54", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database55() As String
            Get
                Return ResourceManager.GetString("Database55", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database56() As String
            Get
                Return ResourceManager.GetString("Database56", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database57() As String
            Get
                Return ResourceManager.GetString("Database57", resourceCulture)
            End Get
        End Property
    End Class

End Namespace
