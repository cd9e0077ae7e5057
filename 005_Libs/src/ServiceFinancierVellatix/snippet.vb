' Defines the data shapes exchanged with a remote financing service and the client proxy that
' calls it. A caller builds an AuthentificationInformation, passes it with a date range to
' FinancementClient.GetEncaissements, and gets back a list of Transaction objects, each carrying
' its own list of PoliceDetail lines. The three data classes share one pattern: private backing
' fields, setters that store a value and raise PropertyChanged only when it differs from the
' current one, and an ExtensionData slot for members the service sends that these classes do not
' declare. Instances keep no shared state; everything lives in per-object fields.
Imports System.Runtime.Serialization
Namespace ServiceFinancierVellatix
''' <summary>
''' DebuggerStepThrough makes the debugger step over these accessors rather than into them. The two
''' strings travel inside the request for each GetEncaissements call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="AuthentificationInformation", [Namespace]:="http://schemas.datacontract.org/2004/07/FinancementService"),  _
 System.SerializableAttribute()>  _
Public Class AuthentificationInformation
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Holds members received during deserialization that the class does not declare, so they are
    ''' written back out if the object is sent again. NonSerialized excludes it from formatter
    ''' serialization, so only the data contract serializer carries these extra members.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets a formatter stream that lacks this field deserialize without error,
    ''' leaving the field as Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PasswordField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private UserNameField As String
    
    ''' <summary>
    ''' The data contract serializer reads and writes this through IExtensibleDataObject.
    ''' Browsable(false) hides it from property grids.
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
    ''' With no Name given, the wire member takes the property's name. IsRequired defaults to False,
    ''' so a message without it leaves Password as Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Password() As String
        Get
            Return Me.PasswordField
        End Get
        Set
            ' ReferenceEquals compares instances, not text. Assigning a different String object
            ' with the same characters still stores it and raises PropertyChanged, while
            ' reassigning the same instance, or Nothing over Nothing, does neither.
            If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                Me.PasswordField = value
                Me.RaisePropertyChanged("Password")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property UserName() As String
        Get
            Return Me.UserNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.UserNameField, value) <> true) Then
                Me.UserNameField = value
                Me.RaisePropertyChanged("UserName")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' RaiseEvent with no subscribers does nothing, so setters called during deserialization,
    ''' before any handler is attached, just store the value.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Protected so a derived class can raise the notification for its own properties. The name
    ''' passed must match the property name exactly for binding consumers to refresh that property.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' One element of the list GetEncaissements returns. Besides its scalar members it nests a list of
''' PoliceDetail objects, which the data contract serializer reads and writes in the same message.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="Transaction", [Namespace]:="http://schemas.datacontract.org/2004/07/FinancementService"),  _
 System.SerializableAttribute()>  _
