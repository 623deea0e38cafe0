' Declares the SOAP service contract that WCF uses to build a client proxy for a remote stamping
' and cancellation service. Each of the seven operations sends one typed request message and waits
' for its matching response. WCF routes and correlates those messages by the Action and
' ReplyAction strings, so those strings must match what the service expects.
Imports System.Xml.Serialization

Namespace com.sf.ws.Timbrado
    
    ''' <summary>
    ''' Namespace sets the XML namespace of the messages. ConfigurationName is the contract name
    ''' that a client endpoint in the application config must use. The concatenation only splits
    ''' that one name across two lines.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://timbrado.ws.cfdi.solucionfactible.com", ConfigurationName:="com.sf.ws.Tim"& _ 
        "brado.TimbradoPortType")>  _
    Public Interface TimbradoPortType
        
        ''' <summary>
        ''' XmlSerializerFormat makes WCF use XmlSerializer instead of DataContractSerializer for
        ''' the request and response types. MessageParameter names the result element "return".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarPorNotaCredito", ReplyAction:="urn:cancelarPorNotaCreditoResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function cancelarPorNotaCredito(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.cancelarPorNotaCreditoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.cancelarPorNotaCreditoResponse
        
        ''' <summary>
        ''' Like every operation here, the reply action is the request action with "Response"
        ''' appended.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarViaCSDAlmacenado", ReplyAction:="urn:cancelarViaCSDAlmacenadoResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function cancelarViaCSDAlmacenado(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.cancelarViaCSDAlmacenadoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.cancelarViaCSDAlmacenadoResponse
        
        ''' <summary>
        ''' Changing the urn:cancelar action would stop the service from recognising this request,
        ''' even if the method name stays the same.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelar", ReplyAction:="urn:cancelarResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function cancelar(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.cancelarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.cancelarResponse
        
        ''' <summary>
        ''' The request and response wrapper classes carry the message body.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:enviarSolicitudCancelacion", ReplyAction:="urn:enviarSolicitudCancelacionResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function enviarSolicitudCancelacion(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.enviarSolicitudCancelacionRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.enviarSolicitudCancelacionResponse
        
        ''' <summary>
        ''' This is a separate action from urn:timbrar below, so each call is routed independently.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrarBase64", ReplyAction:="urn:timbrarBase64Response"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function timbrarBase64(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.timbrarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.timbrarBase64Response
        
        ''' <summary>
        ''' The method blocks until a reply arrives or the binding's timeout ends the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrar", ReplyAction:="urn:timbrarResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function timbrar(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.timbrarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.timbrarResponse
        
        ''' <summary>
        ''' This call pairs with urn:cancelarBase64Response, following the same pattern as the other
        ''' six operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarBase64", ReplyAction:="urn:cancelarBase64Response"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function cancelarBase64(ByVal request As FacturacionWeb.com.sf.ws.Timbrado.cancelarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> FacturacionWeb.com.sf.ws.Timbrado.cancelarBase64Response
    End Interface
    
End Namespace
