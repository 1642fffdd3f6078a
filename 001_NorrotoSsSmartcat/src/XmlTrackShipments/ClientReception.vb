' Declares a WCF service contract for one shipment-tracking XML trace operation, formatted as
' RPC-encoded XmlSerializer messages for a SOAP-encoded endpoint.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace XmlTrackShipments
    
    <ServiceContractAttribute(Namespace:="http://203.0.113.10/consistent2/cts", ConfigurationName:="XmlTrackShipments.ClientReception"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
    Public Interface ClientReception
        
        ''' <summary>
        ''' The empty Action sends no specific SOAPAction, and ReplyAction "*" accepts a reply with
        ''' any action.
        ''' </summary>
        <XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, Use:=System.ServiceModel.OperationFormatUse.Encoded),  _
         OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function provideXMLTraceService(ByVal request As provideXMLTraceServiceRequest) As  _
                    provideXMLTraceServiceResponse
    End Interface
    
End Namespace
