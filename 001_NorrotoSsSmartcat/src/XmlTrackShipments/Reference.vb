' Provides a client for a SOAP tracking service whose single operation takes an XML request string
' and returns an XML response string. The request and response classes carry those strings as
' message bodies, and ClientReceptionClient sends them over a ClientBase channel. Its string
' overload packs, sends and unpacks in one call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace XmlTrackShipments
    
    ''' <summary>
    ''' A wrapped request message: the wrapper element and namespace come from the attribute, and
    ''' the XML text is its only body part.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="provideXMLTraceService", WrapperNamespace:="http://ct", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class provideXMLTraceServiceRequest
        
        ''' <summary>
        ''' Order 0 with an empty namespace places requestXML as the first, unqualified child of the
        ''' wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public requestXML As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal requestXML As String)
            MyBase.New
            Me.requestXML = requestXML
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="provideXMLTraceServiceResponse", WrapperNamespace:="http://10.208.22.160/consistent2/cts", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class provideXMLTraceServiceResponse
        
        ''' <summary>
        ''' The service's answer arrives as a plain string in this single body part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public provideXMLTraceServiceReturn As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal provideXMLTraceServiceReturn As String)
            MyBase.New
            Me.provideXMLTraceServiceReturn = provideXMLTraceServiceReturn
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ClientReceptionClient
        Inherits System.ServiceModel.ClientBase(Of Norroto.Ss.Smartcat.XmlTrackShipments.ClientReception)
        Implements Norroto.Ss.Smartcat.XmlTrackShipments.ClientReception
        
        ''' <summary>
        ''' The constructors pass endpoint configuration, or a binding and address, straight to
        ''' ClientBase; the parameterless one relies on the configuration file holding exactly one
        ''' matching endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' An explicit contract implementation hidden from IntelliSense; it forwards the message
        ''' object to the channel that ClientBase creates.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function XmlTrackShipments_ClientReception_provideXMLTraceService(ByVal request As Norroto.Ss.Smartcat.XmlTrackShipments.provideXMLTraceServiceRequest) As Norroto.Ss.Smartcat.XmlTrackShipments.provideXMLTraceServiceResponse Implements Norroto.Ss.Smartcat.XmlTrackShipments.ClientReception.provideXMLTraceService
            Return MyBase.Channel.provideXMLTraceService(request)
        End Function
        
        ''' <summary>
        ''' A convenience overload for callers that only have the XML text.
        ''' </summary>
        Public Function provideXMLTraceService(ByVal requestXML As String) As String
            Dim inValue As Norroto.Ss.Smartcat.XmlTrackShipments.provideXMLTraceServiceRequest = New Norroto.Ss.Smartcat.XmlTrackShipments.provideXMLTraceServiceRequest()
            inValue.requestXML = requestXML
            ' Casting to the contract interface routes the call through the explicit
            ' implementation above, which sends it on the channel; a service fault or transport
            ' error comes back here as an exception.
            Dim retVal As Norroto.Ss.Smartcat.XmlTrackShipments.provideXMLTraceServiceResponse = CType(Me,Norroto.Ss.Smartcat.XmlTrackShipments.ClientReception).provideXMLTraceService(inValue)
            Return retVal.provideXMLTraceServiceReturn
        End Function
    End Class
        
End Namespace
