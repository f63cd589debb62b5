' Enumerations that XmlSerializer maps to text values in one XML namespace, and every type carries
' the same XmlType namespace so its values resolve against that schema. A member is written as its
' own name unless an XmlEnum attribute overrides the text. Renaming a plain member such as ZKU
' therefore changes what is sent and read, while reordering members changes only the underlying
' integers. The RodzajPodmiotuRaportujacego types hold overlapping codes: the MT type has all
' five, PDMT only PO and ZBMT only HU and AP. A field typed with a narrower enum cannot carry the
' other codes.
Imports System.Xml.Serialization

Namespace ZSMOPLService
    
    ''' <summary>
    ''' Some members carry XmlEnum text because their XML values are not valid Visual Basic
    ''' identifiers and need a separate name. Here Item0, Item1 and Item2 are written as 0, 1 and 2.
    ''' In RodzajTransObrotuIStanuMT, PM becomes PM+, WM becomes WM-, IR becomes IR+ and IR1 becomes
    ''' IR-. The wire text comes from the attribute and not from the integer, so IR1, with
    ''' underlying value 28, still serializes as IR-. Reading text outside a type's listed values
    ''' makes XmlSerializer throw rather than map it to a default.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0")>  _
    Public Enum czyProduktWydanyZRefundacjaStan
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajPodmiotuRaportujacegoMT
        
        '''<remarks/>
        PO
        
        '''<remarks/>
        HU
        
        '''<remarks/>
        AP
        
        '''<remarks/>
        PA
        
        '''<remarks/>
        PF
        
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajPodmiotuRaportujacegoPDMT
        
        '''<remarks/>
        PO
        
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0")>  _
    Public Enum RodzajPodmiotuRaportujacegoZBMT
        
        '''<remarks/>
        HU
        
        '''<remarks/>
        AP
        
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajTransObrotuIStanuMT
        
        '''<remarks/>
        ZKU
        
        '''<remarks/>
        ZPR
        
        '''<remarks/>
        ZIM
        
        '''<remarks/>
        SPR
        
        '''<remarks/>
        SWY
        
        '''<remarks/>
        SEK
        
        '''<remarks/>
        PKU
        
        '''<remarks/>
        PPR
        
        '''<remarks/>
        PIM
        
        '''<remarks/>
        WPR
        
        '''<remarks/>
        WWY
        
        '''<remarks/>
        WEK
        
        '''<remarks/>
        WZR
        
        '''<remarks/>
        PZR
        
        '''<remarks/>
        MWG
        
        '''<remarks/>
        WWG
        
        '''<remarks/>
        PWY
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("PM+")>  _
        PM
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("WM-")>  _
        WM
        
        '''<remarks/>
        PZO
        
        '''<remarks/>
        WUT
        
        '''<remarks/>
        WUI
        
        '''<remarks/>
        WRO
        
        '''<remarks/>
        WRW
        
        '''<remarks/>
        MWO
        
        '''<remarks/>
        MDO
        
        '''<remarks/>
        IBO
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("IR+")>  _
        IR
        
        '''<remarks/>
        <System.Xml.Serialization.XmlEnumAttribute("IR-")>  _
        IR1
        
    End Enum
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Enum RodzajTransPlanDostawMT
        
        '''<remarks/>
        PL
        
        '''<remarks/>
        WS
        
        '''<remarks/>
        WZ
        
        '''<remarks/>
        ZA
        
    End Enum
    
End Namespace
