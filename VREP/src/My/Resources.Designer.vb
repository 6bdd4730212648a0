Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("VREP.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        Friend ReadOnly Property Hlavicka() As String
            Get
                Return ResourceManager.GetString("Hlavicka", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property HlavickaISDS() As String
            Get
                Return ResourceManager.GetString("HlavickaISDS", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolStart() As String
            Get
                Return ResourceManager.GetString("ToolStart", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolEmpty() As String
            Get
                Return ResourceManager.GetString("ToolEmpty", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolSearch() As String
            Get
                Return ResourceManager.GetString("ToolSearch", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolPortal() As String
            Get
                Return ResourceManager.GetString("ToolPortal", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolPortalBaloon() As String
            Get
                Return ResourceManager.GetString("ToolPortalBaloon", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property ToolKontrola() As String
            Get
                Return ResourceManager.GetString("ToolKontrola", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property StatusOdesilam() As String
            Get
                Return ResourceManager.GetString("StatusOdesilam", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property StatusProslo() As String
            Get
                Return ResourceManager.GetString("StatusProslo", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property StatusWait() As String
            Get
                Return ResourceManager.GetString("StatusWait", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniOK() As String
            Get
                Return ResourceManager.GetString("PodaniOK", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniOdeslano() As String
            Get
                Return ResourceManager.GetString("PodaniOdeslano", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniErr() As String
            Get
                Return ResourceManager.GetString("PodaniErr", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniPortalErr() As String
            Get
                Return ResourceManager.GetString("PodaniPortalErr", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniKomunikaceErr() As String
            Get
                Return ResourceManager.GetString("PodaniKomunikaceErr", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PodaniNoData() As String
            Get
                Return ResourceManager.GetString("PodaniNoData", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PrehledNoData() As String
            Get
                Return ResourceManager.GetString("PrehledNoData", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property URLSifra() As String
            Get
                Return ResourceManager.GetString("URLSifra", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property VREP1_submission() As String
            Get
                Return ResourceManager.GetString("VREP1_submission", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property VREP2_submission() As String
            Get
                Return ResourceManager.GetString("VREP2_submission", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_Message() As String
            Get
                Return ResourceManager.GetString("CSSZ_Message", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property Submission_request() As String
            Get
                Return ResourceManager.GetString("Submission_request", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property Submission_poll() As String
            Get
                Return ResourceManager.GetString("Submission_poll", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property Delete_request() As String
            Get
                Return ResourceManager.GetString("Delete_request", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property PORTALPRIHLASENI() As String
            Get
                Return ResourceManager.GetString("PORTALPRIHLASENI", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_RELDP() As String
            Get
                Return ResourceManager.GetString("CSSZ_RELDP", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_NEM_PRI() As String
            Get
                Return ResourceManager.GetString("CSSZ_NEM_PRI", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_ONZ() As String
            Get
                Return ResourceManager.GetString("CSSZ_ONZ", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_PVPOJ() As String
            Get
                Return ResourceManager.GetString("CSSZ_PVPOJ", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property CSSZ_HPN() As String
            Get
                Return ResourceManager.GetString("CSSZ_HPN", resourceCulture)
            End Get
        End Property

        
        Friend ReadOnly Property pngOk() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pngOk", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        
        Friend ReadOnly Property pngError() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pngError", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        
        Friend ReadOnly Property pngUnknow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pngUnknow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        
        Friend ReadOnly Property VREPLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VREPLogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
