' Maps reporting-service SOAP message XML to and from objects through XmlSerializer, with each
' property's XmlElement Order fixing where its child element falls in the sequence. Every setter
' stores the value and then calls RaisePropertyChanged, so bound listeners see the new value.
' KomunikatMT is the shared base for three message kinds; its XmlInclude attributes let the
' serializer write and read a derived instance held in a KomunikatMT reference, marked with an
' xsi:type attribute. Each derived kind adds a reporting-party identifier, in two cases an MPD
' identifier, and an array of transaction entries. bladDostepnosci1 wraps a BladDostepnosci fault
' body, and zapiszKomunikatPDInput carries one KomunikatPDMT as the wrapped body of a
' zapiszKomunikatPD request.
Option Strict On
Option Explicit On


Namespace ZSMOPLService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class IdentyfikatorPodmiotuRaportujacegoZBMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as the first child element (Order 0). A Nothing value is left out of the XML
        ''' rather than written as an empty element, because the attribute does not set IsNullable.
        ''' </summary>
        Private idBiznesowyField As String
        
        ''' <summary>
        ''' An enum is a value type, and no Specified companion field exists, so this element is
        ''' always written. If it was never set, it carries the enum's zero value.
        ''' </summary>
        Private rodzajPodmiotuRaportujacegoField As RodzajPodmiotuRaportujacegoZBMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idBiznesowy() As String
            Get
                Return Me.idBiznesowyField
            End Get
            Set
                ' The value is stored before the event is raised, so a handler that reads the
                ' property gets the new value. The event fires on every assignment, even when the
                ' value is unchanged.
                Me.idBiznesowyField = value
                Me.RaisePropertyChanged("idBiznesowy")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property rodzajPodmiotuRaportujacego() As RodzajPodmiotuRaportujacegoZBMT
            Get
                Return Me.rodzajPodmiotuRaportujacegoField
            End Get
            Set
                ' The setter does no range check; any value the enum type allows is stored and
                ' later written by its member name.
                Me.rodzajPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("rodzajPodmiotuRaportujacego")
            End Set
        End Property
        
        ''' <summary>
        ''' The event starts with no handlers. RaiseEvent does nothing in that case, so setters work
        ''' whether or not anyone subscribed.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each setter in this class sends its own property name through here. Being Protected, it
        ''' can also be called by subclasses.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new PropertyChangedEventArgs is made on every call, with this instance as the
            ' sender.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class IdentyfikatorKomunikatuMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The identifier's text, written as the single child element of a message-identifier
        ''' element.
        ''' </summary>
        Private idField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatZBMT)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatOSMT)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatPDMT))>  _
    Public Class KomunikatMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' KomunikatMT's own members are written before its subclasses' members. This Order 0
        ''' element therefore comes ahead of the Order 0 element of KomunikatOSMT, KomunikatPDMT or
        ''' KomunikatZBMT.
        ''' </summary>
        Private idKomunikatPierwotnyField As IdentyfikatorKomunikatuMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idKomunikatPierwotny() As IdentyfikatorKomunikatuMT
            Get
                Return Me.idKomunikatPierwotnyField
            End Get
            Set
                ' Only the reference is stored. Changing the id of the referenced
                ' IdentyfikatorKomunikatuMT raises that object's event, not this one.
                Me.idKomunikatPierwotnyField = value
                Me.RaisePropertyChanged("idKomunikatPierwotny")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatOSMT
        Inherits KomunikatMT
        
        ''' <summary>
        ''' First element of an OS message body (Order 0), after the inherited idKomunikatPierwotny.
        ''' </summary>
        Private idPodmiotuRaportujacegoField As IdentyfikatorPodmiotuRaportujacegoMT
        
        ''' <summary>
        ''' Second element (Order 1). It is present in the OS and ZB message kinds but not in PD.
        ''' </summary>
        Private idMPDPodmiotuRaportujacegoField As IdentyfikatorMPDPodmiotuMT
        
        ''' <summary>
        ''' Because the XmlElement attribute sits on an array property, each entry is written as a
        ''' repeated komunikatTransakcja sibling element with no wrapping element. A Nothing array
        ''' writes no entries.
        ''' </summary>
        Private komunikatTransakcjaField() As KomunikatTransakcjaOSMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idPodmiotuRaportujacego() As IdentyfikatorPodmiotuRaportujacegoMT
            Get
                Return Me.idPodmiotuRaportujacegoField
            End Get
            Set
                Me.idPodmiotuRaportujacegoField = value
                ' The subclass has no event of its own and uses the base RaisePropertyChanged.
                ' Subscribers to the inherited PropertyChanged therefore receive both base and
                ' derived property names.
                Me.RaisePropertyChanged("idPodmiotuRaportujacego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property idMPDPodmiotuRaportujacego() As IdentyfikatorMPDPodmiotuMT
            Get
                Return Me.idMPDPodmiotuRaportujacegoField
            End Get
            Set
                Me.idMPDPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("idMPDPodmiotuRaportujacego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("komunikatTransakcja", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property komunikatTransakcja() As KomunikatTransakcjaOSMT()
            Get
                Return Me.komunikatTransakcjaField
            End Get
            Set
                ' The setter replaces the whole array reference. Assigning into an element of an
                ' existing array raises no PropertyChanged.
                Me.komunikatTransakcjaField = value
                Me.RaisePropertyChanged("komunikatTransakcja")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatPDMT
        Inherits KomunikatMT
        
        ''' <summary>
        ''' The PD kind uses its own identifier type, IdentyfikatorPodmiotuRaportujacegoPDMT, and
        ''' has no MPD identifier.
        ''' </summary>
        Private idPodmiotuRaportujacegoField As IdentyfikatorPodmiotuRaportujacegoPDMT
        
        ''' <summary>
        ''' With no MPD element, the transaction entries take Order 1 here, whereas in KomunikatOSMT
        ''' and KomunikatZBMT they are Order 2.
        ''' </summary>
        Private komunikatTransakcjaField() As KomunikatTransakcjaPDMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idPodmiotuRaportujacego() As IdentyfikatorPodmiotuRaportujacegoPDMT
            Get
                Return Me.idPodmiotuRaportujacegoField
            End Get
            Set
                Me.idPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("idPodmiotuRaportujacego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("komunikatTransakcja", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property komunikatTransakcja() As KomunikatTransakcjaPDMT()
            Get
                Return Me.komunikatTransakcjaField
            End Get
            Set
                ' As in the other message kinds, this swaps the array as a whole and raises one
                ' notification for the property.
                Me.komunikatTransakcjaField = value
                Me.RaisePropertyChanged("komunikatTransakcja")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatZBMT
        Inherits KomunikatMT
        
        ''' <summary>
        ''' Same layout as KomunikatOSMT, except that the reporting party uses the ZB identifier
        ''' type defined at the top of this namespace.
        ''' </summary>
        Private idPodmiotuRaportujacegoField As IdentyfikatorPodmiotuRaportujacegoZBMT
        
        Private idMPDPodmiotuRaportujacegoField As IdentyfikatorMPDPodmiotuMT
        
        ''' <summary>
        ''' Entries are repeated komunikatTransakcja elements of type KomunikatTransakcjaZBMT,
        ''' written after the MPD identifier.
        ''' </summary>
        Private komunikatTransakcjaField() As KomunikatTransakcjaZBMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idPodmiotuRaportujacego() As IdentyfikatorPodmiotuRaportujacegoZBMT
            Get
                Return Me.idPodmiotuRaportujacegoField
            End Get
            Set
                Me.idPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("idPodmiotuRaportujacego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property idMPDPodmiotuRaportujacego() As IdentyfikatorMPDPodmiotuMT
            Get
                Return Me.idMPDPodmiotuRaportujacegoField
            End Get
            Set
                Me.idMPDPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("idMPDPodmiotuRaportujacego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("komunikatTransakcja", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property komunikatTransakcja() As KomunikatTransakcjaZBMT()
            Get
                Return Me.komunikatTransakcjaField
            End Get
            Set
                ' The order of steps matches every other setter: store first, then notify, so
                ' handlers never see the old array.
                Me.komunikatTransakcjaField = value
                Me.RaisePropertyChanged("komunikatTransakcja")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class BladDostepnosci
        Inherits Wyjatek
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/")>  _
    Public Class bladDostepnosci1
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The XmlElement name on the property maps the XML element bladDostepnosci onto this
        ''' suffixed property name. The element name and the property name differ only in that
        ''' suffix.
        ''' </summary>
        Private bladDostepnosci1Field As BladDostepnosci
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("bladDostepnosci", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property bladDostepnosci1() As BladDostepnosci
            Get
                Return Me.bladDostepnosci1Field
            End Get
            Set
                Me.bladDostepnosci1Field = value
                ' The notification uses the property name, bladDostepnosci1, not the XML element
                ' name. Handlers that match on names must use the suffixed form.
                Me.RaisePropertyChanged("bladDostepnosci1")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatPD", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=true)>  _
    Public Class zapiszKomunikatPDInput
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public komunikatPD As KomunikatPDMT
        
        '''<remarks/>
        Public Sub New()
            ' This constructor leaves komunikatPD as Nothing, so the caller must assign the field
            ' before the request is sent.
            MyBase.New
        End Sub
        
        '''<remarks/>
        Public Sub New(ByVal komunikatPD As KomunikatPDMT)
            MyBase.New
            ' The Me qualifier is required because the parameter has the same name as the field.
            ' Without it, the assignment would target the parameter and the field would stay
            ' Nothing.
            Me.komunikatPD = komunikatPD
        End Sub
    End Class
    
End Namespace