Public Class Transaction
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' A Date defaults to Date.MinValue, which is what DateOperation holds when the reply omits it.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DateOperationField As Date
    
    ''' <summary>
    ''' Defaults to 0 when the member is absent from the reply, the same value a real zero total
    ''' would give.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private MontantTotalTransactionField As Decimal
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NoVellatixField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NoReferenceField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NomClientField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PKTransactionField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PoliceDetailsField As System.Collections.Generic.List(Of PoliceDetail)
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PrenomClientField As String
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property DateOperation() As Date
        Get
            Return Me.DateOperationField
        End Get
        Set
            ' Date.Equals compares only ticks and ignores Kind. Assigning the same instant marked
            ' Utc over a Local value therefore raises nothing and keeps the old Kind.
            If (Me.DateOperationField.Equals(value) <> true) Then
                Me.DateOperationField = value
                Me.RaisePropertyChanged("DateOperation")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property MontantTotalTransaction() As Decimal
        Get
            Return Me.MontantTotalTransactionField
        End Get
        Set
            ' Decimal.Equals compares values, not scale. With 10.5 stored, assigning 10.50 counts
            ' as equal, so no event fires and the stored value keeps its one-digit scale.
            If (Me.MontantTotalTransactionField.Equals(value) <> true) Then
                Me.MontantTotalTransactionField = value
                Me.RaisePropertyChanged("MontantTotalTransaction")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NoVellatix() As String
        Get
            Return Me.NoVellatixField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NoVellatixField, value) <> true) Then
                Me.NoVellatixField = value
                Me.RaisePropertyChanged("NoVellatix")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NoReference() As String
        Get
            Return Me.NoReferenceField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NoReferenceField, value) <> true) Then
                Me.NoReferenceField = value
                Me.RaisePropertyChanged("NoReference")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NomClient() As String
        Get
            Return Me.NomClientField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NomClientField, value) <> true) Then
                Me.NomClientField = value
                Me.RaisePropertyChanged("NomClient")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PKTransaction() As Integer
        Get
            Return Me.PKTransactionField
        End Get
        Set
            ' 0 is both the Integer default and what a reply without this member leaves here, so a
            ' 0 key cannot be told apart from a missing one.
            If (Me.PKTransactionField.Equals(value) <> true) Then
                Me.PKTransactionField = value
                Me.RaisePropertyChanged("PKTransaction")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PoliceDetails() As System.Collections.Generic.List(Of PoliceDetail)
        Get
            Return Me.PoliceDetailsField
        End Get
        Set
            ' Only replacing the list is noticed. Adding, removing or editing PoliceDetail items
            ' in the current list leaves this field unchanged and raises no PropertyChanged.
            If (Object.ReferenceEquals(Me.PoliceDetailsField, value) <> true) Then
                Me.PoliceDetailsField = value
                Me.RaisePropertyChanged("PoliceDetails")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PrenomClient() As String
        Get
            Return Me.PrenomClientField
        End Get
        Set
            If (Object.ReferenceEquals(Me.PrenomClientField, value) <> true) Then
                Me.PrenomClientField = value
                Me.RaisePropertyChanged("PrenomClient")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' One line nested in a Transaction's PoliceDetails list. Its three numeric members are Doubles and
''' so carry binary rounding (0.1 + 0.2 gives 0.30000000000000004), unlike Transaction's Decimal
''' total.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="PoliceDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/FinancementService"),  _
 System.SerializableAttribute()>  _
Public Class PoliceDetail
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private FraisField As Double
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PoliceIDField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PrimeField As Double
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TaxeField As Double
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TypePoliceField As String
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Frais() As Double
        Get
            Return Me.FraisField
        End Get
        Set
            ' Double.Equals, unlike =, treats NaN as equal to NaN, so assigning NaN twice raises
            ' PropertyChanged only once. It also treats 0.0 and -0.0 as equal, so switching
            ' between them stores nothing.
            If (Me.FraisField.Equals(value) <> true) Then
                Me.FraisField = value
                Me.RaisePropertyChanged("Frais")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PoliceID() As String
        Get
            Return Me.PoliceIDField
        End Get
        Set
            If (Object.ReferenceEquals(Me.PoliceIDField, value) <> true) Then
                Me.PoliceIDField = value
                Me.RaisePropertyChanged("PoliceID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Prime() As Double
        Get
            Return Me.PrimeField
        End Get
        Set
            If (Me.PrimeField.Equals(value) <> true) Then
                Me.PrimeField = value
                Me.RaisePropertyChanged("Prime")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Taxe() As Double
        Get
            Return Me.TaxeField
        End Get
        Set
            If (Me.TaxeField.Equals(value) <> true) Then
                Me.TaxeField = value
                Me.RaisePropertyChanged("Taxe")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property TypePolice() As String
        Get
            Return Me.TypePoliceField
        End Get
        Set
            If (Object.ReferenceEquals(Me.TypePoliceField, value) <> true) Then
                Me.TypePoliceField = value
                Me.RaisePropertyChanged("TypePolice")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' ClientBase builds the channel from whichever constructor is used, and each IFinancement call is
''' forwarded to that channel. The caller owns the instance and closes it, or aborts it after a
''' fault, to release the connection.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class FinancementClient
    Inherits System.ServiceModel.ClientBase(Of Libs.ServiceFinancierVellatix.IFinancement)
    Implements Libs.ServiceFinancierVellatix.IFinancement
    
    ''' <summary>
    ''' The endpoint configuration is absent: a basic HTTP binding to the VellatixService setting's address.
    ''' </summary>
    Public Sub New()
        ' EndpointAddress throws if the setting value is Nothing or not an absolute URI, so a bad
        ' setting fails here, before any call. The binding keeps BasicHttpBinding defaults,
        ' including no security and a 65,536-byte limit on a received reply.
        MyBase.New(New System.ServiceModel.BasicHttpBinding, New System.ServiceModel.EndpointAddress(mEvroren.g_Settings("VellatixService")))
    End Sub
    
    ''' <summary>
    ''' Reads binding and address from the client endpoint of that name in the application
    ''' configuration. The next two overloads keep that binding but replace the configured address.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Uses the given binding and address without reading configuration.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Forwards the call unchanged. Channel opens on first use, and a communication error or
    ''' service fault reaches the caller as an exception. The dates pass through as given, since
    ''' nothing here compares them. [to] is bracketed only because To is a Visual Basic keyword.
    ''' </summary>
    Public Function GetEncaissements(ByVal authentificationInformation As Libs.ServiceFinancierVellatix.AuthentificationInformation, ByVal from As Date, ByVal [to] As Date) As System.Collections.Generic.List(Of Libs.ServiceFinancierVellatix.Transaction) Implements Libs.ServiceFinancierVellatix.IFinancement.GetEncaissements
        Return MyBase.Channel.GetEncaissements(authentificationInformation, from, [to])
    End Function
End Class
End Namespace
