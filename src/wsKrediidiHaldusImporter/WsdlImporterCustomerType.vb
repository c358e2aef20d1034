Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace wsKrediidiHaldusImporter

    ''' <summary>
    ''' Carries one customer record that ExportData fills and passes to clsSOAP. The SoapType
    ''' namespace is the same string ExportData uses as the SOAP namespace. Every setter stores the
    ''' value and then raises PropertyChanged with the property's own name, so a listener already
    ''' sees the new value.
    ''' </summary>
    <Serializable()> _
    <GeneratedCodeAttribute("System.Xml", "4.6.1055.0")> _
    <SoapType([Namespace]:="https://www.krediidihaldus.ee/importer/")> _
    <DebuggerStepThrough()> _
    <DesignerCategoryAttribute("code")> _
    Public Class WsdlImporterCustomerType
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' The user name and password travel inside each customer record. ExportData sets them from
        ''' the credentials current for that row.
        ''' </summary>
        Private usernameField As String

        Private passwordField As String

        Private nameField As String

        ''' <summary>
        ''' ExportData sets this from the company ID, and the invoice's customerExternalId gets the
        ''' same field, which ties each invoice to its customer.
        ''' </summary>
        Private externalIdField As String

        ''' <summary>
        ''' ExportData uses the same company code as its key for sending each customer only once.
        ''' </summary>
        Private codeField As String

        Private addressField As String

        ''' <summary>
        ''' ExportData never sets city, zip, phone2 or comment, so they stay Nothing. Being marked
        ''' IsNullable, they are serialized as nil elements.
        ''' </summary>
        Private cityField As String

        Private zipField As String

        Private phoneField As String

        Private phone2Field As String

        Private webField As String

        Private emailField As String

        Private contactPersonField As String

        Private bankAccountField As String

        Private referenceNoField As String

        Private commentField As String

        ''' <summary>
        ''' Unlike most properties here, username, password and externalId carry no SoapElement
        ''' IsNullable, so a Nothing value is left out rather than written as nil. The setter raises
        ''' the event even when the value is unchanged.
        ''' </summary>
        Public Property username() As String
            Get
                Return usernameField
            End Get
            Set(value As String)
                Me.usernameField = value
                Me.RaisePropertyChanged("username")
            End Set
        End Property

        Public Property password() As String
            Get
                Return passwordField
            End Get
            Set(value As String)
                Me.passwordField = value
                Me.RaisePropertyChanged("password")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        Public Property externalId() As String
            Get
                Return externalIdField
            End Get
            Set(value As String)
                Me.externalIdField = value
                Me.RaisePropertyChanged("externalId")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property code() As String
            Get
                Return codeField
            End Get
            Set(value As String)
                Me.codeField = value
                Me.RaisePropertyChanged("code")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property address() As String
            Get
                Return addressField
            End Get
            Set(value As String)
                Me.addressField = value
                Me.RaisePropertyChanged("address")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property city() As String
            Get
                Return cityField
            End Get
            Set(value As String)
                Me.cityField = value
                Me.RaisePropertyChanged("city")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property zip() As String
            Get
                Return zipField
            End Get
            Set(value As String)
                Me.zipField = value
                Me.RaisePropertyChanged("zip")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property phone() As String
            Get
                Return phoneField
            End Get
            Set(value As String)
                Me.phoneField = value
                Me.RaisePropertyChanged("phone")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property phone2() As String
            Get
                Return phone2Field
            End Get
            Set(value As String)
                Me.phone2Field = value
                Me.RaisePropertyChanged("phone2")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property web() As String
            Get
                Return webField
            End Get
            Set(value As String)
                Me.webField = value
                Me.RaisePropertyChanged("web")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property email() As String
            Get
                Return emailField
            End Get
            Set(value As String)
                Me.emailField = value
                Me.RaisePropertyChanged("email")
            End Set
        End Property

        ''' <summary>
        ''' Holds the string built by the contact query, or Nothing when neither the default nor the
        ''' ShowInReport contact exists.
        ''' </summary>
        <SoapElement(IsNullable:=True)> _
        Public Property contactPerson() As String
            Get
                Return contactPersonField
            End Get
            Set(value As String)
                Me.contactPersonField = value
                Me.RaisePropertyChanged("contactPerson")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property bankAccount() As String
            Get
                Return bankAccountField
            End Get
            Set(value As String)
                Me.bankAccountField = value
                Me.RaisePropertyChanged("bankAccount")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property referenceNo() As String
            Get
                Return referenceNoField
            End Get
            Set(value As String)
                Me.referenceNoField = value
                Me.RaisePropertyChanged("referenceNo")
            End Set
        End Property

        <SoapElement(IsNullable:=True)> _
        Public Property comment() As String
            Get
                Return commentField
            End Get
            Set(value As String)
                Me.commentField = value
                Me.RaisePropertyChanged("comment")
            End Set
        End Property

        ''' <summary>
        ''' No handler is attached in ExportData. When none is attached, RaiseEvent does nothing, so
        ''' each setter call only stores its value.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Each call creates a new PropertyChangedEventArgs carrying the given name. Being
        ''' Protected, it lets derived classes raise the event for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
