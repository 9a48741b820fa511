' Declares the client-side data contracts and WCF proxy for the web shop service. WebShopOrder and
' OrderRow are serializable contracts. Their setters raise PropertyChanged only when the stored
' value changes, and they keep any XML members they do not declare in ExtensionData. BullCategory
' and BullItem are plain auto-property contracts, and the three collection classes are lists
' serialized under their own collection contract names. IServiceWEBShop ties each operation to its
' SOAP action URIs, and ServiceWEBShopClient forwards each call to the channel that ClientBase
' supplies.
Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace ServiceWEBShop
''' <summary>
''' The contract Name and Namespace must match the service's schema for the serializer to map this
''' type, so renaming the class does not change the wire format, but editing these values does.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="WebShopOrder", [Namespace]:="http://service.webshop.example"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.SerializableAttribute()>  _
Friend Class WebShopOrder
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' ExtensionData is left out of binary serialization. It only holds unknown elements from
    ''' DataContractSerializer reads, so they can be written back on the next send.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets binary deserialization accept streams that lack this field, leaving it at
    ''' its default.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CommentField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private EmailField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private FarmNameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private OrderRowsField As OrderRowCollection
    
    ''' <summary>
    ''' As an Integer, seNummer defaults to 0 when the service omits it.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private seNummerField As Integer
    
    ''' <summary>
    ''' The serializer fills this with members it received that the contract does not declare.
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
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Comment() As String
        Get
            Return Me.CommentField
        End Get
        Set
            ' Strings are compared by reference, not by content. Assigning an equal string held in
            ' a different instance still raises PropertyChanged, while assigning the same
            ' instance, or Nothing over Nothing, does not.
            If (Object.ReferenceEquals(Me.CommentField, value) <> true) Then
                Me.CommentField = value
                Me.RaisePropertyChanged("Comment")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Email() As String
        Get
            Return Me.EmailField
        End Get
        Set
            If (Object.ReferenceEquals(Me.EmailField, value) <> true) Then
                Me.EmailField = value
                Me.RaisePropertyChanged("Email")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property FarmName() As String
        Get
            Return Me.FarmNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.FarmNameField, value) <> true) Then
                Me.FarmNameField = value
                Me.RaisePropertyChanged("FarmName")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Name() As String
        Get
            Return Me.NameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                Me.NameField = value
                Me.RaisePropertyChanged("Name")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property OrderRows() As OrderRowCollection
        Get
            Return Me.OrderRowsField
        End Get
        Set
            ' Only replacing the whole collection raises PropertyChanged. Adding rows to the
            ' existing list raises nothing, because List(Of T) has no change notification.
            If (Object.ReferenceEquals(Me.OrderRowsField, value) <> true) Then
                Me.OrderRowsField = value
                Me.RaisePropertyChanged("OrderRows")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property seNummer() As Integer
        Get
            Return Me.seNummerField
        End Get
        Set
            ' Value types are compared with Equals, so setting the same number again raises no
            ' event.
            If (Me.seNummerField.Equals(value) <> true) Then
                Me.seNummerField = value
                Me.RaisePropertyChanged("seNummer")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Raised by every setter above whenever its value changes; ExtensionData does not raise it.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so setters are safe to call with no
        ' listeners.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Uses the same pattern as WebShopOrder. A row carries a bull's four catalogue fields plus
''' VesselPosition and AntalDoser.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="OrderRow", [Namespace]:="http://service.webshop.example"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.SerializableAttribute()>  _
Friend Class OrderRow
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' The Integer default of 0 applies when the field is absent.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AntalDoserField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ArticleNumberField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BullCentralField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BullCodeField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DescriptionField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private VesselPositionField As String
    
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
    Friend Property AntalDoser() As Integer
        Get
            Return Me.AntalDoserField
        End Get
        Set
            ' AntalDoser is compared by value, so only a different count raises PropertyChanged.
            If (Me.AntalDoserField.Equals(value) <> true) Then
                Me.AntalDoserField = value
                Me.RaisePropertyChanged("AntalDoser")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ArticleNumber() As String
        Get
            Return Me.ArticleNumberField
        End Get
        Set
            ' As with the order's strings, reference comparison means an equal but separate string
            ' instance still raises PropertyChanged.
            If (Object.ReferenceEquals(Me.ArticleNumberField, value) <> true) Then
                Me.ArticleNumberField = value
                Me.RaisePropertyChanged("ArticleNumber")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BullCentral() As String
        Get
            Return Me.BullCentralField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BullCentralField, value) <> true) Then
                Me.BullCentralField = value
                Me.RaisePropertyChanged("BullCentral")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BullCode() As String
        Get
            Return Me.BullCodeField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BullCodeField, value) <> true) Then
                Me.BullCodeField = value
                Me.RaisePropertyChanged("BullCode")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set
            If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                Me.DescriptionField = value
                Me.RaisePropertyChanged("Description")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property VesselPosition() As String
        Get
            Return Me.VesselPositionField
        End Get
        Set
            ' VesselPosition is text, and ProxyServiceWEBShop copies it from the fifth tab field
            ' unchanged.
            If (Object.ReferenceEquals(Me.VesselPositionField, value) <> true) Then
                Me.VesselPositionField = value
                Me.RaisePropertyChanged("VesselPosition")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' CollectionDataContract serializes the list under this name and namespace, with each item written
''' as an OrderRow element.
''' </summary>
<System.Runtime.Serialization.CollectionDataContractAttribute(Name:="OrderRowCollection", [Namespace]:="http://service.webshop.example")>  _
Friend Class OrderRowCollection
    Inherits System.Collections.Generic.List(Of OrderRow)
