Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the images in Resources.resx (as Visual Studio generates it).
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LanbeDor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property imgcalendario() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("imgcalendario", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FlechaPagAnt() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FlechaPagAnt", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FlechaPagSig() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FlechaPagSig", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MouseEnterFlchaAbajo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MouseEnterFlchaAbajo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MouseEnterFlchaArriba() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MouseEnterFlchaArriba", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MouseOverFlechaAbajo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MouseOverFlechaAbajo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MouseOverFlechaArriba() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MouseOverFlechaArriba", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
