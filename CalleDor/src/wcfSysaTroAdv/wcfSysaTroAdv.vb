' Defines the types a client uses to talk to a remote service: two data contracts and a proxy
' whose every operation method forwards to the matching operation on ClientBase.Channel.
' clsConfigModelo carries a configuration record made of SQL server and database names, many path
' strings, a server type and a default user number. LTCampoCombinacionParser carries one field
' description with its format, formula, SQL text, type code and visibility. Both records store
' values through setters that skip unchanged values and otherwise raise PropertyChanged with the
' property's name, and both keep unrecognised incoming members in ExtensionData so they survive a
' round trip. Each proxy operation comes as a blocking method and a Task-returning Async twin that
' share one channel.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.Serialization

Namespace wcfSysaTroAdv
    
    ''' <summary>
    ''' Configuration record returned by GetConfig. The Name and Namespace in DataContractAttribute
    ''' set the XML name and namespace of the type, so changing either changes the contract the
    ''' service must agree with. SerializableAttribute also lets formatter-based serializers copy it
    ''' field by field, which is why the backing fields carry attributes of their own.
    ''' DebuggerStepThrough makes the debugger step over its members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="clsConfigModelo", [Namespace]:="http://schemas.datacontract.org/2004/07/wcfSysaTroAdv"),  _
     System.SerializableAttribute()>  _
    Public Class clsConfigModelo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members of an incoming message that match no property here, so serializing the
        ''' object again sends them back unchanged. NonSerialized keeps it out of formatter-based
        ''' serialization; only the data contract serializer fills it, through ExtensionData.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField on each backing field lets formatter-based deserialization accept data
        ''' that lacks the field, leaving it at its default: Nothing for the strings and 0 for the
        ''' numeric and enum fields.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AppVersionField As String
        
        ''' <summary>
        ''' Stored exactly as received; no format check happens anywhere in this class.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BaseDatosSQLField As String
        
        ''' <summary>
        ''' Each Path field is a plain string with no validation or normalisation, so a trailing
        ''' separator or a relative path is kept exactly as given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathBDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathBDBaremosField As String
        
        ''' <summary>
        ''' Several paths come in pairs, a base field and an Internet field (BD, Escritos,
        ''' Evolutivo, Membretes, Minutas); the two members of a pair are independent strings and
        ''' neither is derived from the other here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathBDInternetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathBackupField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathBaremosField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathEscritosField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathEscritosInternetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathEvolutivoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathEvolutivoInternetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathListadosField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathMembretesField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathMembretesInternetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathMinutasField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathMinutasInternetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathPCNetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathTempField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathUpdatesField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathVideosField As String
        
        ''' <summary>
        ''' This class never combines it with BaseDatosSQLField; each is exposed on its own.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServidorSQLField As String
        
        ''' <summary>
        ''' Enum-typed, so its setter compares with Equals rather than by reference; when the member
        ''' is absent the field keeps the enum's underlying value 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TipoServidorField As clsConfigEnumTipoServidor
        
        ''' <summary>
        ''' A 64-bit number; 0 is what remains when the member is absent from the data.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UsuarioDefectoField As Long
        
        ''' <summary>
        ''' Implements IExtensibleDataObject: the data contract serializer stores unknown members
        ''' here when reading and writes them back when writing. The setter does no comparison and
        ''' raises no PropertyChanged, and Browsable(false) hides the property from property grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Without an explicit Name, DataMember uses the property name as the element name, and
        ''' with no Order the serializer writes members in ordinal alphabetical order; for example
        ''' PathBDInternet comes before PathBackup because uppercase D sorts before lowercase a.
        ''' Renaming a property therefore changes both its name and its position in the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AppVersion() As String
            Get
                Return Me.AppVersionField
            End Get
            Set
                ' Compares references, not text. Assigning Nothing over Nothing, or the same
                ' string instance again, raises nothing; but with the field holding "ab",
                ' assigning New String("ab".ToCharArray()) is a different instance, so it is
                ' stored and PropertyChanged is raised.
                If (Object.ReferenceEquals(Me.AppVersionField, value) <> true) Then
                    Me.AppVersionField = value
                    ' Raised after the field is stored, so a handler that reads AppVersion sees
                    ' the new value.
                    Me.RaisePropertyChanged("AppVersion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same store-then-notify pattern as AppVersion; the literal passed to RaisePropertyChanged
        ''' must stay in step with the property name, or bound listeners watching BaseDatosSQL will
        ''' not refresh.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BaseDatosSQL() As String
            Get
                Return Me.BaseDatosSQLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BaseDatosSQLField, value) <> true) Then
                    Me.BaseDatosSQLField = value
                    Me.RaisePropertyChanged("BaseDatosSQL")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' During deserialization the serializer calls these setters, so PropertyChanged fires then
        ''' too, but the new object has no handlers yet and RaiseEvent does nothing without
        ''' subscribers.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathBD() As String
            Get
                Return Me.PathBDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathBDField, value) <> true) Then
                    Me.PathBDField = value
                    Me.RaisePropertyChanged("PathBD")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathBDBaremos() As String
            Get
                Return Me.PathBDBaremosField
            End Get
            Set
                ' Because the check is by reference, going from Nothing to an empty string counts
                ' as a change and notifies listeners.
                If (Object.ReferenceEquals(Me.PathBDBaremosField, value) <> true) Then
                    Me.PathBDBaremosField = value
                    Me.RaisePropertyChanged("PathBDBaremos")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathBDInternet() As String
            Get
                Return Me.PathBDInternetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathBDInternetField, value) <> true) Then
                    Me.PathBDInternetField = value
                    Me.RaisePropertyChanged("PathBDInternet")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Returned exactly as stored; the getter never substitutes a default, so an absent member
        ''' reads as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathBackup() As String
            Get
                Return Me.PathBackupField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathBackupField, value) <> true) Then
                    Me.PathBackupField = value
                    Me.RaisePropertyChanged("PathBackup")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathBaremos() As String
            Get
                Return Me.PathBaremosField
            End Get
            Set
                ' PathBaremos and PathBDBaremos are distinct members; setting one never changes or
                ' notifies the other.
                If (Object.ReferenceEquals(Me.PathBaremosField, value) <> true) Then
                    Me.PathBaremosField = value
                    Me.RaisePropertyChanged("PathBaremos")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathEscritos() As String
            Get
                Return Me.PathEscritosField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathEscritosField, value) <> true) Then
                    Me.PathEscritosField = value
                    Me.RaisePropertyChanged("PathEscritos")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathEscritosInternet() As String
            Get
                Return Me.PathEscritosInternetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathEscritosInternetField, value) <> true) Then
                    Me.PathEscritosInternetField = value
                    Me.RaisePropertyChanged("PathEscritosInternet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathEvolutivo() As String
            Get
                Return Me.PathEvolutivoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathEvolutivoField, value) <> true) Then
                    Me.PathEvolutivoField = value
                    Me.RaisePropertyChanged("PathEvolutivo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathEvolutivoInternet() As String
            Get
                Return Me.PathEvolutivoInternetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathEvolutivoInternetField, value) <> true) Then
                    Me.PathEvolutivoInternetField = value
                    Me.RaisePropertyChanged("PathEvolutivoInternet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathListados() As String
            Get
                Return Me.PathListadosField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathListadosField, value) <> true) Then
                    Me.PathListadosField = value
                    Me.RaisePropertyChanged("PathListados")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathMembretes() As String
            Get
                Return Me.PathMembretesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathMembretesField, value) <> true) Then
                    Me.PathMembretesField = value
                    Me.RaisePropertyChanged("PathMembretes")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathMembretesInternet() As String
            Get
                Return Me.PathMembretesInternetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathMembretesInternetField, value) <> true) Then
                    Me.PathMembretesInternetField = value
                    Me.RaisePropertyChanged("PathMembretesInternet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathMinutas() As String
            Get
                Return Me.PathMinutasField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathMinutasField, value) <> true) Then
                    Me.PathMinutasField = value
                    Me.RaisePropertyChanged("PathMinutas")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathMinutasInternet() As String
            Get
                Return Me.PathMinutasInternetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathMinutasInternetField, value) <> true) Then
                    Me.PathMinutasInternetField = value
                    Me.RaisePropertyChanged("PathMinutasInternet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathPCNet() As String
            Get
                Return Me.PathPCNetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathPCNetField, value) <> true) Then
                    Me.PathPCNetField = value
                    Me.RaisePropertyChanged("PathPCNet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathTemp() As String
            Get
                Return Me.PathTempField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathTempField, value) <> true) Then
                    Me.PathTempField = value
                    Me.RaisePropertyChanged("PathTemp")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathUpdates() As String
            Get
                Return Me.PathUpdatesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathUpdatesField, value) <> true) Then
                    Me.PathUpdatesField = value
                    Me.RaisePropertyChanged("PathUpdates")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PathVideos() As String
            Get
                Return Me.PathVideosField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathVideosField, value) <> true) Then
                    Me.PathVideosField = value
                    Me.RaisePropertyChanged("PathVideos")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ServidorSQL() As String
            Get
                Return Me.ServidorSQLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ServidorSQLField, value) <> true) Then
                    Me.ServidorSQLField = value
                    Me.RaisePropertyChanged("ServidorSQL")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Reading before any assignment or deserialization returns the enum's underlying value 0,
        ''' since the field is never initialised here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TipoServidor() As clsConfigEnumTipoServidor
            Get
                Return Me.TipoServidorField
            End Get
            Set
                ' Equals on the enum compares underlying values, so assigning the value already
                ' held raises nothing.
                If (Me.TipoServidorField.Equals(value) <> true) Then
                    Me.TipoServidorField = value
                    Me.RaisePropertyChanged("TipoServidor")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UsuarioDefecto() As Long
            Get
                Return Me.UsuarioDefectoField
            End Get
            Set
                ' Value comparison: with the field at 5, assigning 5 does nothing, while assigning
                ' 6 stores 6 and raises PropertyChanged for UsuarioDefecto.
                If (Me.UsuarioDefectoField.Equals(value) <> true) Then
                    Me.UsuarioDefectoField = value
                    Me.RaisePropertyChanged("UsuarioDefecto")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers run synchronously on whichever thread calls the setter, before the setter
        ''' returns.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so a derived class can notify for its own properties. RaiseEvent in VB does
        ''' nothing when no handler is attached, so the setters need no null check. The name is
        ''' passed through unchanged, with no check that it names a real property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One field description; clsCombinacion_CargarCampos returns an array of them. It follows the
    ''' same rules as clsConfigModelo: ReferenceEquals for the strings, Equals for the Integer and
    ''' Boolean members, and unknown incoming members kept in ExtensionData.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="LTCampoCombinacionParser", [Namespace]:="http://schemas.datacontract.org/2004/07/wcfSysaTroAdv"),  _
     System.SerializableAttribute()>  _
    Public Class LTCampoCombinacionParser
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Filled only by the data contract serializer; an instance built with New starts with
        ''' Nothing here and sends no extra members.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Missing members deserialize to defaults: Nothing for the five strings, 0 for
        ''' TipoCampoField and False for VisibleField.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CampoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CampoOrigenField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FormatoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FormulaField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SQLField As String
        
        ''' <summary>
        ''' A plain Integer with no enum attached; this class accepts any value and gives none a
        ''' meaning.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TipoCampoField As Integer
        
        ''' <summary>
        ''' False when the member is absent, so data lacking it reads as Visible = False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VisibleField As Boolean
        
        ''' <summary>
        ''' The setter stores whatever it is given, including Nothing, which discards any unknown
        ''' members kept so far.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element names come from the property names and are written in ordinal order: Campo,
        ''' CampoOrigen, Formato, Formula, SQL, TipoCampo, Visible.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Campo() As String
            Get
                Return Me.CampoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CampoField, value) <> true) Then
                    Me.CampoField = value
                    Me.RaisePropertyChanged("Campo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CampoOrigen() As String
            Get
                Return Me.CampoOrigenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CampoOrigenField, value) <> true) Then
                    Me.CampoOrigenField = value
                    Me.RaisePropertyChanged("CampoOrigen")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Formato() As String
            Get
                Return Me.FormatoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FormatoField, value) <> true) Then
                    Me.FormatoField = value
                    Me.RaisePropertyChanged("Formato")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Formula() As String
            Get
                Return Me.FormulaField
            End Get
            Set
                ' Held as opaque text; nothing in this class evaluates the formula or runs the
                ' SQL.
                If (Object.ReferenceEquals(Me.FormulaField, value) <> true) Then
                    Me.FormulaField = value
                    Me.RaisePropertyChanged("Formula")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SQL() As String
            Get
                Return Me.SQLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SQLField, value) <> true) Then
                    Me.SQLField = value
                    Me.RaisePropertyChanged("SQL")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TipoCampo() As Integer
            Get
                Return Me.TipoCampoField
            End Get
            Set
                ' Integer.Equals compares values: assigning 3 over 3 is ignored, while 4 over 3 is
                ' stored and notified.
                If (Me.TipoCampoField.Equals(value) <> true) Then
                    Me.TipoCampoField = value
                    Me.RaisePropertyChanged("TipoCampo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Visible() As Boolean
            Get
                Return Me.VisibleField
            End Get
            Set
                ' Switching True to False raises PropertyChanged once; setting False again raises
                ' nothing.
                If (Me.VisibleField.Equals(value) <> true) Then
                    Me.VisibleField = value
                    Me.RaisePropertyChanged("Visible")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each record class declares its own event, so a handler on one record never hears changes
        ''' to the other.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' WCF proxy for IServidorSysaTro. Every call goes through Channel, which opens on first use.
    ''' After a communication failure the channel is Faulted and every later call throws. Abort this
    ''' instance and create a new one rather than retrying on it. Close or Abort when finished,
    ''' since ClientBase holds the connection. Edits here are lost if the service reference is
    ''' regenerated.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServidorSysaTroClient
        Inherits System.ServiceModel.ClientBase(Of CalleDor.wcfSysaTroAdv.IServidorSysaTro)
        Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro
        
        ''' <summary>
        ''' Reads the single client endpoint configured for IServidorSysaTro from the application
        ''' configuration; construction fails when there is no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configured endpoint whose name equals endpointConfigurationName; a name that
        ''' is not in the configuration makes construction fail.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviours from the named endpoint but replaces its address with
        ''' remoteAddress, which must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Like the string overload, but takes a prebuilt EndpointAddress, which can also carry
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file: binding and address come from code, so both must agree with
        ''' what the service exposes.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Each blocking method sends one request over Channel and waits for the reply, bounded by
        ''' the binding's send timeout; a fault reply or a timeout reaches the caller as an
        ''' exception instead of a return value.
        ''' </summary>
        Public Function Prueba() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.Prueba
            Return MyBase.Channel.Prueba
        End Function
        
        ''' <summary>
        ''' Each Async twin returns the channel's Task at once without awaiting it; the caller must
        ''' await or observe the task to get the value or the exception.
        ''' </summary>
        Public Function PruebaAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.PruebaAsync
            Return MyBase.Channel.PruebaAsync
        End Function
        
        ''' <summary>
        ''' p_Login and p_TipoClave are forwarded as given; neither value is checked here before
        ''' sending.
        ''' </summary>
        Public Sub Inicializa(ByVal p_Login As Integer, ByVal p_TipoClave As String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.Inicializa
            MyBase.Channel.Inicializa(p_Login, p_TipoClave)
        End Sub
        
        ''' <summary>
        ''' Returns a Task with no value; awaiting it is the only way to learn whether the call
        ''' finished or failed.
        ''' </summary>
        Public Function InicializaAsync(ByVal p_Login As Integer, ByVal p_TipoClave As String) As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.InicializaAsync
            Return MyBase.Channel.InicializaAsync(p_Login, p_TipoClave)
        End Function
        
        Public Sub InicializaLogin() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.InicializaLogin
            MyBase.Channel.InicializaLogin
        End Sub
        
        Public Function InicializaLoginAsync() As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.InicializaLoginAsync
            Return MyBase.Channel.InicializaLoginAsync
        End Function
        
        ''' <summary>
        ''' Builds a new clsConfigModelo from each reply; the proxy caches nothing, so a second call
        ''' fetches again and returns a different instance with no PropertyChanged handlers.
        ''' </summary>
        Public Function GetConfig() As CalleDor.wcfSysaTroAdv.clsConfigModelo Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.GetConfig
            Return MyBase.Channel.GetConfig
        End Function
        
        ''' <summary>
        ''' The task's result is the record deserialized when the reply arrives; reading Result
        ''' before then blocks the calling thread.
        ''' </summary>
        Public Function GetConfigAsync() As System.Threading.Tasks.Task(Of CalleDor.wcfSysaTroAdv.clsConfigModelo) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.GetConfigAsync
            Return MyBase.Channel.GetConfigAsync
        End Function
        
        ''' <summary>
        ''' Reports the service's answer only when a reply arrives; if the service cannot be reached
        ''' the call throws rather than returning False.
        ''' </summary>
        Public Function IsAlive() As Boolean Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.IsAlive
            Return MyBase.Channel.IsAlive
        End Function
        
        Public Function IsAliveAsync() As System.Threading.Tasks.Task(Of Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.IsAliveAsync
            Return MyBase.Channel.IsAliveAsync
        End Function
        
        ''' <summary>
        ''' Sends only the window type. This class keeps no result between calls, so
        ''' FrmGestionaDoc_Aceptar, FrmGestionaDoc_Documento and FrmGestionaDoc_GetDocumento each
        ''' fetch their value anew over the channel.
        ''' </summary>
        Public Sub FrmGestionaDoc_MostrarDialogo(ByVal eTipoVentana As CalleDor.wcfSysaTroAdv.FrmGestionaDocenumTipoVentanaFicheros) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_MostrarDialogo
            MyBase.Channel.FrmGestionaDoc_MostrarDialogo(eTipoVentana)
        End Sub
        
        Public Function FrmGestionaDoc_MostrarDialogoAsync(ByVal eTipoVentana As CalleDor.wcfSysaTroAdv.FrmGestionaDocenumTipoVentanaFicheros) As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_MostrarDialogoAsync
            Return MyBase.Channel.FrmGestionaDoc_MostrarDialogoAsync(eTipoVentana)
        End Function
        
        ''' <summary>
        ''' This proxy enforces no order relative to FrmGestionaDoc_MostrarDialogo and forwards
        ''' calls in whatever order they are made.
        ''' </summary>
        Public Function FrmGestionaDoc_Aceptar() As Boolean Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_Aceptar
            Return MyBase.Channel.FrmGestionaDoc_Aceptar
        End Function
        
        Public Function FrmGestionaDoc_AceptarAsync() As System.Threading.Tasks.Task(Of Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_AceptarAsync
            Return MyBase.Channel.FrmGestionaDoc_AceptarAsync
        End Function
        
        ''' <summary>
        ''' Documento and GetDocumento are separate operations with identical signatures; the proxy
        ''' sends each as its own request and does not relate their results.
        ''' </summary>
        Public Function FrmGestionaDoc_Documento() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_Documento
            Return MyBase.Channel.FrmGestionaDoc_Documento
        End Function
        
        Public Function FrmGestionaDoc_DocumentoAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_DocumentoAsync
            Return MyBase.Channel.FrmGestionaDoc_DocumentoAsync
        End Function
        
        Public Function FrmGestionaDoc_GetDocumento() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_GetDocumento
            Return MyBase.Channel.FrmGestionaDoc_GetDocumento
        End Function
        
        Public Function FrmGestionaDoc_GetDocumentoAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmGestionaDoc_GetDocumentoAsync
            Return MyBase.Channel.FrmGestionaDoc_GetDocumentoAsync
        End Function
        
        ''' <summary>
        ''' Starts the FrmEscritos group of calls; as with the FrmGestionaDoc group, this class
        ''' shares no state between them, and each getter below is a separate round trip.
        ''' </summary>
        Public Sub FrmEscritos_MostrarDialogo() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_MostrarDialogo
            MyBase.Channel.FrmEscritos_MostrarDialogo
        End Sub
        
        Public Function FrmEscritos_MostrarDialogoAsync() As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_MostrarDialogoAsync
            Return MyBase.Channel.FrmEscritos_MostrarDialogoAsync
        End Function
        
        Public Function FrmEscritos_Documento() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_Documento
            Return MyBase.Channel.FrmEscritos_Documento
        End Function
        
        Public Function FrmEscritos_DocumentoAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_DocumentoAsync
            Return MyBase.Channel.FrmEscritos_DocumentoAsync
        End Function
        
        Public Function FrmEscritos_GetDocumento() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_GetDocumento
            Return MyBase.Channel.FrmEscritos_GetDocumento
        End Function
        
        Public Function FrmEscritos_GetDocumentoAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_GetDocumentoAsync
            Return MyBase.Channel.FrmEscritos_GetDocumentoAsync
        End Function
        
        Public Function FrmEscritos_Aceptar() As Boolean Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_Aceptar
            Return MyBase.Channel.FrmEscritos_Aceptar
        End Function
        
        Public Function FrmEscritos_AceptarAsync() As System.Threading.Tasks.Task(Of Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_AceptarAsync
            Return MyBase.Channel.FrmEscritos_AceptarAsync
        End Function
        
        ''' <summary>
        ''' A fresh round trip every time; polling it in a loop sends one request per iteration.
        ''' </summary>
        Public Function FrmEscritos_Visible() As Boolean Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_Visible
            Return MyBase.Channel.FrmEscritos_Visible
        End Function
        
        Public Function FrmEscritos_VisibleAsync() As System.Threading.Tasks.Task(Of Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_VisibleAsync
            Return MyBase.Channel.FrmEscritos_VisibleAsync
        End Function
        
        ''' <summary>
        ''' An ordinary service operation despite its name; it is unrelated to Object.Finalize and
        ''' runs only when called.
        ''' </summary>
        Public Sub FrmEscritos_Finalize() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_Finalize
            MyBase.Channel.FrmEscritos_Finalize
        End Sub
        
        Public Function FrmEscritos_FinalizeAsync() As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_FinalizeAsync
            Return MyBase.Channel.FrmEscritos_FinalizeAsync
        End Function
        
        ''' <summary>
        ''' The Integer from the reply is passed through without interpretation.
        ''' </summary>
        Public Function FrmEscritos_TipoPrototipo() As Integer Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_TipoPrototipo
            Return MyBase.Channel.FrmEscritos_TipoPrototipo
        End Function
        
        Public Function FrmEscritos_TipoPrototipoAsync() As System.Threading.Tasks.Task(Of Integer) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmEscritos_TipoPrototipoAsync
            Return MyBase.Channel.FrmEscritos_TipoPrototipoAsync
        End Function
        
        ''' <summary>
        ''' Returns the 64-bit number from the reply; this class gives no value special treatment.
        ''' </summary>
        Public Function FrmLocalizaExp_LocalizarExpediente() As Long Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmLocalizaExp_LocalizarExpediente
            Return MyBase.Channel.FrmLocalizaExp_LocalizarExpediente
        End Function
        
        Public Function FrmLocalizaExp_LocalizarExpedienteAsync() As System.Threading.Tasks.Task(Of Long) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmLocalizaExp_LocalizarExpedienteAsync
            Return MyBase.Channel.FrmLocalizaExp_LocalizarExpedienteAsync
        End Function
        
        ''' <summary>
        ''' Returns the string as the service sends it; it is neither parsed nor checked here.
        ''' </summary>
        Public Function SvrSysaTroNET_GetConnectionString() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.SvrSysaTroNET_GetConnectionString
            Return MyBase.Channel.SvrSysaTroNET_GetConnectionString
        End Function
        
        Public Function SvrSysaTroNET_GetConnectionStringAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.SvrSysaTroNET_GetConnectionStringAsync
            Return MyBase.Channel.SvrSysaTroNET_GetConnectionStringAsync
        End Function
        
        ''' <summary>
        ''' Returns an array of TorlaRia.LTListItem, a type from another namespace that the
        ''' serializer must also know; the array reference can be Nothing if the reply carries none,
        ''' so check before indexing.
        ''' </summary>
        Public Function clsCombinacion_CargarCtosCampos() As TorlaRia.LTListItem() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsCombinacion_CargarCtosCampos
            Return MyBase.Channel.clsCombinacion_CargarCtosCampos
        End Function
        
        Public Function clsCombinacion_CargarCtosCamposAsync() As System.Threading.Tasks.Task(Of TorlaRia.LTListItem()) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsCombinacion_CargarCtosCamposAsync
            Return MyBase.Channel.clsCombinacion_CargarCtosCamposAsync
        End Function
        
        ''' <summary>
        ''' PadreSelecionado is sent as a 64-bit number; each element of the returned array is a
        ''' fresh LTCampoCombinacionParser with no PropertyChanged handlers attached.
        ''' </summary>
        Public Function clsCombinacion_CargarCampos(ByVal PadreSelecionado As Long) As CalleDor.wcfSysaTroAdv.LTCampoCombinacionParser() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsCombinacion_CargarCampos
            Return MyBase.Channel.clsCombinacion_CargarCampos(PadreSelecionado)
        End Function
        
        Public Function clsCombinacion_CargarCamposAsync(ByVal PadreSelecionado As Long) As System.Threading.Tasks.Task(Of CalleDor.wcfSysaTroAdv.LTCampoCombinacionParser()) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsCombinacion_CargarCamposAsync
            Return MyBase.Channel.clsCombinacion_CargarCamposAsync(PadreSelecionado)
        End Function
        
        ''' <summary>
        ''' The three arguments are sent in this order and nothing is returned; the call completes
        ''' when the reply arrives, however the service uses the flags.
        ''' </summary>
        Public Sub FrmDatosExpediente_MostrarFormulario(ByVal idExpediente As Long, ByVal blnModal As Boolean, ByVal blnTopMost As Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmDatosExpediente_MostrarFormulario
            MyBase.Channel.FrmDatosExpediente_MostrarFormulario(idExpediente, blnModal, blnTopMost)
        End Sub
        
        Public Function FrmDatosExpediente_MostrarFormularioAsync(ByVal idExpediente As Long, ByVal blnModal As Boolean, ByVal blnTopMost As Boolean) As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.FrmDatosExpediente_MostrarFormularioAsync
            Return MyBase.Channel.FrmDatosExpediente_MostrarFormularioAsync(idExpediente, blnModal, blnTopMost)
        End Function
        
        ''' <summary>
        ''' Sends documento as text and returns text; both travel inside one message, so content
        ''' larger than the binding's message size quota fails with an exception.
        ''' </summary>
        Public Function CargarFichero(ByVal documento As String) As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.CargarFichero
            Return MyBase.Channel.CargarFichero(documento)
        End Function
        
        Public Function CargarFicheroAsync(ByVal documento As String) As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.CargarFicheroAsync
            Return MyBase.Channel.CargarFicheroAsync(documento)
        End Function
        
        ''' <summary>
        ''' Paired with clsLTEmail_DesconectarServidor by name only; this proxy does not track
        ''' whether a connect call was made, so it neither requires nor enforces the pairing.
        ''' </summary>
        Public Sub clsLTEmail_ConectarConServidor() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_ConectarConServidor
            MyBase.Channel.clsLTEmail_ConectarConServidor
        End Sub
        
        Public Function clsLTEmail_ConectarConServidorAsync() As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_ConectarConServidorAsync
            Return MyBase.Channel.clsLTEmail_ConectarConServidorAsync
        End Function
        
        Public Sub clsLTEmail_DesconectarServidor() Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_DesconectarServidor
            MyBase.Channel.clsLTEmail_DesconectarServidor
        End Sub
        
        Public Function clsLTEmail_DesconectarServidorAsync() As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_DesconectarServidorAsync
            Return MyBase.Channel.clsLTEmail_DesconectarServidorAsync
        End Function
        
        ''' <summary>
        ''' All eight arguments go in one request. datFecha is written as an xs:dateTime, so its
        ''' Kind decides whether a zone offset travels with it; arrAdjuntos is sent whole, and
        ''' Nothing or an empty array passes with no check here.
        ''' </summary>
        Public Function clsLTEmail_OutLookInsertaInBox(ByVal datFecha As Date, ByVal strEmailRTE As String, ByVal strCCDst As String, ByVal strAsunto As String, ByVal strCuerpo As String, ByVal arrAdjuntos() As String, ByVal strEmailTo As String, ByVal lngIdExpediente As Long) As Boolean Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_OutLookInsertaInBox
            Return MyBase.Channel.clsLTEmail_OutLookInsertaInBox(datFecha, strEmailRTE, strCCDst, strAsunto, strCuerpo, arrAdjuntos, strEmailTo, lngIdExpediente)
        End Function
        
        Public Function clsLTEmail_OutLookInsertaInBoxAsync(ByVal datFecha As Date, ByVal strEmailRTE As String, ByVal strCCDst As String, ByVal strAsunto As String, ByVal strCuerpo As String, ByVal arrAdjuntos() As String, ByVal strEmailTo As String, ByVal lngIdExpediente As Long) As System.Threading.Tasks.Task(Of Boolean) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_OutLookInsertaInBoxAsync
            Return MyBase.Channel.clsLTEmail_OutLookInsertaInBoxAsync(datFecha, strEmailRTE, strCCDst, strAsunto, strCuerpo, arrAdjuntos, strEmailTo, lngIdExpediente)
        End Function
        
        ''' <summary>
        ''' Same date caveat as clsLTEmail_OutLookInsertaInBox: the Kind of fecha affects what the
        ''' service receives.
        ''' </summary>
        Public Sub clsLTEmail_SetFechaInbox(ByVal fecha As Date) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_SetFechaInbox
            MyBase.Channel.clsLTEmail_SetFechaInbox(fecha)
        End Sub
        
        Public Function clsLTEmail_SetFechaInboxAsync(ByVal fecha As Date) As System.Threading.Tasks.Task Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsLTEmail_SetFechaInboxAsync
            Return MyBase.Channel.clsLTEmail_SetFechaInboxAsync(fecha)
        End Function
        
        ''' <summary>
        ''' Any number is sent as given; a value the service does not know yields whatever reply or
        ''' fault it sends, with no handling here.
        ''' </summary>
        Public Function clsExpedientes_GetMiRef(ByVal lngIdExpediente As Long) As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsExpedientes_GetMiRef
            Return MyBase.Channel.clsExpedientes_GetMiRef(lngIdExpediente)
        End Function
        
        Public Function clsExpedientes_GetMiRefAsync(ByVal lngIdExpediente As Long) As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsExpedientes_GetMiRefAsync
            Return MyBase.Channel.clsExpedientes_GetMiRefAsync(lngIdExpediente)
        End Function
        
        ''' <summary>
        ''' Forwards lngIdEvolutivo and returns the reply text unchanged; no path check or
        ''' normalisation happens on this side.
        ''' </summary>
        Public Function clsEvolutivo_GetDir(ByVal lngIdEvolutivo As Long) As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsEvolutivo_GetDir
            Return MyBase.Channel.clsEvolutivo_GetDir(lngIdEvolutivo)
        End Function
        
        Public Function clsEvolutivo_GetDirAsync(ByVal lngIdEvolutivo As Long) As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsEvolutivo_GetDirAsync
            Return MyBase.Channel.clsEvolutivo_GetDirAsync(lngIdEvolutivo)
        End Function
        
        ''' <summary>
        ''' Returns the service's text reply; the blocking form waits on the calling thread for the
        ''' whole operation, bounded by the binding's send timeout.
        ''' </summary>
        Public Function clsBackup_BackupBD() As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsBackup_BackupBD
            Return MyBase.Channel.clsBackup_BackupBD
        End Function
        
        Public Function clsBackup_BackupBDAsync() As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsBackup_BackupBDAsync
            Return MyBase.Channel.clsBackup_BackupBDAsync
        End Function
        
        ''' <summary>
        ''' Servidor, RutaBackup and ForzarRestauracion are forwarded by position in that order;
        ''' swapping the two strings still compiles, since both are String.
        ''' </summary>
        Public Function clsBackup_Restaurar(ByVal Servidor As String, ByVal RutaBackup As String, ByVal ForzarRestauracion As Boolean) As String Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsBackup_Restaurar
            Return MyBase.Channel.clsBackup_Restaurar(Servidor, RutaBackup, ForzarRestauracion)
        End Function
        
        ''' <summary>
        ''' Takes the same three arguments as clsBackup_Restaurar; the returned task completes with
        ''' the service's text reply or faults with the error.
        ''' </summary>
        Public Function clsBackup_RestaurarAsync(ByVal Servidor As String, ByVal RutaBackup As String, ByVal ForzarRestauracion As Boolean) As System.Threading.Tasks.Task(Of String) Implements CalleDor.wcfSysaTroAdv.IServidorSysaTro.clsBackup_RestaurarAsync
            Return MyBase.Channel.clsBackup_RestaurarAsync(Servidor, RutaBackup, ForzarRestauracion)
        End Function
    End Class
End Namespace
