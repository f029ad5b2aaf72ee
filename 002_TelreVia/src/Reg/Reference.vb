Option Strict On
Option Explicit On


Namespace Reg
    
    ''' <summary>
    ''' One registration as the service keeps it (tbRegistration). Dates travel as text, "dd,MM,yyyy".
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="dotbRegistration", [Namespace]:="http://tempuri.org/LIM_LU_REG/reg")>  _
    Partial Public Class dotbRegistration
        ''' <summary>
        ''' Members marked IsRequired must be present in every incoming registration, or
        ''' DataContractSerializer throws a SerializationException while reading it.
        ''' EmitDefaultValue keeps its default of true on them, so they are always written, even at
        ''' zero. A new registration whose RegistrationIDP was never set therefore reaches the
        ''' service with RegistrationIDP 0. The Order values 0 to 29 fix the element sequence on the
        ''' wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)> Public RegistrationIDP As Integer
        ''' <summary>
        ''' Type is a Byte, so only values from 0 to 255 fit. Because it is required, an unset Type
        ''' is still sent as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)> Public Type As Byte
        ''' <summary>
        ''' Only Nothing counts as the default for a String. An empty string "" is still written as
        ''' an empty element, while a Nothing Name is left out. The same holds for every string
        ''' member of this class down to LicenseCode.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)> Public Name As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)> Public Company As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)> Public Add1 As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)> Public Add2 As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)> Public City As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)> Public State As String
        ''' <summary>
        ''' PIN is held as text, so any leading zeros in the value survive the round trip unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)> Public PIN As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)> Public Country As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)> Public Tel As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=11)> Public Fax As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=12)> Public Email As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=13)> Public WWW As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=14)> Public Remarks As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=15)> Public ProductCode As String
        ''' <summary>
        ''' RegistrationDate is a Date, not text, unlike InstallationDate and ExpiryDate. It is
        ''' required, so an unset value goes out as the Date default instead of being omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=16)> Public RegistrationDate As Date
        ''' <summary>
        ''' InstallationDate is a plain String. The serializer passes along whatever text it holds
        ''' and checks no date format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=17)> Public InstallationDate As String
        ''' <summary>
        ''' NumberOfUsers is a Short, so it is limited to -32768 through 32767. Zero is still sent,
        ''' because the member is required.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=18)> Public NumberOfUsers As Short
        ''' <summary>
        ''' ExpiryDate is free text like InstallationDate. A Nothing value drops the element, and an
        ''' empty string sends it empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=19)> Public ExpiryDate As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=20)> Public ComputerName As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)> Public ProcessorID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=22)> Public WindowsSerialNumber As String
        ''' <summary>
        ''' When LicenseCode is Nothing, the element is left out of the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=23)> Public LicenseCode As String
        ''' <summary>
        ''' Status, Subscription and LiveUpdatePDF are required Bytes. Each is written even when it
        ''' is 0, and each must appear in any registration the client reads.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=24)> Public Status As Byte
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=25)> Public Subscription As Byte
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=26)> Public LiveUpdatePDF As Byte
        ''' <summary>
        ''' ApplicationMajor is a Short, while ApplicationMinor is a Byte. The minor part therefore
        ''' cannot exceed 255.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=27)> Public ApplicationMajor As Short
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=28)> Public ApplicationMinor As Byte
        ''' <summary>
        ''' Re_Registration is required, so False is sent explicitly rather than omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=29)> Public Re_Registration As Boolean
    End Class
    
    ''' <summary>
    ''' The four operations are declared here, and each takes exactly one request message and
    ''' returns one response message. regSoapClient implements this interface, and its Channel
    ''' property reaches the service through it. ConfigurationName is the contract name that a
    ''' client endpoint in the configuration file has to name, or the configuration-based
    ''' constructors of regSoapClient cannot find that endpoint.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://tempuri.org/LIM_LU_REG/reg", ConfigurationName:="Reg.regSoap")>  _
    Public Interface regSoap
        
        ''' <summary>
        ''' The Action string goes out as the SOAP action of the request. ReplyAction "*" lets any
        ''' reply action be accepted for this operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LIM_LU_REG/reg/getnewSerialNumber", ReplyAction:="*")>  _
        Function getnewSerialNumber(ByVal request As TelreVia.Reg.getnewSerialNumberRequest) As TelreVia.Reg.getnewSerialNumberResponse
        
        ''' <summary>
        ''' The request carries the three credential strings, and the response carries one
        ''' dotbRegistration, or Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LIM_LU_REG/reg/getnewRegistration", ReplyAction:="*")>  _
        Function getnewRegistration(ByVal request As TelreVia.Reg.getnewRegistrationRequest) As TelreVia.Reg.getnewRegistrationResponse
        
        ''' <summary>
        ''' The request sends a full registration with the same three credential strings. The reply
        ''' returns a registration.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LIM_LU_REG/reg/adddoRegistration", ReplyAction:="*")>  _
        Function adddoRegistration(ByVal request As TelreVia.Reg.adddoRegistrationRequest) As TelreVia.Reg.adddoRegistrationResponse
        
        ''' <summary>
        ''' The request sends a registration together with StrongID only, with no user name or
        ''' password. The reply returns a registration.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LIM_LU_REG/reg/refreshLicense", ReplyAction:="*")>  _
        Function refreshLicense(ByVal request As TelreVia.Reg.refreshLicenseRequest) As TelreVia.Reg.refreshLicenseResponse
    End Interface
    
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
        
        ''' <summary>
        ''' Stores the given body as is. Passing Nothing gives the same object as the parameterless
        ''' constructor.
        ''' </summary>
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
        
        ''' <summary>
        ''' Leaves Prefix and Password as Nothing and FirstNumbers as 0. A body built this way and
        ''' sent unchanged therefore puts only the FirstNumbers element, with value 0, into the
        ''' request.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' regSoapClient.getnewSerialNumber uses this constructor to build the body in one step.
        ''' For example, ("AB", 100, Nothing) yields Prefix "AB" and FirstNumbers 100, and the
        ''' Password element is left out.
        ''' </summary>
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
        
        ''' <summary>
        ''' Body stays Nothing until it is set here or filled from a reply.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body without copying or checking it.
        ''' </summary>
        Public Sub New(ByVal Body As TelreVia.Reg.getnewSerialNumberResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the single string that the service returns for a serial-number request.
    ''' regSoapClient.getnewSerialNumber hands getnewSerialNumberResult straight back to its caller.
    ''' </summary>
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
        
        ''' <summary>
        ''' Sets the result directly. A Nothing argument leaves the field Nothing, exactly as a
        ''' reply without the element would.
        ''' </summary>
        Public Sub New(ByVal getnewSerialNumberResult As String)
            MyBase.New
            Me.getnewSerialNumberResult = getnewSerialNumberResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps the credential triple for getnewRegistration. The message is not wrapped, so the Body
    ''' element is the whole SOAP body.
    ''' </summary>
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
        
        ''' <summary>
        ''' Body must be assigned before sending. regSoapClient.getnewRegistration assigns it right
        ''' after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.getnewRegistrationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Three strings go out in the order UserName, Password, StrongID. Any of them that is Nothing
    ''' is omitted, so the service can receive an empty getnewRegistration element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/LIM_LU_REG/reg")>  _
    Public Class getnewRegistrationRequestBody
        
        ''' <summary>
        ''' UserName comes first, at Order 0. Changing its Order changes where it sits among the
        ''' body's elements.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UserName As String
        
        ''' <summary>
        ''' Password comes second. A Nothing value sends no Password element at all, which is
        ''' different from sending an empty one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Password As String
        
        ''' <summary>
        ''' StrongID comes last, at Order 2. The same name also appears in the add and refresh
        ''' bodies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public StrongID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters come in the same order as the elements, so the caller's argument order
        ''' matches the wire order.
        ''' </summary>
        Public Sub New(ByVal UserName As String, ByVal Password As String, ByVal StrongID As String)
            MyBase.New
            Me.UserName = UserName
            Me.Password = Password
            Me.StrongID = StrongID
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply message for getnewRegistration. Its single body member holds the returned
    ''' registration.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getnewRegistrationResponse
        
        ''' <summary>
        ''' Body is matched to the reply by this element name and namespace. A reply with a
        ''' different name leaves Body unset.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="getnewRegistrationResponse", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.getnewRegistrationResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body as is.
        ''' </summary>
        Public Sub New(ByVal Body As TelreVia.Reg.getnewRegistrationResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' regSoapClient.getnewRegistration returns getnewRegistrationResult from this class to its
    ''' caller unchanged.
    ''' </summary>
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
        
        ''' <summary>
        ''' A Nothing argument gives the same state as a reply that omitted the registration.
        ''' </summary>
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
        
        ''' <summary>
        ''' Body starts as Nothing. regSoapClient.adddoRegistration sets it before the call.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As TelreVia.Reg.adddoRegistrationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the same three strings as getnewRegistrationRequestBody, with the registration placed
    ''' first at Order 0. That moves UserName, Password and StrongID to Orders 1 to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/LIM_LU_REG/reg")>  _
    Public Class adddoRegistrationRequestBody
        
        ''' <summary>
        ''' The registration is written as a nested element using dotbRegistration's own contract.
        ''' If it is Nothing, the whole element is dropped. If it is present, all of its required
        ''' members are written, including any that are zero.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public a_obj_Registration As dotbRegistration
        
        ''' <summary>
        ''' UserName follows the registration. It is omitted when it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public UserName As String
        
        ''' <summary>
        ''' Password at Order 2 is omitted when it is Nothing, just like UserName.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Password As String
        
        ''' <summary>
        ''' StrongID is the last element of the add request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public StrongID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four members by reference. The registration object is not copied, so
        ''' changing it before the call changes what is sent.
        ''' </summary>
        Public Sub New(ByVal a_obj_Registration As dotbRegistration, ByVal UserName As String, ByVal Password As String, ByVal StrongID As String)
            MyBase.New
            Me.a_obj_Registration = a_obj_Registration
            Me.UserName = UserName
            Me.Password = Password
            Me.StrongID = StrongID
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply message for adddoRegistration, laid out as an unwrapped single body member.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class adddoRegistrationResponse
        
        ''' <summary>
        ''' This element name must match the service's add reply, or Body is not filled.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="adddoRegistrationResponse", Namespace:="http://tempuri.org/LIM_LU_REG/reg", Order:=0)>  _
        Public Body As TelreVia.Reg.adddoRegistrationResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body as is.
        ''' </summary>
        Public Sub New(ByVal Body As TelreVia.Reg.adddoRegistrationResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The add operation returns a registration, not a status code. Callers read the outcome from
    ''' the returned dotbRegistration.
    ''' </summary>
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
        
        ''' <summary>
        ''' Sets the result directly. Nothing here matches a reply that omitted the element.
        ''' </summary>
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
        
        ''' <summary>
        ''' Body starts as Nothing. regSoapClient.refreshLicense assigns it before sending.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body as is.
        ''' </summary>
        Public Sub New(ByVal Body As TelreVia.Reg.refreshLicenseRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike the add request, this body holds no UserName or Password. Only the registration and
    ''' StrongID are sent.
    ''' </summary>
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
        
        ''' <summary>
        ''' Keeps a reference to the registration rather than a copy. The argument order matches the
        ''' element order: registration first, then StrongID.
        ''' </summary>
        Public Sub New(ByVal a_obj_Registration As dotbRegistration, ByVal StrongID As String)
            MyBase.New
            Me.a_obj_Registration = a_obj_Registration
            Me.StrongID = StrongID
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply message for refreshLicense. Its single body member holds the returned
    ''' registration.
    ''' </summary>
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
        
        ''' <summary>
        ''' Stores the given body as is.
        ''' </summary>
        Public Sub New(ByVal Body As TelreVia.Reg.refreshLicenseResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' regSoapClient.refreshLicense returns refreshLicenseResult from this class directly to its
    ''' caller.
    ''' </summary>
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
        
        ''' <summary>
        ''' Sets the result directly. A Nothing argument matches a reply without the element.
        ''' </summary>
        Public Sub New(ByVal refreshLicenseResult As dotbRegistration)
            MyBase.New
            Me.refreshLicenseResult = refreshLicenseResult
        End Sub
    End Class
    
    
    ''' <summary>
    ''' Combines the service contract with IClientChannel, so one object can both make the four
    ''' calls and be opened, closed or aborted as a channel.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface regSoapChannel
        Inherits TelreVia.Reg.regSoap, System.ServiceModel.IClientChannel
    End Interface
    
    ''' <summary>
    ''' Client of the licence web service. The parameterless constructor takes the endpoint "regSoap" of the
    ''' application's configuration file.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class regSoapClient
        Inherits System.ServiceModel.ClientBase(Of TelreVia.Reg.regSoap)
        Implements TelreVia.Reg.regSoap
        
        ''' <summary>
        ''' ClientBase's parameterless constructor looks up the client endpoint for this contract in
        ''' the configuration file. It throws if it finds no such endpoint, or if it finds more than
        ''' one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The endpoint is chosen by its name in the configuration file, which helps when several
        ''' endpoints exist for the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Binding and address are given in code, so no client endpoint is needed in the
        ''' configuration file.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Implements the interface member by forwarding the whole message to MyBase.Channel, the
        ''' channel that ClientBase creates on first use. This is where the call actually crosses
        ''' the wire.
        ''' </summary>
        Function TelreVia_Reg_regSoap_getnewSerialNumber(ByVal request As TelreVia.Reg.getnewSerialNumberRequest) As TelreVia.Reg.getnewSerialNumberResponse Implements TelreVia.Reg.regSoap.getnewSerialNumber
            Return MyBase.Channel.getnewSerialNumber(request)
        End Function
        
        ''' <summary>
        ''' Hides the message classes from callers: it builds the request from three plain values,
        ''' sends it and unwraps the single string from the reply. For example, ("AB", 100, "x")
        ''' sends Prefix AB, FirstNumbers 100 and Password x, and returns whatever string the
        ''' service puts in getnewSerialNumberResult.
        ''' </summary>
        Public Function getnewSerialNumber(ByVal Prefix As String, ByVal FirstNumbers As Integer, ByVal Password As String) As String
            Dim inValue As TelreVia.Reg.getnewSerialNumberRequest = New TelreVia.Reg.getnewSerialNumberRequest()
            inValue.Body = New TelreVia.Reg.getnewSerialNumberRequestBody(Prefix, FirstNumbers, Password)
            ' The cast is needed because this class's own public getnewSerialNumber takes three
            ' values, not a message. The call has to go through the interface to reach the
            ' forwarding member above.
            Dim retVal As TelreVia.Reg.getnewSerialNumberResponse = CType(Me,TelreVia.Reg.regSoap).getnewSerialNumber(inValue)
            ' If the reply leaves out the result element, the caller receives Nothing.
            Return retVal.Body.getnewSerialNumberResult
        End Function
        
        ''' <summary>
        ''' Forwards the message unchanged to the channel.
        ''' </summary>
        Function TelreVia_Reg_regSoap_getnewRegistration(ByVal request As TelreVia.Reg.getnewRegistrationRequest) As TelreVia.Reg.getnewRegistrationResponse Implements TelreVia.Reg.regSoap.getnewRegistration
            Return MyBase.Channel.getnewRegistration(request)
        End Function
        
        ''' <summary>
        ''' Same pattern as getnewSerialNumber: wrap the credentials, call through the interface and
        ''' return the registration from the reply body.
        ''' </summary>
        Public Function getnewRegistration(ByVal UserName As String, ByVal Password As String, ByVal StrongID As String) As TelreVia.Reg.dotbRegistration
            Dim inValue As TelreVia.Reg.getnewRegistrationRequest = New TelreVia.Reg.getnewRegistrationRequest()
            inValue.Body = New TelreVia.Reg.getnewRegistrationRequestBody(UserName, Password, StrongID)
            ' The call goes through regSoap so that it reaches the message-based member rather
            ' than this three-string overload.
            Dim retVal As TelreVia.Reg.getnewRegistrationResponse = CType(Me,TelreVia.Reg.regSoap).getnewRegistration(inValue)
            ' Returns Nothing when the service sends no registration.
            Return retVal.Body.getnewRegistrationResult
        End Function
        
        ''' <summary>
        ''' Forwards the add message unchanged to the channel.
        ''' </summary>
        Function TelreVia_Reg_regSoap_adddoRegistration(ByVal request As TelreVia.Reg.adddoRegistrationRequest) As TelreVia.Reg.adddoRegistrationResponse Implements TelreVia.Reg.regSoap.adddoRegistration
            Return MyBase.Channel.adddoRegistration(request)
        End Function
        
        ''' <summary>
        ''' Sends the caller's registration along with the credentials, and returns the registration
        ''' from the reply. The returned object is a new one read from the reply, not
        ''' a_obj_Registration.
        ''' </summary>
        Public Function adddoRegistration(ByVal a_obj_Registration As TelreVia.Reg.dotbRegistration, ByVal UserName As String, ByVal Password As String, ByVal StrongID As String) As TelreVia.Reg.dotbRegistration
            Dim inValue As TelreVia.Reg.adddoRegistrationRequest = New TelreVia.Reg.adddoRegistrationRequest()
            inValue.Body = New TelreVia.Reg.adddoRegistrationRequestBody(a_obj_Registration, UserName, Password, StrongID)
            ' Routed through the interface for the same reason as in getnewSerialNumber.
            Dim retVal As TelreVia.Reg.adddoRegistrationResponse = CType(Me,TelreVia.Reg.regSoap).adddoRegistration(inValue)
            ' The caller sees Nothing if the add reply has no result element.
            Return retVal.Body.adddoRegistrationResult
        End Function
        
        ''' <summary>
        ''' Forwards the refresh message unchanged to the channel.
        ''' </summary>
        Function TelreVia_Reg_regSoap_refreshLicense(ByVal request As TelreVia.Reg.refreshLicenseRequest) As TelreVia.Reg.refreshLicenseResponse Implements TelreVia.Reg.regSoap.refreshLicense
            Return MyBase.Channel.refreshLicense(request)
        End Function
        
        ''' <summary>
        ''' Sends a registration with StrongID alone and returns the registration from the reply.
        ''' That result is the only outcome this method reports.
        ''' </summary>
        Public Function refreshLicense(ByVal a_obj_Registration As TelreVia.Reg.dotbRegistration, ByVal StrongID As String) As TelreVia.Reg.dotbRegistration
            Dim inValue As TelreVia.Reg.refreshLicenseRequest = New TelreVia.Reg.refreshLicenseRequest()
            inValue.Body = New TelreVia.Reg.refreshLicenseRequestBody(a_obj_Registration, StrongID)
            ' The interface cast selects the message-based refreshLicense instead of this
            ' two-argument overload.
            Dim retVal As TelreVia.Reg.refreshLicenseResponse = CType(Me,TelreVia.Reg.regSoap).refreshLicense(inValue)
            ' Returns Nothing when the reply carries no registration.
            Return retVal.Body.refreshLicenseResult
        End Function
    End Class
    
End Namespace
