Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RfTool.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '  le ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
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
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property AntennaAlfa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AntennaAlfa", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property Flag() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Flag", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property Flag1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Flag1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property LedGreen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedGreen", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property LedOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedOff", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property LedOrange() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedOrange", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property LedRed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LedRed", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Cerca una risorsa localizzata di tipo System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property logo_dallaza_lanvidex() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logo_dallaza_lanvidex", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