End Class

''' <summary>
''' Plain auto-properties, with no change notification and no extension data, so members the service
''' adds beyond these two are dropped on read.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="BullCategory", [Namespace]:="http://service.webshop.example")>  _
Friend Class BullCategory
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Id() As Integer
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Description() As String
End Class

<System.Runtime.Serialization.CollectionDataContractAttribute(Name:="BullCategoryCollection", [Namespace]:="http://service.webshop.example")>  _
Friend Class BullCategoryCollection
    Inherits System.Collections.Generic.List(Of BullCategory)
End Class

''' <summary>
''' These four fields match the first four of OrderRow, which lets one tab-separated bull line be
''' reused as the start of an order row line.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute(Name:="BullItem", [Namespace]:="http://service.webshop.example")>  _
Friend Class BullItem
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ArticleNumber() As String
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BullCode() As String
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BullCentral() As String
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Description() As String
End Class

''' <summary>
''' Deserialized from the bull query reply. Without IExtensibleDataObject on BullItem, only the four
''' declared members survive.
''' </summary>
<System.Runtime.Serialization.CollectionDataContractAttribute(Name:="BullItemCollection", [Namespace]:="http://service.webshop.example")>  _
Friend Class BullItemCollection
    Inherits System.Collections.Generic.List(Of BullItem)
End Class

''' <summary>
''' ConfigurationName is the contract name that endpoint entries in application configuration refer
''' to when a client is built from configuration.
''' </summary>
<System.ServiceModel.ServiceContractAttribute([Namespace]:="http://service.webshop.example", ConfigurationName:="ServiceWEBShop.IServiceWEBShop"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Friend Interface IServiceWEBShop
    
    ''' <summary>
    ''' The Action and ReplyAction URIs go into the SOAP headers and must match the server's, or the
    ''' request is not routed to this operation.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://service.webshop.example/IServiceWEBShop/GetServerDateTime", ReplyAction:="http://service.webshop.example/IServiceWEBShop/GetServerDateTimeResponse")>  _
    Function GetServerDateTime() As String
    
    ''' <summary>
    ''' The token is returned by reference alongside the Boolean result, so the caller's variable is
    ''' overwritten by the service's value.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://service.webshop.example/IServiceWEBShop/Authenticate", ReplyAction:="http://service.webshop.example/IServiceWEBShop/AuthenticateResponse")>  _
    Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean
    
    ''' <summary>
    ''' Only the name of the description parameter goes on the wire, so it must keep its spelling to
    ''' match the service.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://service.webshop.example/IServiceWEBShop/GetBullItemCollectionByBullCategoryAndDescription", ReplyAction:="http://service.webshop.example/IServiceWEBShop/GetBullItemCollectionByBullCategoryAndDescriptionResponse")>  _
    Function GetBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal description As String) As BullItemCollection
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://service.webshop.example/IServiceWEBShop/GetBullCategoryCollection", ReplyAction:="http://service.webshop.example/IServiceWEBShop/GetBullCategoryCollectionResponse")>  _
    Function GetBullCategoryCollection(ByVal token As String) As BullCategoryCollection
    
    ''' <summary>
    ''' The service's reply to an order is a single string, which the wrapper passes back as the
    ''' confirmation message.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://service.webshop.example/IServiceWEBShop/CreateOrder", ReplyAction:="http://service.webshop.example/IServiceWEBShop/CreateOrderResponse")>  _
    Function CreateOrder(ByVal token As String, ByVal webshopOrder As WebShopOrder) As String
End Interface

''' <summary>
''' Each method forwards to the typed channel that ClientBase builds from the binding and address
''' given at construction.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Friend Class ServiceWEBShopClient
    Inherits System.ServiceModel.ClientBase(Of IServiceWEBShop)
    Implements IServiceWEBShop
    
    ''' <summary>
    ''' With no arguments, ClientBase reads the endpoint for this contract from application
    ''' configuration.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Takes its settings from the named configuration entry but overrides the target address.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' This is the only constructor ProxyServiceWEBShop uses: the binding and address come from
    ''' code, so no configuration entry is needed.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    Public Function GetServerDateTime() As String Implements IServiceWEBShop.GetServerDateTime
        ' Faults and communication errors propagate from the channel to the caller unchanged.
        Return MyBase.Channel.GetServerDateTime
    End Function
    
    Public Function Authenticate(ByVal userName As String, ByVal password As String, ByRef token As String) As Boolean Implements IServiceWEBShop.Authenticate
        ' Passing token ByRef through lets the channel's returned value land directly in the
        ' caller's variable.
        Return MyBase.Channel.Authenticate(userName, password, token)
    End Function
    
    Public Function GetBullItemCollectionByBullCategoryAndDescription(ByVal token As String, ByVal bullCategory As Integer, ByVal description As String) As BullItemCollection Implements IServiceWEBShop.GetBullItemCollectionByBullCategoryAndDescription
        Return MyBase.Channel.GetBullItemCollectionByBullCategoryAndDescription(token, bullCategory, description)
    End Function
    
    Public Function GetBullCategoryCollection(ByVal token As String) As BullCategoryCollection Implements IServiceWEBShop.GetBullCategoryCollection
        Return MyBase.Channel.GetBullCategoryCollection(token)
    End Function
    
    Public Function CreateOrder(ByVal token As String, ByVal webshopOrder As WebShopOrder) As String Implements IServiceWEBShop.CreateOrder
        ' The order object is serialized with its contract at the time of the call, so changes
        ' made afterwards are not sent.
        Return MyBase.Channel.CreateOrder(token, webshopOrder)
    End Function
End Class
End Namespace
