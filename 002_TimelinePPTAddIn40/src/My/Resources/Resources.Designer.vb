Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TimelinePPTAddIn40.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Chart.
        '''</summary>
        Friend ReadOnly Property Chart() As String
            Get
                Return ResourceManager.GetString("Chart", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DocumentWindow.
        '''</summary>
        Friend ReadOnly Property DocumentWindow() As String
            Get
                Return ResourceManager.GetString("DocumentWindow", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No timelines found. Please use Insert &gt; Action Setting to insert a timeline.
        '''</summary>
        Friend ReadOnly Property DontHaveCharts() As String
            Get
                Return ResourceManager.GetString("DontHaveCharts", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ERRROR.
        '''</summary>
        Friend ReadOnly Property ErrorMsg() As String
            Get
                Return ResourceManager.GetString("ErrorMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to from File.
        '''</summary>
        Friend ReadOnly Property FromFile() As String
            Get
                Return ResourceManager.GetString("FromFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Glow.
        '''</summary>
        Friend ReadOnly Property Glow() As String
            Get
                Return ResourceManager.GetString("Glow", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid timeline file. 
        '''</summary>
        Friend ReadOnly Property InvalidTLMPfile() As String
            Get
                Return ResourceManager.GetString("InvalidTLMPfile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File error: specified file is an invalid or older timeline file.
        '''</summary>
        Friend ReadOnly Property InvalidTLMPfileOlder() As String
            Get
                Return ResourceManager.GetString("InvalidTLMPfileOlder", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There is no active presentation.
        '''</summary>
        Friend ReadOnly Property NoActivePresentation() As String
            Get
                Return ResourceManager.GetString("NoActivePresentation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File not found.
        '''</summary>
        Friend ReadOnly Property NotFound() As String
            Get
                Return ResourceManager.GetString("NotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Initialization Complete.
        '''</summary>
        Friend ReadOnly Property OnStartupCompleteMSG() As String
            Get
                Return ResourceManager.GetString("OnStartupCompleteMSG", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Adjust the player width and height from the right hand side.
        '''</summary>
        Friend ReadOnly Property RightPageStep() As String
            Get
                Return ResourceManager.GetString("RightPageStep", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type Bitmap.
        '''</summary>
        Friend ReadOnly Property TLM_ICON() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TLM_ICON", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unable to open presentation.
        '''</summary>
        Friend ReadOnly Property UnableToOpenMSG() As String
            Get
                Return ResourceManager.GetString("UnableToOpenMSG", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
