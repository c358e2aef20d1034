' Defines the client side of a SOAP importer service: two payload classes for an invoice and a
' transaction, the ImporterSoap contract, and ImporterSoapClient, which implements the contract by
' forwarding each call to its channel. A caller fills a payload object, including the username and
' password that each payload carries, and passes it to sendInvoice or sendTransaction. The
' serializer writes the properties into an RPC-style, SOAP-encoded message, and the Boolean in the
' reply becomes the call's result. Each property setter stores its value and then raises
' PropertyChanged with the property's name, so bound views can follow edits.
Namespace wsKrediidiHaldusImporter
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="https://www.krediidihaldus.ee/importer/")>  _
    Public Class WsdlImporterTransactionType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Credentials travel inside each transaction message as ordinary fields, so every object
        ''' sent needs them set.
        ''' </summary>
        Private usernameField As String
        
        Private passwordField As String
        
        Private invoiceExternalIdField As String
        
        Private externalIdField As String
        
        Private invoiceNoField As String
        
        Private referenceNoField As String
        
        ''' <summary>
        ''' Decimal and Integer have no null form, so an unset totalSum or currencyId is still
        ''' written, as 0.
        ''' </summary>
        Private totalSumField As Decimal
        
        Private currencyIdField As Integer
        
        ''' <summary>
        ''' Nullable with DataType date and IsNullable true means an unset date goes out as an
        ''' explicit nil element. A set date is written with its date part only.
        ''' </summary>
        Private dateField As System.Nullable(Of Date)
        
        Private bankField As String
        
        Private commentField As String
        
        '''<remarks/>
        Public Property username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
                ' The event fires on every assignment, even when the value is unchanged, because
                ' the setter does no comparison.
                Me.RaisePropertyChanged("username")
            End Set
        End Property
        
        '''<remarks/>
        Public Property password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
                Me.RaisePropertyChanged("password")
            End Set
        End Property
        
        '''<remarks/>
        Public Property invoiceExternalId() As String
            Get
                Return Me.invoiceExternalIdField
            End Get
            Set
                Me.invoiceExternalIdField = value
                Me.RaisePropertyChanged("invoiceExternalId")
            End Set
        End Property
        
        '''<remarks/>
        Public Property externalId() As String
            Get
                Return Me.externalIdField
            End Get
            Set
                Me.externalIdField = value
                Me.RaisePropertyChanged("externalId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property invoiceNo() As String
            Get
                ' IsNullable lets a Nothing value be sent as a nil element rather than being
                ' dropped from the message.
                Return Me.invoiceNoField
            End Get
            Set
                Me.invoiceNoField = value
                Me.RaisePropertyChanged("invoiceNo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property referenceNo() As String
            Get
                Return Me.referenceNoField
            End Get
            Set
                Me.referenceNoField = value
                Me.RaisePropertyChanged("referenceNo")
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalSum() As Decimal
            Get
                Return Me.totalSumField
            End Get
            Set
                Me.totalSumField = value
                Me.RaisePropertyChanged("totalSum")
            End Set
        End Property
        
        '''<remarks/>
        Public Property currencyId() As Integer
            Get
                Return Me.currencyIdField
            End Get
            Set
                Me.currencyIdField = value
                Me.RaisePropertyChanged("currencyId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="date", IsNullable:=true)>  _
        Public Property [date]() As System.Nullable(Of Date)
            Get
                Return Me.dateField
            End Get
            Set
                ' The event uses the name "date", which matches the element name. The brackets on
                ' the property only escape the Visual Basic keyword.
                Me.dateField = value
                Me.RaisePropertyChanged("date")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property bank() As String
            Get
                Return Me.bankField
            End Get
            Set
                Me.bankField = value
                Me.RaisePropertyChanged("bank")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
                Me.RaisePropertyChanged("comment")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only through RaisePropertyChanged. Handlers run synchronously on the thread that
        ''' sets the property.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can report their own property names. RaiseEvent does
        ''' nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="https://www.krediidihaldus.ee/importer/")>  _
    Public Class WsdlImporterInvoiceType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' As with the transaction type, each invoice message carries its own credentials.
        ''' </summary>
        Private usernameField As String
        
        Private passwordField As String
        
        Private customerExternalIdField As String
        
        Private externalIdField As String
        
        Private invoiceNoField As String
        
        Private referenceNoField As String
        
        Private totalSumField As Decimal
        
        Private currencyIdField As Integer
        
        ''' <summary>
        ''' Unlike issued, deadline is a plain Date. An unset deadline is therefore still
        ''' serialized, as the date 0001-01-01 from the Date default.
        ''' </summary>
        Private issuedField As System.Nullable(Of Date)
        
        Private deadlineField As Date
        
        ''' <summary>
        ''' balance, penalty and balanceWithPenalty are independent fields. Nothing here derives the
        ''' third from the other two, so each one is sent exactly as set.
        ''' </summary>
        Private balanceField As Decimal
        
        Private penaltyField As Decimal
        
        Private balanceWithPenaltyField As Decimal
        
        '''<remarks/>
        Public Property username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
                Me.RaisePropertyChanged("username")
            End Set
        End Property
        
        '''<remarks/>
        Public Property password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
                Me.RaisePropertyChanged("password")
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerExternalId() As String
            Get
                Return Me.customerExternalIdField
            End Get
            Set
                Me.customerExternalIdField = value
                Me.RaisePropertyChanged("customerExternalId")
            End Set
        End Property
        
        '''<remarks/>
        Public Property externalId() As String
            Get
                Return Me.externalIdField
            End Get
            Set
                Me.externalIdField = value
                Me.RaisePropertyChanged("externalId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property invoiceNo() As String
            Get
                Return Me.invoiceNoField
            End Get
            Set
                Me.invoiceNoField = value
                Me.RaisePropertyChanged("invoiceNo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property referenceNo() As String
            Get
                Return Me.referenceNoField
            End Get
            Set
                Me.referenceNoField = value
                Me.RaisePropertyChanged("referenceNo")
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalSum() As Decimal
            Get
                Return Me.totalSumField
            End Get
            Set
                Me.totalSumField = value
                Me.RaisePropertyChanged("totalSum")
            End Set
        End Property
        
        '''<remarks/>
        Public Property currencyId() As Integer
            Get
                Return Me.currencyIdField
            End Get
            Set
                Me.currencyIdField = value
                Me.RaisePropertyChanged("currencyId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="date", IsNullable:=true)>  _
        Public Property issued() As System.Nullable(Of Date)
            Get
                Return Me.issuedField
            End Get
            Set
                Me.issuedField = value
                Me.RaisePropertyChanged("issued")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.SoapElementAttribute(DataType:="date")>  _
        Public Property deadline() As Date
            Get
                Return Me.deadlineField
            End Get
            Set
                Me.deadlineField = value
                Me.RaisePropertyChanged("deadline")
            End Set
        End Property
        
        '''<remarks/>
        Public Property balance() As Decimal
            Get
                Return Me.balanceField
            End Get
            Set
                Me.balanceField = value
                Me.RaisePropertyChanged("balance")
            End Set
        End Property
        
        '''<remarks/>
        Public Property penalty() As Decimal
            Get
                Return Me.penaltyField
            End Get
            Set
                Me.penaltyField = value
                Me.RaisePropertyChanged("penalty")
            End Set
        End Property
        
        '''<remarks/>
        Public Property balanceWithPenalty() As Decimal
            Get
                Return Me.balanceWithPenaltyField
            End Get
            Set
                Me.balanceWithPenaltyField = value
                Me.RaisePropertyChanged("balanceWithPenalty")
            End Set
        End Property
        
        ''' <summary>
        ''' Same event pattern as the transaction type; the two classes share no base class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ImporterSoapClient
        Inherits System.ServiceModel.ClientBase(Of wsKrediidiHaldusImporter.ImporterSoap)
        Implements wsKrediidiHaldusImporter.ImporterSoap
        
        ''' <summary>
        ''' Takes binding and address from the endpoint configuration registered for the contract's
        ''' ConfigurationName, and throws when the configuration holds none or several of them.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects one named endpoint element from the configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration, but sends to the given address instead of the configured
        ''' one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file, since the binding and address are both supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' A remote operation with no arguments and no result. It is an ordinary service call, not
        ''' the client's constructor.
        ''' </summary>
        Public Sub __construct() Implements wsKrediidiHaldusImporter.ImporterSoap.__construct
            MyBase.Channel.__construct
        End Sub
        
        ''' <summary>
        ''' Channel is created on first use and opened implicitly. A transport failure or a SOAP
        ''' fault raises an exception instead of returning False, so False reports only the
        ''' service's own answer.
        ''' </summary>
        Public Function sendCustomer(ByVal customerData As wsKrediidiHaldusImporter.WsdlImporterCustomerType) As Boolean Implements wsKrediidiHaldusImporter.ImporterSoap.sendCustomer
            Return MyBase.Channel.sendCustomer(customerData)
        End Function
        
        ''' <summary>
        ''' The Boolean is read from the reply part named return, as declared on the contract.
        ''' </summary>
        Public Function sendInvoice(ByVal invoiceData As wsKrediidiHaldusImporter.WsdlImporterInvoiceType) As Boolean Implements wsKrediidiHaldusImporter.ImporterSoap.sendInvoice
            Return MyBase.Channel.sendInvoice(invoiceData)
        End Function
        
        ''' <summary>
        ''' Same forwarding as sendInvoice. The service decides what True or False means for the
        ''' transaction.
        ''' </summary>
        Public Function sendTransaction(ByVal transactionData As wsKrediidiHaldusImporter.WsdlImporterTransactionType) As Boolean Implements wsKrediidiHaldusImporter.ImporterSoap.sendTransaction
            Return MyBase.Channel.sendTransaction(transactionData)
        End Function
    End Class
    
    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint configuration entries must use. Each
    ''' Action value is sent as the SOAPAction of its call, and ReplyAction "*" accepts a reply with
    ''' any action. Rpc style with Encoded use wraps the parameters in an element named after the
    ''' operation and SOAP-encodes their types, which is why the payload classes carry SoapType and
    ''' SoapElement attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="https://www.krediidihaldus.ee/importer/", ConfigurationName:="wsKrediidiHaldusImporter.ImporterSoap")>  _
    Public Interface ImporterSoap
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="https://www.krediidihaldus.ee/importer/__construct", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Sub __construct()
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="https://www.krediidihaldus.ee/importer/sendCustomer", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function sendCustomer(ByVal customerData As WsdlImporterCustomerType) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Boolean
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="https://www.krediidihaldus.ee/importer/sendInvoice", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function sendInvoice(ByVal invoiceData As WsdlImporterInvoiceType) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Boolean
        
        '''<remarks/>
        <System.ServiceModel.OperationContractAttribute(Action:="https://www.krediidihaldus.ee/importer/sendTransaction", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function sendTransaction(ByVal transactionData As WsdlImporterTransactionType) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> Boolean
    End Interface
End Namespace
