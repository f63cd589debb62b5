' Defines XML-serializable data classes for the message service: a wrapper around the
' identifier-creation error, the Wyjatek error record and its derived type, and two
' reporting-party identifiers. Every property keeps its value in a private field, and its setter
' stores the value and then raises PropertyChanged with the property name, so listeners and bound
' controls see each change. The Order values on XmlElementAttribute fix the sequence in which
' XmlSerializer writes child elements and expects them when reading. Unqualified form means those
' child elements carry no namespace. XmlInclude on Wyjatek lets the serializer accept the derived
' error types wherever a Wyjatek is declared.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ZSMOPLService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/")>  _
    Partial Public Class bladTworzeniaIdentyfikatoraKomunikatu1
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the single nested error. Its property is serialized as element
        ''' bladTworzeniaIdentyfikatoraKomunikatu, without the 1 suffix that the class and property
        ''' names carry.
        ''' </summary>
        Private bladTworzeniaIdentyfikatoraKomunikatu1Field As BladTworzeniaIdentyfikatoraKomunikatu
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("bladTworzeniaIdentyfikatoraKomunikatu", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property bladTworzeniaIdentyfikatoraKomunikatu1() As BladTworzeniaIdentyfikatoraKomunikatu
            Get
                Return Me.bladTworzeniaIdentyfikatoraKomunikatu1Field
            End Get
            Set
                ' Stores first and then notifies, so listeners read the new value. The event fires
                ' even when the value is unchanged, since there is no equality check.
                Me.bladTworzeniaIdentyfikatoraKomunikatu1Field = value
                Me.RaisePropertyChanged("bladTworzeniaIdentyfikatoraKomunikatu1")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by the setter with the property name, never with an empty name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the delegate to a local before testing it, so a handler removed between the test
        ''' and the call cannot lead to invoking Nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden delegate field that Visual Basic declares for the
            ' PropertyChanged event.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Partial Public Class BladTworzeniaIdentyfikatoraKomunikatu
        Inherits Wyjatek
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BladDostepnosci)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BladTworzeniaIdentyfikatoraKomunikatu))>  _
    Partial Public Class Wyjatek
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized first, followed by kod, opis and waga in the order their attributes give.
        ''' Input is expected in that same order.
        ''' </summary>
        Private guidField As String
        
        ''' <summary>
        ''' kod and waga are Integers, so a missing element leaves 0, which cannot be told apart
        ''' from a 0 that was sent.
        ''' </summary>
        Private kodField As Integer
        
        Private opisField As String
        
        Private wagaField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property guid() As String
            Get
                Return Me.guidField
            End Get
            Set
                Me.guidField = value
                Me.RaisePropertyChanged("guid")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property kod() As Integer
            Get
                Return Me.kodField
            End Get
            Set
                ' No range check is made: any Integer is accepted and announced.
                Me.kodField = value
                Me.RaisePropertyChanged("kod")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property opis() As String
            Get
                Return Me.opisField
            End Get
            Set
                Me.opisField = value
                Me.RaisePropertyChanged("opis")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property waga() As Integer
            Get
                Return Me.wagaField
            End Get
            Set
                ' Same pattern as kod: store, then notify, with no comparison against the old
                ' value.
                Me.wagaField = value
                Me.RaisePropertyChanged("waga")
            End Set
        End Property
        
        ''' <summary>
        ''' Derived error classes such as BladTworzeniaIdentyfikatoraKomunikatu add no members, so
        ''' they inherit this event and these properties unchanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same local-copy pattern as the wrapper class. Each class keeps its own event, so
            ' listeners attach per instance.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Partial Public Class IdentyfikatorPodmiotuRaportujacegoMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Business identifier text, written as the first child element.
        ''' </summary>
        Private idBiznesowyField As String
        
        ''' <summary>
        ''' Kind of reporting party, typed RodzajPodmiotuRaportujacegoMT. The PDMT class below has
        ''' the same shape but a different kind type, so its values cannot be assigned here.
        ''' </summary>
        Private rodzajPodmiotuRaportujacegoField As RodzajPodmiotuRaportujacegoMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idBiznesowy() As String
            Get
                Return Me.idBiznesowyField
            End Get
            Set
                Me.idBiznesowyField = value
                Me.RaisePropertyChanged("idBiznesowy")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property rodzajPodmiotuRaportujacego() As RodzajPodmiotuRaportujacegoMT
            Get
                Return Me.rodzajPodmiotuRaportujacegoField
            End Get
            Set
                Me.rodzajPodmiotuRaportujacegoField = value
                ' Notifies under the name rodzajPodmiotuRaportujacego, matching the property
                ' rather than the field.
                Me.RaisePropertyChanged("rodzajPodmiotuRaportujacego")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Partial Public Class IdentyfikatorPodmiotuRaportujacegoPDMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same role as in the MT class: the identifier text, serialized first.
        ''' </summary>
        Private idBiznesowyField As String
        
        ''' <summary>
        ''' Typed RodzajPodmiotuRaportujacegoPDMT, which is the only difference from
        ''' IdentyfikatorPodmiotuRaportujacegoMT.
        ''' </summary>
        Private rodzajPodmiotuRaportujacegoField As RodzajPodmiotuRaportujacegoPDMT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property idBiznesowy() As String
            Get
                Return Me.idBiznesowyField
            End Get
            Set
                Me.idBiznesowyField = value
                Me.RaisePropertyChanged("idBiznesowy")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property rodzajPodmiotuRaportujacego() As RodzajPodmiotuRaportujacegoPDMT
            Get
                Return Me.rodzajPodmiotuRaportujacegoField
            End Get
            Set
                Me.rodzajPodmiotuRaportujacegoField = value
                ' The setter raises the event after every assignment, including when the
                ' serializer fills the object during reading.
                Me.RaisePropertyChanged("rodzajPodmiotuRaportujacego")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called only by this class's setters, each passing its own property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Passes this instance as the sender, so one handler can serve several objects.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
