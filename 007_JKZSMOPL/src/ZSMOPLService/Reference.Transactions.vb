' Defines the XML message types for transaction reports in the mt namespace, shaped so that
' XmlSerializer can write and read them as schema-ordered elements. KomunikatTransakcjaMT is the
' shared base: its two elements are written first, and then the elements of whichever subclass
' (OSMT, PDMT or ZBMT) the instance really is. PDMT carries repeated KomunikatTransakcjaPDPlanMT
' rows, and OSMT carries repeated position items and an identifier object. Every property setter
' stores its value first and then raises PropertyChanged with the property's own name, so UI
' bindings and other listeners see each change.
Namespace ZSMOPLService

    ''' <summary>
    ''' Holds one plan row inside a KomunikatTransakcjaPDMT message. It has three integer-typed
    ''' elements and is serialized as a repeated child of that message, not on its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatTransakcjaPDPlanMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The integer-typed values are held as String, so the application must supply digits as
        ''' text, and no numeric range is imposed here.
        ''' </summary>
        Private rokField As String

        Private tydzienField As String

        Private wielkoscField As String

        ''' <summary>
        ''' DataType "integer" names the schema type, while the CLR type stays String, which fits
        ''' the unbounded size of xs:integer. For example, assigning "12" writes an element with the
        ''' text 12.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=0)>  _
        Public Property rok() As String
            Get
                Return Me.rokField
            End Get
            Set
                Me.rokField = value
                ' The notification comes after the store, so a handler that reads the property
                ' back gets the new value. It fires on every set, even when the value is
                ' unchanged.
                Me.RaisePropertyChanged("rok")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=1)>  _
        Public Property tydzien() As String
            Get
                Return Me.tydzienField
            End Get
            Set
                Me.tydzienField = value
                Me.RaisePropertyChanged("tydzien")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=2)>  _
        Public Property wielkosc() As String
            Get
                Return Me.wielkoscField
            End Get
            Set
                Me.wielkoscField = value
                Me.RaisePropertyChanged("wielkosc")
            End Set
        End Property

        ''' <summary>
        ''' If no handler is attached, RaiseEvent in Visual Basic does nothing, so setters can be
        ''' called before anyone subscribes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The propertyName must match the property's name exactly, because binding listeners
        ''' compare it to choose which value to refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Base for the three message variants. The XmlInclude list tells XmlSerializer about OSMT,
    ''' ZBMT and PDMT, so an instance held through a KomunikatTransakcjaMT reference or array is
    ''' written with an xsi:type marker and read back as the right subclass. A new subclass must be
    ''' added to this list, or serializing it through the base type fails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatTransakcjaZBMT)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatTransakcjaOSMT)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(KomunikatTransakcjaPDMT)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatTransakcjaMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A Date value type with no matching Specified flag is always written. If it is never
        ''' assigned, it goes out as DateTime.MinValue rather than being omitted.
        ''' </summary>
        Private dataCzasTransakcjiField As Date

        Private lpField As String

        ''' <summary>
        ''' Once one member of a type uses Order, XmlSerializer requires Order on every element
        ''' member of that type, so any property added here needs its own Order value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property dataCzasTransakcji() As Date
            Get
                Return Me.dataCzasTransakcjiField
            End Get
            Set
                Me.dataCzasTransakcjiField = value
                Me.RaisePropertyChanged("dataCzasTransakcji")
            End Set
        End Property

        ''' <summary>
        ''' Stored as text but declared as xs:integer, in the same way as the plan row values.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=1)>  _
        Public Property lp() As String
            Get
                Return Me.lpField
            End Get
            Set
                Me.lpField = value
                Me.RaisePropertyChanged("lp")
            End Set
        End Property

        ''' <summary>
        ''' The subclasses declare no event of their own: their setters raise this one through the
        ''' protected RaisePropertyChanged below.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Carries the details of one transaction, the other party and the related documents, with its
    ''' items in komunikatTransakcjaOSPoz. Its elements follow dataCzasTransakcji and lp from the
    ''' base class in the serialized output.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatTransakcjaOSMT
        Inherits KomunikatTransakcjaMT

        Private adresPodmDrugaStronaField As String

        Private czyTransakcjaJestKorektaField As String

        Private dataDokKorygowanegoField As Date

        ''' <summary>
        ''' Companion flag for dataDokKorygowanegoField. XmlSerializer checks it to decide whether
        ''' the optional date element appears at all.
        ''' </summary>
        Private dataDokKorygowanegoFieldSpecified As Boolean

        Private idBiznesowyPodmDrugaStronaField As String

        Private idMPDPodmDrugaStronaField As IdentyfikatorMPDPodmiotuDrugaStronaMT

        Private krajPodmDrugaStronaField As String

        Private nazwaPodmDrugaStronaField As String

        Private nrDokKorygowanegoField As String

        ''' <summary>
        ''' Array fields start as Nothing. A Nothing or empty array produces no elements, and a
        ''' reader receives Nothing when none are present.
        ''' </summary>
        Private nrDokSprzZakRefDokMagField() As String

        Private nrDokZewnetrznegoField As String

        Private nrDokZrodlField As String

        Private nrEReceptyField As String

        Private podstawaWydaniaLekuField As PodstawaWydaniaLekuMT

        Private podstawaWydaniaLekuFieldSpecified As Boolean

        Private przyczynaRoznicyInwentaryzacyjnejField As String

        Private rodzajDokZrodlSprzField As RodzajDokZrodlSprzMT

        Private rodzajDokZrodlSprzFieldSpecified As Boolean

        Private rodzajPodmDrugaStronaField As String

        Private rodzajTransakcjiField As RodzajTransObrotuIStanuMT

        Private komunikatTransakcjaOSPozField() As KomunikatTransakcjaOSPozMT

        ''' <summary>
        ''' The Order numbers restart at 0 here because they rank members only within this class.
        ''' The serializer writes all base-class elements before any of these.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property adresPodmDrugaStrona() As String
            Get
                Return Me.adresPodmDrugaStronaField
            End Get
            Set
                Me.adresPodmDrugaStronaField = value
                Me.RaisePropertyChanged("adresPodmDrugaStrona")
            End Set
        End Property

        ''' <summary>
        ''' Despite the yes/no reading a name might suggest, this is an integer-typed string, so
        ''' callers pass digit text, not a Boolean.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=1)>  _
        Public Property czyTransakcjaJestKorekta() As String
            Get
                Return Me.czyTransakcjaJestKorektaField
            End Get
            Set
                Me.czyTransakcjaJestKorektaField = value
                Me.RaisePropertyChanged("czyTransakcjaJestKorekta")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property dataDokKorygowanego() As Date
            Get
                Return Me.dataDokKorygowanegoField
            End Get
            Set
                Me.dataDokKorygowanegoField = value
                Me.RaisePropertyChanged("dataDokKorygowanego")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. Setting dataDokKorygowanego alone is not
        ''' enough: unless this is True, the date is dropped on write. On read, the serializer sets
        ''' it True when the element is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dataDokKorygowanegoSpecified() As Boolean
            Get
                Return Me.dataDokKorygowanegoFieldSpecified
            End Get
            Set
                Me.dataDokKorygowanegoFieldSpecified = value
                Me.RaisePropertyChanged("dataDokKorygowanegoSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property idBiznesowyPodmDrugaStrona() As String
            Get
                Return Me.idBiznesowyPodmDrugaStronaField
            End Get
            Set
                Me.idBiznesowyPodmDrugaStronaField = value
                Me.RaisePropertyChanged("idBiznesowyPodmDrugaStrona")
            End Set
        End Property

        ''' <summary>
        ''' Holds a nested object written as a child element. When it is Nothing, the element is
        ''' left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property idMPDPodmDrugaStrona() As IdentyfikatorMPDPodmiotuDrugaStronaMT
            Get
                Return Me.idMPDPodmDrugaStronaField
            End Get
            Set
                Me.idMPDPodmDrugaStronaField = value
                Me.RaisePropertyChanged("idMPDPodmDrugaStrona")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
        Public Property krajPodmDrugaStrona() As String
            Get
                Return Me.krajPodmDrugaStronaField
            End Get
            Set
                Me.krajPodmDrugaStronaField = value
                Me.RaisePropertyChanged("krajPodmDrugaStrona")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property nazwaPodmDrugaStrona() As String
            Get
                Return Me.nazwaPodmDrugaStronaField
            End Get
            Set
                Me.nazwaPodmDrugaStronaField = value
                Me.RaisePropertyChanged("nazwaPodmDrugaStrona")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property nrDokKorygowanego() As String
            Get
                Return Me.nrDokKorygowanegoField
            End Get
            Set
                Me.nrDokKorygowanegoField = value
                Me.RaisePropertyChanged("nrDokKorygowanego")
            End Set
        End Property

        ''' <summary>
        ''' XmlElementAttribute on an array, with no XmlArray wrapper, writes each string as a
        ''' sibling nrDokSprzZakRefDokMag element directly inside this message. Three entries give
        ''' three same-named elements in a row between nrDokKorygowanego and nrDokZewnetrznego.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("nrDokSprzZakRefDokMag", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
        Public Property nrDokSprzZakRefDokMag() As String()
            Get
                Return Me.nrDokSprzZakRefDokMagField
            End Get
            Set
                Me.nrDokSprzZakRefDokMagField = value
                Me.RaisePropertyChanged("nrDokSprzZakRefDokMag")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)>  _
        Public Property nrDokZewnetrznego() As String
            Get
                Return Me.nrDokZewnetrznegoField
            End Get
            Set
                Me.nrDokZewnetrznegoField = value
                Me.RaisePropertyChanged("nrDokZewnetrznego")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=10)>  _
        Public Property nrDokZrodl() As String
            Get
                Return Me.nrDokZrodlField
            End Get
            Set
                Me.nrDokZrodlField = value
                Me.RaisePropertyChanged("nrDokZrodl")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)>  _
        Public Property nrERecepty() As String
            Get
                Return Me.nrEReceptyField
            End Get
            Set
                Me.nrEReceptyField = value
                Me.RaisePropertyChanged("nrERecepty")
            End Set
        End Property

        ''' <summary>
        ''' An enum-typed optional element. Like the dates, it is written only when
        ''' podstawaWydaniaLekuSpecified is True, because an enum value cannot be Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)>  _
        Public Property podstawaWydaniaLeku() As PodstawaWydaniaLekuMT
            Get
                Return Me.podstawaWydaniaLekuField
            End Get
            Set
                Me.podstawaWydaniaLekuField = value
                Me.RaisePropertyChanged("podstawaWydaniaLeku")
            End Set
        End Property

        ''' <summary>
        ''' This must be set together with podstawaWydaniaLeku when building a message, and checked
        ''' before trusting that value after reading one.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property podstawaWydaniaLekuSpecified() As Boolean
            Get
                Return Me.podstawaWydaniaLekuFieldSpecified
            End Get
            Set
                Me.podstawaWydaniaLekuFieldSpecified = value
                Me.RaisePropertyChanged("podstawaWydaniaLekuSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=13)>  _
        Public Property przyczynaRoznicyInwentaryzacyjnej() As String
            Get
                Return Me.przyczynaRoznicyInwentaryzacyjnejField
            End Get
            Set
                Me.przyczynaRoznicyInwentaryzacyjnejField = value
                Me.RaisePropertyChanged("przyczynaRoznicyInwentaryzacyjnej")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=14)>  _
        Public Property rodzajDokZrodlSprz() As RodzajDokZrodlSprzMT
            Get
                Return Me.rodzajDokZrodlSprzField
            End Get
            Set
                Me.rodzajDokZrodlSprzField = value
                Me.RaisePropertyChanged("rodzajDokZrodlSprz")
            End Set
        End Property

        ''' <summary>
        ''' Controls whether rodzajDokZrodlSprz is emitted, following the same rules as the other
        ''' Specified flags.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property rodzajDokZrodlSprzSpecified() As Boolean
            Get
                Return Me.rodzajDokZrodlSprzFieldSpecified
            End Get
            Set
                Me.rodzajDokZrodlSprzFieldSpecified = value
                Me.RaisePropertyChanged("rodzajDokZrodlSprzSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=15)>  _
        Public Property rodzajPodmDrugaStrona() As String
            Get
                Return Me.rodzajPodmDrugaStronaField
            End Get
            Set
                Me.rodzajPodmDrugaStronaField = value
                Me.RaisePropertyChanged("rodzajPodmDrugaStrona")
            End Set
        End Property

        ''' <summary>
        ''' Unlike the optional enums, this has no Specified flag, so it is always written, even
        ''' when left at its default.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=16)>  _
        Public Property rodzajTransakcji() As RodzajTransObrotuIStanuMT
            Get
                Return Me.rodzajTransakcjiField
            End Get
            Set
                Me.rodzajTransakcjiField = value
                Me.RaisePropertyChanged("rodzajTransakcji")
            End Set
        End Property

        ''' <summary>
        ''' The item rows are written as repeated komunikatTransakcjaOSPoz elements, and they come
        ''' last in this message because of Order 17.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("komunikatTransakcjaOSPoz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=17)>  _
        Public Property komunikatTransakcjaOSPoz() As KomunikatTransakcjaOSPozMT()
            Get
                Return Me.komunikatTransakcjaOSPozField
            End Get
            Set
                Me.komunikatTransakcjaOSPozField = value
                Me.RaisePropertyChanged("komunikatTransakcjaOSPoz")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A message variant that carries a period with start and end dates, an EAN code, its own kind
    ''' value and a series of plan rows. Its rodzajTransakcji uses a different enum type than OSMT's
    ''' property of the same name. The two do not clash, because the base class declares neither.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatTransakcjaPDMT
        Inherits KomunikatTransakcjaMT

        Private dataKoncowaField As Date

        Private dataKoncowaFieldSpecified As Boolean

        Private dataPoczatkowaField As Date

        Private kodEANField As String

        Private rodzajTransakcjiField As RodzajTransPlanDostawMT

        Private uzasadnWstrzymZakonczField As String

        Private komunikatTransakcjaPDPlanField() As KomunikatTransakcjaPDPlanMT

        ''' <summary>
        ''' DataType "date" makes the serializer write only the calendar date, so any time-of-day
        ''' part of the value is lost on the way out. It is also lost on the round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=0)>  _
        Public Property dataKoncowa() As Date
            Get
                Return Me.dataKoncowaField
            End Get
            Set
                Me.dataKoncowaField = value
                Me.RaisePropertyChanged("dataKoncowa")
            End Set
        End Property

        ''' <summary>
        ''' dataKoncowa is optional. A message with only a start date leaves this False, and the end
        ''' date element is then omitted whatever dataKoncowa holds.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dataKoncowaSpecified() As Boolean
            Get
                Return Me.dataKoncowaFieldSpecified
            End Get
            Set
                Me.dataKoncowaFieldSpecified = value
                Me.RaisePropertyChanged("dataKoncowaSpecified")
            End Set
        End Property

        ''' <summary>
        ''' dataPoczatkowa has no Specified flag, so it is always written. An unassigned value goes
        ''' out as DateTime.MinValue's date.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=1)>  _
        Public Property dataPoczatkowa() As Date
            Get
                Return Me.dataPoczatkowaField
            End Get
            Set
                Me.dataPoczatkowaField = value
                Me.RaisePropertyChanged("dataPoczatkowa")
            End Set
        End Property

        ''' <summary>
        ''' A plain string with no DataType, so it is written exactly as given, including any
        ''' leading zeros.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property kodEAN() As String
            Get
                Return Me.kodEANField
            End Get
            Set
                Me.kodEANField = value
                Me.RaisePropertyChanged("kodEAN")
            End Set
        End Property

        ''' <summary>
        ''' An enum type that is separate from OSMT's rodzajTransakcji, and it is always serialized
        ''' because it has no Specified flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property rodzajTransakcji() As RodzajTransPlanDostawMT
            Get
                Return Me.rodzajTransakcjiField
            End Get
            Set
                Me.rodzajTransakcjiField = value
                Me.RaisePropertyChanged("rodzajTransakcji")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property uzasadnWstrzymZakoncz() As String
            Get
                Return Me.uzasadnWstrzymZakonczField
            End Get
            Set
                Me.uzasadnWstrzymZakonczField = value
                Me.RaisePropertyChanged("uzasadnWstrzymZakoncz")
            End Set
        End Property

        ''' <summary>
        ''' Each KomunikatTransakcjaPDPlanMT becomes a komunikatTransakcjaPDPlan element after
        ''' uzasadnWstrzymZakoncz. For example, two rows with tydzien "12" and "13" produce two
        ''' consecutive elements, each holding rok, tydzien and wielkosc in that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("komunikatTransakcjaPDPlan", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
        Public Property komunikatTransakcjaPDPlan() As KomunikatTransakcjaPDPlanMT()
            Get
                Return Me.komunikatTransakcjaPDPlanField
            End Get
            Set
                Me.komunikatTransakcjaPDPlanField = value
                Me.RaisePropertyChanged("komunikatTransakcjaPDPlan")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The smallest variant: after the base dataCzasTransakcji and lp, it adds only kodEAN and
    ''' liczbaBraku.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class KomunikatTransakcjaZBMT
        Inherits KomunikatTransakcjaMT

        Private kodEANField As String

        Private liczbaBrakuField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property kodEAN() As String
            Get
                Return Me.kodEANField
            End Get
            Set
                Me.kodEANField = value
                Me.RaisePropertyChanged("kodEAN")
            End Set
        End Property

        ''' <summary>
        ''' Integer-typed text, like lp, so a count such as 40 is assigned as "40".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=1)>  _
        Public Property liczbaBraku() As String
            Get
                Return Me.liczbaBrakuField
            End Get
            Set
                Me.liczbaBrakuField = value
                Me.RaisePropertyChanged("liczbaBraku")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A standalone identifier made of a business id and a subject kind. It has its own
    ''' PropertyChanged event, because it does not derive from the message base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/mt/")>  _
    Public Class IdentyfikatorMPDPodmiotuMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private idBiznesowyField As String

        Private rodzajMPDPodmiotuRaportujacegoField As RodzajMPDPodmiotuMT

        ''' <summary>
        ''' idBiznesowy is declared xs:integer, unlike the plain-string idBiznesowyPodmDrugaStrona
        ''' in OSMT, so only digit text fits the schema type here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer", Order:=0)>  _
        Public Property idBiznesowy() As String
            Get
                Return Me.idBiznesowyField
            End Get
            Set
                Me.idBiznesowyField = value
                Me.RaisePropertyChanged("idBiznesowy")
            End Set
        End Property

        ''' <summary>
        ''' An enum element with no Specified flag, so it is always written once this object is
        ''' serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property rodzajMPDPodmiotuRaportujacego() As RodzajMPDPodmiotuMT
            Get
                Return Me.rodzajMPDPodmiotuRaportujacegoField
            End Get
            Set
                Me.rodzajMPDPodmiotuRaportujacegoField = value
                Me.RaisePropertyChanged("rodzajMPDPodmiotuRaportujacego")
            End Set
        End Property

        ''' <summary>
        ''' Declared separately from the event in KomunikatTransakcjaMT, so handlers must subscribe
        ''' to this instance directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Kept Protected to match the pattern of the other types, so a subclass would raise
        ''' notifications through it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
