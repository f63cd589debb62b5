' Declares client proxies and message contracts for two SOAP services: one takes three kinds of
' message payload and answers each with an identifier, the other answers a status query with a
' Status object. A caller builds a payload and passes it to a short-named client method. That
' method wraps the payload in an Input message contract, calls through the contract interface, and
' unwraps the Output contract that comes back. The status data types raise PropertyChanged from
' every property setter. The enums travel on the wire by member name.
Namespace ZSMOPLService
    
    ''' <summary>
    ''' Wrapped request contract: the SOAP body becomes one wrapper element whose name and namespace
    ''' come from this attribute, with komunikatZB as its only child, so the wrapper name must match
    ''' the operation the server expects.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatZB", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=true),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class zapiszKomunikatZBInput
        
        ''' <summary>
        ''' No element name is given, so the field name itself is the element name on the wire and
        ''' renaming the field changes the message. Unqualified form writes the element without a
        ''' namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public komunikatZB As KomunikatZBMT
        
        '''<summary>
        '''Initializes a new instance of the zapiszKomunikatZBInput class.
        '''</summary>
        Public Sub New()
            ' zapiszKomunikatZB creates the contract through this constructor and then assigns the
            ' payload field.
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the zapiszKomunikatZBInput class.
        '''</summary>
        Public Sub New(ByVal komunikatZB As KomunikatZBMT)
            MyBase.New
            Me.komunikatZB = komunikatZB
        End Sub
    End Class
    
    '''<summary>
    '''zapiszKomunikatZB operation
    '''</summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatZBResponse", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=true),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class zapiszKomunikatZBOutput
        
        '''<summary>
        '''Identyfikator komunikatu
        '''</summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public identyfikatorKomunikatu As IdentyfikatorKomunikatuMT
        
        '''<summary>
        '''Initializes a new instance of the zapiszKomunikatZBOutput class.
        '''</summary>
        Public Sub New()
            ' Used when the reply is read; identyfikatorKomunikatu is then filled from the
            ' response body.
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the zapiszKomunikatZBOutput class.
        '''</summary>
        Public Sub New(ByVal identyfikatorKomunikatu As IdentyfikatorKomunikatuMT)
            MyBase.New
            ' The client never builds replies itself; this overload only pairs with the
            ' parameterless one for code that constructs outputs directly.
            Me.identyfikatorKomunikatu = identyfikatorKomunikatu
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps a ClientBase channel for the ObslugaKomunikatow contract. The interface members are
    ''' implemented by the long-named Advanced methods, which forward raw message contracts. The
    ''' short-named public methods accept bare payloads and return the bare identifier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ObslugaKomunikatowClient
        Inherits System.ServiceModel.ClientBase(Of JK_ZSMOPL.ZSMOPLService.ObslugaKomunikatow)
        Implements JK_ZSMOPL.ZSMOPLService.ObslugaKomunikatow
        
        '''<summary>
        '''Initializes a new instance of the ObslugaKomunikatowClient class.
        '''</summary>
        Public Sub New()
            ' Uses the endpoint configured for the contract name
            ' "ZSMOPLService.ObslugaKomunikatow"; ClientBase throws if configuration holds no
            ' matching endpoint or holds more than one.
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the ObslugaKomunikatowClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' Chooses a named endpoint element from configuration when several exist for this
            ' contract.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the ObslugaKomunikatowClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' Keeps the binding from the named endpoint but replaces its address with the given
            ' string.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the ObslugaKomunikatowClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Same as the string overload, but an EndpointAddress object can also carry identity
            ' and headers.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the ObslugaKomunikatowClient class.
        '''</summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Needs no configuration file: both the binding and the address come from code.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ZSMOPLService_ObslugaKomunikatow_zapiszKomunikatOS(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatOSInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatOSOutput Implements JK_ZSMOPL.ZSMOPLService.ObslugaKomunikatow.zapiszKomunikatOS
            ' Sends the message contract through the channel proxy. A fault matching one of the
            ' interface's FaultContract types arrives here as a typed FaultException and
            ' propagates to the caller.
            Return MyBase.Channel.zapiszKomunikatOS(request)
        End Function
        
        ''' <summary>
        ''' Bare-payload entry point for OS messages: the payload goes in, the wrapper is built and
        ''' sent, and only the identifier is returned.
        ''' </summary>
        Public Function zapiszKomunikatOS(ByVal komunikatOS As KomunikatOSMT) As IdentyfikatorKomunikatuMT
            Dim inValue As zapiszKomunikatOSInput = New zapiszKomunikatOSInput()
            inValue.komunikatOS = komunikatOS
            ' The cast is what routes the call: the class has no public method that takes an Input
            ' contract under this name, so going through the interface reaches the explicit
            ' implementation above.
            Dim retVal As zapiszKomunikatOSOutput = CType(Me,ObslugaKomunikatow).zapiszKomunikatOS(inValue)
            ' This line runs only if no exception or fault was raised, so its result comes from a
            ' reply that arrived and was read.
            Return retVal.identyfikatorKomunikatu
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ZSMOPLService_ObslugaKomunikatow_zapiszKomunikatPD(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatPDInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatPDOutput Implements JK_ZSMOPL.ZSMOPLService.ObslugaKomunikatow.zapiszKomunikatPD
            ' Same forwarding as the OS variant, for zapiszKomunikatPD.
            Return MyBase.Channel.zapiszKomunikatPD(request)
        End Function
        
        ''' <summary>
        ''' Same wrap, call and unwrap path as zapiszKomunikatOS, with a PD payload.
        ''' </summary>
        Public Function zapiszKomunikatPD(ByVal komunikatPD As KomunikatPDMT) As IdentyfikatorKomunikatuMT
            Dim inValue As zapiszKomunikatPDInput = New zapiszKomunikatPDInput()
            inValue.komunikatPD = komunikatPD
            Dim retVal As zapiszKomunikatPDOutput = CType(Me,ObslugaKomunikatow).zapiszKomunikatPD(inValue)
            Return retVal.identyfikatorKomunikatu
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ZSMOPLService_ObslugaKomunikatow_zapiszKomunikatZB(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatZBInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatZBOutput Implements JK_ZSMOPL.ZSMOPLService.ObslugaKomunikatow.zapiszKomunikatZB
            ' Same forwarding as the OS variant, for zapiszKomunikatZB.
            Return MyBase.Channel.zapiszKomunikatZB(request)
        End Function
        
        ''' <summary>
        ''' Same wrap, call and unwrap path as zapiszKomunikatOS; zapiszKomunikatZBInput and
        ''' zapiszKomunikatZBOutput above are the wrappers used here.
        ''' </summary>
        Public Function zapiszKomunikatZB(ByVal komunikatZB As KomunikatZBMT) As IdentyfikatorKomunikatuMT
            Dim inValue As zapiszKomunikatZBInput = New zapiszKomunikatZBInput()
            inValue.komunikatZB = komunikatZB
            Dim retVal As zapiszKomunikatZBOutput = CType(Me,ObslugaKomunikatow).zapiszKomunikatZB(inValue)
            Return retVal.identyfikatorKomunikatu
        End Function
    End Class
    
End Namespace

Namespace ZSMOPLService_StatusKomunikatu
    
    ''' <summary>
    ''' Request payload for the status query. It carries only the identifier of the message whose
    ''' status is asked for.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/schema/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class KomunikatDMZ
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identyfikatorKomunikatuField As Long
        
        ''' <summary>
        ''' A Long without a matching Specified property is always serialized, so an unset instance
        ''' sends 0 rather than leaving the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property identyfikatorKomunikatu() As Long
            Get
                Return Me.identyfikatorKomunikatuField
            End Get
            Set
                ' The field is stored before the event is raised, so a handler that reads the
                ' property sees the new value. The event fires on every set, even when the value
                ' is unchanged.
                Me.identyfikatorKomunikatuField = value
                Me.RaisePropertyChanged("identyfikatorKomunikatu")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent is a no-op when no handler is attached, so setters work on instances nobody
        ''' observes, including those the deserializer builds.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One transaction entry in a status reply: a timestamp kept as text, a sequence number and
    ''' that transaction's own errors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/schema/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class Transakcja
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Held as a string and never parsed here, so any date parsing and format checking falls to
        ''' the caller.
        ''' </summary>
        Private dataCzasTransakcjiField As String
        
        Private lpField As Long
        
        Private bladField() As Blad
        
        ''' <summary>
        ''' The Order values 0, 1 and 2 fix the element sequence; the serializer writes and expects
        ''' elements in this order, so reordering them changes the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property dataCzasTransakcji() As String
            Get
                Return Me.dataCzasTransakcjiField
            End Get
            Set
                Me.dataCzasTransakcjiField = value
                Me.RaisePropertyChanged("dataCzasTransakcji")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property lp() As Long
            Get
                Return Me.lpField
            End Get
            Set
                Me.lpField = value
                Me.RaisePropertyChanged("lp")
            End Set
        End Property
        
        ''' <summary>
        ''' An array with an element name serializes as repeated sibling blad elements with no
        ''' enclosing list element. The field starts as Nothing, so callers should test for Nothing
        ''' before looping.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("blad", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property blad() As Blad()
            Get
                Return Me.bladField
            End Get
            Set
                ' Only replacing the whole array raises PropertyChanged; changing an element
                ' inside the existing array raises nothing.
                Me.bladField = value
                Me.RaisePropertyChanged("blad")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One error entry holding a code, a description, the offending value and an optional position
    ''' within a transaction. It is used both at status level and inside each Transakcja.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/schema/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class Blad
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private lpWTransakcjiField As Long
        
        ''' <summary>
        ''' Paired with lpWTransakcji through the serializer's XxxSpecified convention. A reply with
        ''' lpWTransakcji 3 gives value 3 and flag True; a reply without the element gives 0 and
        ''' False, so 0 alone cannot tell absent from zero.
        ''' </summary>
        Private lpWTransakcjiFieldSpecified As Boolean
        
        Private kodBleduField As String
        
        Private opisBleduField As String
        
        Private wartoscBlednaField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property lpWTransakcji() As Long
            Get
                Return Me.lpWTransakcjiField
            End Get
            Set
                ' When building a Blad to send, setting this value alone is not enough;
                ' lpWTransakcjiSpecified must also be True or the element is left out.
                Me.lpWTransakcjiField = value
                Me.RaisePropertyChanged("lpWTransakcji")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself off the wire; it only steers whether lpWTransakcji is
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property lpWTransakcjiSpecified() As Boolean
            Get
                Return Me.lpWTransakcjiFieldSpecified
            End Get
            Set
                Me.lpWTransakcjiFieldSpecified = value
                Me.RaisePropertyChanged("lpWTransakcjiSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other strings here, kodBledu has no Specified flag; an absent element leaves it
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property kodBledu() As String
            Get
                Return Me.kodBleduField
            End Get
            Set
                Me.kodBleduField = value
                Me.RaisePropertyChanged("kodBledu")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property opisBledu() As String
            Get
                Return Me.opisBleduField
            End Get
            Set
                Me.opisBleduField = value
                Me.RaisePropertyChanged("opisBledu")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property wartoscBledna() As String
            Get
                Return Me.wartoscBlednaField
            End Get
            Set
                Me.wartoscBlednaField = value
                Me.RaisePropertyChanged("wartoscBledna")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply payload for the status query: the queried identifier, a status string, message-level
    ''' errors and per-transaction entries, each entry with its own errors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/schema/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class Status
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identyfikatorKomunikatuField As Long
        
        ''' <summary>
        ''' Kept as raw text; this code defines no set of allowed status values, so comparisons
        ''' against it are left to the caller.
        ''' </summary>
        Private statusKomunikatuField As String
        
        ''' <summary>
        ''' These message-level errors are separate from the blad arrays inside each Transakcja; a
        ''' full error list has to gather both levels.
        ''' </summary>
        Private bladField() As Blad
        
        Private transakcjaField() As Transakcja
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property identyfikatorKomunikatu() As Long
            Get
                Return Me.identyfikatorKomunikatuField
            End Get
            Set
                Me.identyfikatorKomunikatuField = value
                Me.RaisePropertyChanged("identyfikatorKomunikatu")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property statusKomunikatu() As String
            Get
                Return Me.statusKomunikatuField
            End Get
            Set
                Me.statusKomunikatuField = value
                Me.RaisePropertyChanged("statusKomunikatu")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("blad", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property blad() As Blad()
            Get
                Return Me.bladField
            End Get
            Set
                Me.bladField = value
                Me.RaisePropertyChanged("blad")
            End Set
        End Property
        
        ''' <summary>
        ''' Each Transakcja is written as a repeated transakcja element after every blad element, as
        ''' Order 3 requires.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("transakcja", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property transakcja() As Transakcja()
            Get
                Return Me.transakcjaField
            End Get
            Set
                Me.transakcjaField = value
                Me.RaisePropertyChanged("transakcja")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''zapytajOStatusKomunikatu operation
    '''</summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="zapytajOStatusKomunikatu", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/statuskomunikatudmz/", IsWrapped:=true),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class zapytajOStatusKomunikatuInput
        
        ''' <summary>
        ''' The element is named komunikat on the wire, even though the payload type is
        ''' KomunikatDMZ.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://csioz.gov.pl/zsmopl/ws/statuskomunikatudmz/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public komunikat As KomunikatDMZ
        
        '''<summary>
        '''Initializes a new instance of the zapytajOStatusKomunikatuInput class.
        '''</summary>
        Public Sub New()
            ' The client method zapytajOStatusKomunikatu uses this constructor and then assigns
            ' komunikat.
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the zapytajOStatusKomunikatuInput class.
        '''</summary>
        Public Sub New(ByVal komunikat As KomunikatDMZ)
            MyBase.New
            Me.komunikat = komunikat
        End Sub
    End Class
    
    '''<summary>
    '''zapytajOStatusKomunikatu operation
    '''</summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="statusOdpowiedz", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/statuskomunikatudmz/", IsWrapped:=true),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class zapytajOStatusKomunikatuOutput
        
        ''' <summary>
        ''' The reply wrapper is named statusOdpowiedz rather than after the operation, so the
        ''' response body must use that wrapper name and contain statusKomunikatu inside it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://csioz.gov.pl/zsmopl/ws/statuskomunikatudmz/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public statusKomunikatu As Status
        
        '''<summary>
        '''Initializes a new instance of the zapytajOStatusKomunikatuOutput class.
        '''</summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the zapytajOStatusKomunikatuOutput class.
        '''</summary>
        Public Sub New(ByVal statusKomunikatu As Status)
            MyBase.New
            Me.statusKomunikatu = statusKomunikatu
        End Sub
    End Class
    
    ''' <summary>
    ''' Same client pattern as ObslugaKomunikatowClient: the explicit implementation forwards the
    ''' message contract, and the short-named method wraps a KomunikatDMZ and returns the Status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class StatusKomunikatuDMZClient
        Inherits System.ServiceModel.ClientBase(Of JK_ZSMOPL.ZSMOPLService_StatusKomunikatu.StatusKomunikatuDMZ)
        Implements JK_ZSMOPL.ZSMOPLService_StatusKomunikatu.StatusKomunikatuDMZ
        
        '''<summary>
        '''Initializes a new instance of the StatusKomunikatuDMZClient class.
        '''</summary>
        Public Sub New()
            ' Takes its endpoint from the configuration entry for the StatusKomunikatuDMZ
            ' contract; the same single-endpoint rule applies as for the other client.
            MyBase.New
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the StatusKomunikatuDMZClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' Selects a named endpoint element from configuration.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the StatusKomunikatuDMZClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' Keeps the configured binding and overrides the address with the given string.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the StatusKomunikatuDMZClient class.
        '''</summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Keeps the configured binding and overrides the address with an EndpointAddress
            ' object.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        '''<summary>
        '''Initializes a new instance of the StatusKomunikatuDMZClient class.
        '''</summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Builds the client from code alone, without configuration.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ZSMOPLService_StatusKomunikatu_StatusKomunikatuDMZ_zapytajOStatusKomunikatu(ByVal request As JK_ZSMOPL.ZSMOPLService_StatusKomunikatu.zapytajOStatusKomunikatuInput) As JK_ZSMOPL.ZSMOPLService_StatusKomunikatu.zapytajOStatusKomunikatuOutput Implements JK_ZSMOPL.ZSMOPLService_StatusKomunikatu.StatusKomunikatuDMZ.zapytajOStatusKomunikatu
            ' Forwards the request unchanged through the channel proxy; faults and communication
            ' errors propagate to the caller.
            Return MyBase.Channel.zapytajOStatusKomunikatu(request)
        End Function
        
        ''' <summary>
        ''' Typical use: set identyfikatorKomunikatu on a KomunikatDMZ, pass it here, then read
        ''' statusKomunikatu, blad and transakcja from the returned Status.
        ''' </summary>
        Public Function zapytajOStatusKomunikatu(ByVal komunikat As KomunikatDMZ) As Status
            Dim inValue As zapytajOStatusKomunikatuInput = New zapytajOStatusKomunikatuInput()
            inValue.komunikat = komunikat
            ' As in the other client, the interface cast reaches the explicit implementation,
            ' because no public method takes the Input contract under this name.
            Dim retVal As zapytajOStatusKomunikatuOutput = CType(Me,StatusKomunikatuDMZ).zapytajOStatusKomunikatu(inValue)
            Return retVal.statusKomunikatu
        End Function
    End Class
    
End Namespace

Namespace ZSMOPLService
    
    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint entries in configuration must use.
    ''' ReplyAction "*" accepts a reply with any action, so a reply is not rejected for its action
    ''' header.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/", ConfigurationName:="ZSMOPLService.ObslugaKomunikatow")>  _
    Public Interface ObslugaKomunikatow
        
        ''' <summary>
        ''' Action is sent as the SOAP action of the request. XmlSerializerFormat with SupportFaults
        ''' reads fault details with XmlSerializer too. The known types let those payload types be
        ''' written and read in these messages. The two FaultContract entries map fault details to
        ''' the named types, so callers can catch FaultException(Of BladDostepnosci) and
        ''' FaultException(Of bladTworzeniaIdentyfikatoraKomunikatu1). Each Name is the detail
        ''' element name to match, which is why bladDostepnosci differs in case from its type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="zapiszKomunikatPD", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatTransakcjaMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Wyjatek)),  _
         System.ServiceModel.FaultContractAttribute(GetType(bladTworzeniaIdentyfikatoraKomunikatu1), Action:="zapiszKomunikatPD", Name:="bladTworzeniaIdentyfikatoraKomunikatu1", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/"),  _
         System.ServiceModel.FaultContractAttribute(GetType(BladDostepnosci), Action:="zapiszKomunikatPD", Name:="bladDostepnosci", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/")>  _
        Function zapiszKomunikatPD(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatPDInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatPDOutput
        
        ''' <summary>
        ''' Same serializer settings, known types and faults as zapiszKomunikatPD; only the Action
        ''' changes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="zapiszKomunikatOS", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatTransakcjaMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Wyjatek)),  _
         System.ServiceModel.FaultContractAttribute(GetType(bladTworzeniaIdentyfikatoraKomunikatu1), Action:="zapiszKomunikatOS", Name:="bladTworzeniaIdentyfikatoraKomunikatu1", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/"),  _
         System.ServiceModel.FaultContractAttribute(GetType(BladDostepnosci), Action:="zapiszKomunikatOS", Name:="bladDostepnosci", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/")>  _
        Function zapiszKomunikatOS(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatOSInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatOSOutput
        
        ''' <summary>
        ''' Same serializer settings, known types and faults as zapiszKomunikatPD; only the Action
        ''' changes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="zapiszKomunikatZB", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(KomunikatTransakcjaMT)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Wyjatek)),  _
         System.ServiceModel.FaultContractAttribute(GetType(bladTworzeniaIdentyfikatoraKomunikatu1), Action:="zapiszKomunikatZB", Name:="bladTworzeniaIdentyfikatoraKomunikatu1", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/"),  _
         System.ServiceModel.FaultContractAttribute(GetType(BladDostepnosci), Action:="zapiszKomunikatZB", Name:="bladDostepnosci", [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/")>  _
        Function zapiszKomunikatZB(ByVal request As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatZBInput) As JK_ZSMOPL.ZSMOPLService.zapiszKomunikatZBOutput
    End Interface
    
    ''' <summary>
    ''' XmlSerializer writes and reads these members by name, not by number, so renaming a member
    ''' changes the XML. A reply holding text that matches no member makes deserialization throw.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum PodstawaWydaniaLekuMT
        
        ''' <summary>
        ''' The implicit numeric values 0 to 3 never reach the wire; only the member names do, so
        ''' reordering the members leaves the XML unchanged.
        ''' </summary>
        RP
        
        ZA
        
        ZL
        
        ND
    End Enum
    
    ''' <summary>
    ''' Serialized by member name in the same way as PodstawaWydaniaLekuMT.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajDokZrodlSprzMT
        
        ''' <summary>
        ''' The default value of a field of this enum type is FA, because FA is member 0.
        ''' </summary>
        FA
        
        PA
    End Enum
    
    ''' <summary>
    ''' Serialized by member name in the same way as the other enums here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajMPDPodmiotuMT
        
        ''' <summary>
        ''' The default value of a field of this enum type is MPDHU, the first member.
        ''' </summary>
        MPDHU
        
        MPDAP
        
        MPDPL
    End Enum
    
End Namespace
