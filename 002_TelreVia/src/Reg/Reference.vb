Option Strict On
Option Explicit On


Namespace Reg
    
    ''' <summary>
    ''' Request message for a new serial number. It carries only the body below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class getnewSerialNumberRequest
        
        ''' <summary>
        ''' The contract is not wrapped, so this element sits directly in the SOAP body. Its Name
        ''' and Namespace are what the service matches to the operation, and changing either means
        ''' the call is no longer recognised.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="getnewSerialNumber", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.getnewSerialNumberRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing, so it must be set before the message is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.getnewSerialNumberRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' This namespace must equal the one the service uses for this data contract, or the members
    ''' will not be read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg")>  _
    Public Class getnewSerialNumberRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue off, a Nothing Prefix is left out of the message instead of being
        ''' sent as a nil element. The Order values fix the element sequence as Prefix,
        ''' FirstNumbers, Password, and the service reads them in that sequence, so renumbering
        ''' breaks the exchange.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Prefix As String
        
        ''' <summary>
        ''' This member has no EmitDefaultValue setting, so a zero is still written out. Unlike the
        ''' strings beside it, FirstNumbers always reaches the service.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public FirstNumbers As Integer
        
        ''' <summary>
        ''' As with Prefix, a Nothing Password is omitted from the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Password As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Prefix As String, ByVal FirstNumbers As Integer, ByVal Password As String)
            MyBase.New
            Me.Prefix = Prefix
            Me.FirstNumbers = FirstNumbers
            Me.Password = Password
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for a new serial number. The result is a single string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class getnewSerialNumberResponse
        
        ''' <summary>
        ''' The reply is matched by this element name. If it differs from what the service sends,
        ''' Body is not filled.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="getnewSerialNumberResponse", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.getnewSerialNumberResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.getnewSerialNumberResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class getnewSerialNumberResponseBody
        
        ''' <summary>
        ''' When the service leaves this element out, the field stays Nothing, so callers must check
        ''' it before use.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getnewSerialNumberResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getnewSerialNumberResult As String)
            MyBase.New
            Me.getnewSerialNumberResult = getnewSerialNumberResult
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getnewRegistrationRequest
        
        ''' <summary>
        ''' This element name identifies the registration request to the service.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="getnewRegistration", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.getnewRegistrationRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.getnewRegistrationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class getnewRegistrationResponseBody
        
        ''' <summary>
        ''' Stays Nothing if the service sends no registration.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getnewRegistrationResult As dotbRegistration
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getnewRegistrationResult As dotbRegistration)
            MyBase.New
            Me.getnewRegistrationResult = getnewRegistrationResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for adding a registration.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class adddoRegistrationRequest
        
        ''' <summary>
        ''' Same unwrapped layout as the other requests. The element name identifies the add
        ''' operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="adddoRegistration", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.adddoRegistrationRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.adddoRegistrationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class adddoRegistrationResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="adddoRegistrationResponse", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.adddoRegistrationResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.adddoRegistrationResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class adddoRegistrationResponseBody
        
        ''' <summary>
        ''' Stays Nothing when the response has no result element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public adddoRegistrationResult As dotbRegistration
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal adddoRegistrationResult As dotbRegistration)
            MyBase.New
            Me.adddoRegistrationResult = adddoRegistrationResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for refreshing a license from an existing registration.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class refreshLicenseRequest
        
        ''' <summary>
        ''' The element name identifies the refresh operation to the service.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="refreshLicense", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.refreshLicenseRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.refreshLicenseRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class refreshLicenseRequestBody
        
        ''' <summary>
        ''' Order 0 puts the registration ahead of StrongID. Either member is left out of the
        ''' message when it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public a_obj_Registration As dotbRegistration
        
        ''' <summary>
        ''' A Nothing StrongID is omitted, not sent empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public StrongID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal a_obj_Registration As dotbRegistration, ByVal StrongID As String)
            MyBase.New
            Me.a_obj_Registration = a_obj_Registration
            Me.StrongID = StrongID
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class refreshLicenseResponse
        
        ''' <summary>
        ''' This must match the element name of the service's refresh reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="refreshLicenseResponse", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.refreshLicenseResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.refreshLicenseResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/LIM_LU_REG/reg")>  _
    Public Class refreshLicenseResponseBody
        
        ''' <summary>
        ''' Stays Nothing when the response carries no registration.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public refreshLicenseResult As dotbRegistration
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal refreshLicenseResult As dotbRegistration)
            MyBase.New
            Me.refreshLicenseResult = refreshLicenseResult
        End Sub
    End Class
    
End Namespace
