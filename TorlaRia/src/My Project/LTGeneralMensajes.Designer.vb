Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the LTGeneralMensajes strings.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module LTGeneralMensajes

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TorlaRia.LTGeneralMensajes", GetType(LTGeneralMensajes).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property resLTCombinacion_RegistroNoEncontrado() As String
            Get
                Return ResourceManager.GetString("resLTCombinacion_RegistroNoEncontrado", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resLTCombinacion_ErrorMetodo() As String
            Get
                Return ResourceManager.GetString("resLTCombinacion_ErrorMetodo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resLTCombinacion_ErrorConnectionString() As String
            Get
                Return ResourceManager.GetString("resLTCombinacion_ErrorConnectionString", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resLTCombinacion_SinMembrete() As String
            Get
                Return ResourceManager.GetString("resLTCombinacion_SinMembrete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resLTDataset_ErrorConexion() As String
            Get
                Return ResourceManager.GetString("resLTDataset_ErrorConexion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resClsEncrypt_Incorrecto() As String
            Get
                Return ResourceManager.GetString("resClsEncrypt_Incorrecto", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property resClsBackup_ExisteBD() As String
            Get
                Return ResourceManager.GetString("resClsBackup_ExisteBD", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
