Option Strict Off
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class Upgrade2012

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NorreLio.Obberen.Common.Database.Upgrade2012", GetType(Upgrade2012).Assembly)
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

        Friend Shared ReadOnly Property Database100010() As String
            Get
                Return ResourceManager.GetString("Database100010", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1031() As String
            Get
                Return ResourceManager.GetString("Database1031", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1036() As String
            Get
                Return ResourceManager.GetString("Database1036", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1037() As String
            Get
                Return ResourceManager.GetString("Database1037", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1038() As String
            Get
                Return ResourceManager.GetString("Database1038", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1039() As String
            Get
                Return ResourceManager.GetString("Database1039", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1040() As String
            Get
                Return ResourceManager.GetString("Database1040", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1041() As String
            Get
                Return ResourceManager.GetString("Database1041", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1042() As String
            Get
                Return ResourceManager.GetString("Database1042", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database1043() As String
            Get
                Return ResourceManager.GetString("Database1043", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Database58() As String
            Get
                Return ResourceManager.GetString("Database58", resourceCulture)
            End Get
        End Property
    End Class

End Namespace
