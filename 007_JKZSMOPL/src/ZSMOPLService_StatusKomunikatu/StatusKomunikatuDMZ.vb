' WCF contract with one SOAP operation: callers send a zapytajOStatusKomunikatuInput message and
' receive a zapytajOStatusKomunikatuOutput.
Imports System.ServiceModel

Namespace ZSMOPLService_StatusKomunikatu
    
    ''' <summary>
    ''' Endpoint configuration must reference this ConfigurationName.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://csioz.gov.pl/zsmopl/ws/", ConfigurationName:="ZSMOPLService_StatusKomunikatu.StatusKomunikatuDMZ"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface StatusKomunikatuDMZ
        
        ''' <summary>
        ''' Requests carry the SOAP action zapytajOStatusKomunikatu, ReplyAction * accepts any reply
        ''' action, and faults are read with XmlSerializer.
        ''' </summary>
        <System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="zapytajOStatusKomunikatu", ReplyAction:="*")>  _
        Function zapytajOStatusKomunikatu(ByVal request As zapytajOStatusKomunikatuInput) As zapytajOStatusKomunikatuOutput
    End Interface
    
End Namespace
