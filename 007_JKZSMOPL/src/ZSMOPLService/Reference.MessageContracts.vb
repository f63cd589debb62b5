Namespace ZSMOPLService

    ''' <summary>
    ''' A position of an OS transaction; sent as the repeated komunikatTransakcjaOSPoz elements.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>
    Public Class KomunikatTransakcjaOSPozMT
        Inherits Object
    End Class

    ''' <summary>
    ''' The MPD identifier of the other party of a transaction.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>
    Public Class IdentyfikatorMPDPodmiotuDrugaStronaMT
        Inherits Object
    End Class

    ''' <summary>
    ''' With IsWrapped set, the request body is a single zapiszKomunikatOS element in the
    ''' obslugakomunikatow namespace that encloses the members below, so the wrapper name and
    ''' namespace must match the operation element the service expects.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatOS", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=True)>
    Public Class zapiszKomunikatOSInput

        ''' <summary>
        ''' When XmlSerializer writes the body, Form Unqualified puts the komunikatOS element in no
        ''' namespace inside the wrapper, despite the Namespace given here; Order 0 makes it the
        ''' first and only body member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public komunikatOS As KomunikatOSMT

    End Class

    ''' <summary>
    ''' This is the response of the same operation: the body arrives inside a
    ''' zapiszKomunikatOSResponse wrapper, and its one member is read back the same unqualified way.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatOSResponse", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=True)>
    Public Class zapiszKomunikatOSOutput

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public identyfikatorKomunikatu As IdentyfikatorKomunikatuMT

    End Class

    ''' <summary>
    ''' This has the same shape as zapiszKomunikatOSOutput and differs only in the wrapper name, so
    ''' a reply is matched to its class by that element name.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="zapiszKomunikatPDResponse", WrapperNamespace:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", IsWrapped:=True)>
    Public Class zapiszKomunikatPDOutput

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/obslugakomunikatow/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public identyfikatorKomunikatu As IdentyfikatorKomunikatuMT

    End Class

End Namespace
