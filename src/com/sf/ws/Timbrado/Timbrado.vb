' Defines the data exchanged with a remote stamping and cancellation web service. There are four
' XML-serializable result types and four message contracts. Each batch type (CFDICertificacion,
' CFDICancelacion) carries a top-level status and message plus an array of per-document results
' (CFDIResultadoCertificacion, CFDIResultadoCancelacion). Every property setter in the result
' types stores the new value and then raises PropertyChanged with the property's name. The
' response contracts wrap one of these results in a field named return, and the request contracts
' carry credentials and the document payload in a fixed element order.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace com.sf.ws.Timbrado
    
    ''' <summary>
    ''' Per-document outcome of a certification call. XmlType puts it in the xsd namespace so
    ''' XmlSerializer matches elements of that schema type. The Order values 0 to 9 on its
    ''' properties fix the element sequence the serializer writes and expects, so reordering them
    ''' breaks matching against the service's schema.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.7905"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>  _
    Public Class CFDIResultadoCertificacion
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cadenaOriginalField As String
        
        Private certificadoSATField As String
        
        ''' <summary>
        ''' Holds raw bytes; the XML form is base64 text, decoded and encoded by the serializer
        ''' rather than by this class.
        ''' </summary>
        Private cfdiTimbradoField() As Byte
        
        ''' <summary>
        ''' Nullable so a missing or nil date can be told apart from a real one;
        ''' fechaTimbradoFieldSpecified is tracked separately.
        ''' </summary>
        Private fechaTimbradoField As System.Nullable(Of Date)
        
        Private fechaTimbradoFieldSpecified As Boolean
        
        Private mensajeField As String
        
        Private qrCodeField() As Byte
        
        Private selloSATField As String
        
        Private statusField As Integer
        
        ''' <summary>
        ''' Distinguishes a status of 0 that was sent from a status that was absent, since
        ''' statusField alone reads 0 in both cases.
        ''' </summary>
        Private statusFieldSpecified As Boolean
        
        Private uuidField As String
        
        Private versionTFDField As String
        
        ''' <summary>
        ''' IsNullable makes a Nothing value serialize as an empty element marked xsi:nil="true"
        ''' instead of being left out, and a nil element deserializes back to Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property cadenaOriginal() As String
            Get
                Return Me.cadenaOriginalField
            End Get
            Set
                ' The field is assigned before the event is raised so handlers reading the
                ' property see the new value; the event fires even when the value did not change.
                Me.cadenaOriginalField = value
                Me.RaisePropertyChanged("cadenaOriginal")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property certificadoSAT() As String
            Get
                Return Me.certificadoSATField
            End Get
            Set
                Me.certificadoSATField = value
                Me.RaisePropertyChanged("certificadoSAT")
            End Set
        End Property
        
        ''' <summary>
        ''' base64Binary tells XmlSerializer to write the array as base64 text and decode it on
        ''' read; a Nothing array becomes a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=2)>  _
        Public Property cfdiTimbrado() As Byte()
            Get
                Return Me.cfdiTimbradoField
            End Get
            Set
                ' Stores the caller's array reference as given, so later changes to that array
                ' show through this property without raising PropertyChanged.
                Me.cfdiTimbradoField = value
                Me.RaisePropertyChanged("cfdiTimbrado")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property fechaTimbrado() As System.Nullable(Of Date)
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
                Me.RaisePropertyChanged("fechaTimbrado")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML, but XmlSerializer still reads it by the
        ''' Specified naming rule. When it is False, fechaTimbrado is not written, and on
        ''' deserialization it becomes True only if the element was present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaTimbradoSpecified() As Boolean
            Get
                Return Me.fechaTimbradoFieldSpecified
            End Get
            Set
                Me.fechaTimbradoFieldSpecified = value
                Me.RaisePropertyChanged("fechaTimbradoSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=4)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=5)>  _
        Public Property qrCode() As Byte()
            Get
                Return Me.qrCodeField
            End Get
            Set
                Me.qrCodeField = value
                Me.RaisePropertyChanged("qrCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=6)>  _
        Public Property selloSAT() As String
            Get
                Return Me.selloSATField
            End Get
            Set
                Me.selloSATField = value
                Me.RaisePropertyChanged("selloSAT")
            End Set
        End Property
        
        ''' <summary>
        ''' No IsNullable here because an Integer cannot be Nothing; whether the element appears at
        ''' all is governed by statusSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        ''' <summary>
        ''' Example: a reply without a status element deserializes as status=0 and
        ''' statusSpecified=False, while status 0 sent explicitly gives status=0 and
        ''' statusSpecified=True. Callers must check this flag before trusting a 0. When building an
        ''' object to serialize, setting status alone leaves the element out unless this flag is
        ''' also True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property uuid() As String
            Get
                Return Me.uuidField
            End Get
            Set
                Me.uuidField = value
                Me.RaisePropertyChanged("uuid")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=9)>  _
        Public Property versionTFD() As String
            Get
                Return Me.versionTFDField
            End Get
            Set
                Me.versionTFDField = value
                Me.RaisePropertyChanged("versionTFD")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by every setter; RaiseEvent does nothing when no handler is attached, so setters
        ''' work without subscribers. Protected so a subclass can raise the event for its own
        ''' members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Batch-level certification reply: an overall status and message in front of the individual
    ''' results. Serialization follows the same Order and Specified rules as the per-document type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.7905"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>  _
    Public Class CFDICertificacion
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private mensajeField As String
        
        Private resultadosField() As CFDIResultadoCertificacion
        
        Private statusField As Integer
        
        Private statusFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlElement on an array writes each item as its own sibling resultados element, with no
        ''' enclosing array element. Deserialization gathers consecutive resultados elements back
        ''' into this array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("resultados", IsNullable:=true, Order:=1)>  _
        Public Property resultados() As CFDIResultadoCertificacion()
            Get
                Return Me.resultadosField
            End Get
            Set
                Me.resultadosField = value
                Me.RaisePropertyChanged("resultados")
            End Set
        End Property
        
        ''' <summary>
        ''' Ordered after resultados, so status is expected after all the result elements in the
        ''' XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Per-document outcome of a cancellation, with a numeric status and a separate string
    ''' statusUUID, plus the uuid it refers to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.7905"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>  _
    Public Class CFDIResultadoCancelacion
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private mensajeField As String
        
        Private statusField As Integer
        
        Private statusFieldSpecified As Boolean
        
        ''' <summary>
        ''' A string, kept apart from the integer status; the two are serialized as distinct
        ''' elements at Order 2 and Order 1.
        ''' </summary>
        Private statusUUIDField As String
        
        Private uuidField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=2)>  _
        Public Property statusUUID() As String
            Get
                Return Me.statusUUIDField
            End Get
            Set
                Me.statusUUIDField = value
                Me.RaisePropertyChanged("statusUUID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=3)>  _
        Public Property uuid() As String
            Get
                Return Me.uuidField
            End Get
            Set
                Me.uuidField = value
                Me.RaisePropertyChanged("uuid")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Batch-level cancellation reply with the same shape as CFDICertificacion, but its resultados
    ''' array holds CFDIResultadoCancelacion items.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.7905"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>  _
    Public Class CFDICancelacion
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private mensajeField As String
        
        Private resultadosField() As CFDIResultadoCancelacion
        
        Private statusField As Integer
        
        Private statusFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
                Me.RaisePropertyChanged("mensaje")
            End Set
        End Property
        
        ''' <summary>
        ''' Same flat sibling-element layout as CFDICertificacion.resultados, so both batch types
        ''' share one structure apart from the item type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("resultados", IsNullable:=true, Order:=1)>  _
        Public Property resultados() As CFDIResultadoCancelacion()
            Get
                Return Me.resultadosField
            End Get
            Set
                Me.resultadosField = value
                Me.RaisePropertyChanged("resultados")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

#Region " "
    ''' <summary>
    ''' IsWrapped makes the message body a single cancelarPorNotaCreditoResponse element in the
    ''' service namespace, with members inside it in Order sequence. Its return holds a
    ''' CFDIResultadoCertificacion rather than a cancellation type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarPorNotaCreditoResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)> _
    Public Class cancelarPorNotaCreditoResponse

        ''' <summary>
        ''' The brackets escape the VB keyword so the member, and its XML element, can be named
        ''' return.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public [return] As CFDIResultadoCertificacion

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Lets a reply be built with its result in one step; the parameterless constructor leaves
        ''' return as Nothing, which IsNullable serializes as nil.
        ''' </summary>
        Public Sub New([return] As CFDIResultadoCertificacion)
            MyBase.New()
            Me.return = [return]
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped reply for a cancellation; its return carries the whole CFDICancelacion batch, not a
    ''' single per-document result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)> _
    Public Class cancelarResponse

        ''' <summary>
        ''' The attribute order in this list differs from the other contracts but has no effect;
        ''' only the Order values fix element sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True), _
        System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0)> _
        Public [return] As CFDICancelacion

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New([return] As CFDICancelacion)
            MyBase.New()
            Me.return = [return]
        End Sub
    End Class

    ''' <summary>
    ''' The wrapper element is named enviarSolicitudCancelacion without the Request suffix, so the
    ''' class name itself never appears in the message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ServiceModel.MessageContractAttribute(WrapperName:="enviarSolicitudCancelacion", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)> _
    Public Class enviarSolicitudCancelacionRequest

        ''' <summary>
        ''' Credentials travel as the first two body elements, Order 0 and 1, ahead of the payload.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public usuario As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=1), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public password As String

        ''' <summary>
        ''' Sent as base64 text encoded by the serializer from these bytes; a Nothing array is sent
        ''' as a nil element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=2), _
        System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=True)> _
        Public solicitudCancelacion() As Byte

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Parameters follow the same order as the members' Order values, matching the element
        ''' order in the message.
        ''' </summary>
        Public Sub New(usuario As String, password As String, solicitudCancelacion() As Byte)
            MyBase.New()
            Me.usuario = usuario
            Me.password = password
            Me.solicitudCancelacion = solicitudCancelacion
        End Sub
    End Class

    ''' <summary>
    ''' Request for stamping a document supplied as base64 text, wrapped in a timbrarBase64 element
    ''' in the service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ServiceModel.MessageContractAttribute(WrapperName:="timbrarBase64", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)> _
    Public Class timbrarBase64Request

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public usuario As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=1), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public password As String

        ''' <summary>
        ''' A String, not a byte array, so the caller must supply already-encoded base64 text; the
        ''' serializer writes it unchanged, unlike solicitudCancelacion.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=2), _
        System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public cfdiBase64 As String

        ''' <summary>
        ''' A Boolean with no IsNullable and no Specified partner, so it is always written, as False
        ''' when never set.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=3)> _
        Public zip As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(usuario As String, password As String, cfdiBase64 As String, zip As Boolean)
            MyBase.New()
            Me.usuario = usuario
            Me.password = password
            Me.cfdiBase64 = cfdiBase64
            Me.zip = zip
        End Sub
    End Class
#End Region
End Namespace
