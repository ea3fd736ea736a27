Namespace MessageProxy

    ''' <summary>
    ''' Client of the MessageProxy SOAP service (error reports and messages). ErrorDataItem creates
    ''' it with its own binding and an endpoint from the MessageProxyEndpoint setting.
    ''' </summary>
    Public Class MessageProxySoapClient
        Inherits System.ServiceModel.ClientBase(Of MessageProxySoap)
        Implements MessageProxySoap

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Private Function GetMessages(ByVal request As GetMessagesRequest) As GetMessagesResponse Implements MessageProxySoap.GetMessages
            Return Channel.GetMessages(request)
        End Function

        Private Function PostMessage(ByVal request As PostMessageRequest) As PostMessageResponse Implements MessageProxySoap.PostMessage
            Return Channel.PostMessage(request)
        End Function

        Private Function PostErrorReport(ByVal request As PostErrorReportRequest) As PostErrorReportResponse Implements MessageProxySoap.PostErrorReport
            Return Channel.PostErrorReport(request)
        End Function

        ''' <summary>
        ''' Posts one error report: who (company, workstation, user), what (exception type,
        ''' message, stack) and where (assembly, version, date).
        ''' </summary>
        Public Sub PostErrorReport(ByVal company As String, ByVal workstation As String, ByVal user As String, ByVal type As String, ByVal description As String, ByVal stack As String, ByVal assembly As String, ByVal version As String, ByVal [date] As Date)
            Dim inValue As New PostErrorReportRequest
            inValue.Body = New PostErrorReportRequestBody With {
                .company = company, .workstation = workstation, .user = user, .type = type,
                .description = description, .stack = stack, .assembly = assembly, .version = version, .[date] = [date]}
            CType(Me, MessageProxySoap).PostErrorReport(inValue)
        End Sub
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class GetMessagesRequest
        <System.ServiceModel.MessageBodyMember(Name:="GetMessages", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As GetMessagesRequestBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class GetMessagesRequestBody
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=0)>
        Public credentials As String
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class GetMessagesResponse
        <System.ServiceModel.MessageBodyMember(Name:="GetMessagesResponse", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As GetMessagesResponseBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class GetMessagesResponseBody
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=0)>
        Public GetMessagesResult As String
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class PostMessageRequest
        <System.ServiceModel.MessageBodyMember(Name:="PostMessage", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As PostMessageRequestBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class PostMessageRequestBody
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=0)>
        Public credentials As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=1)>
        Public message As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=2)>
        Public source As String
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class PostMessageResponse
        <System.ServiceModel.MessageBodyMember(Name:="PostMessageResponse", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As PostMessageResponseBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class PostMessageResponseBody
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class PostErrorReportRequest
        <System.ServiceModel.MessageBodyMember(Name:="PostErrorReport", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As PostErrorReportRequestBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class PostErrorReportRequestBody
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=0)>
        Public company As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=1)>
        Public workstation As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=2)>
        Public user As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=3)>
        Public type As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=4)>
        Public description As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=5)>
        Public stack As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=6)>
        Public assembly As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False, Order:=7)>
        Public version As String
        <System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=8)>
        Public [date] As Date
    End Class

    <System.ServiceModel.MessageContract(IsWrapped:=False)>
    Public Class PostErrorReportResponse
        <System.ServiceModel.MessageBodyMember(Name:="PostErrorReportResponse", [Namespace]:="http://www.portalvendor.example/", Order:=0)>
        Public Body As PostErrorReportResponseBody
    End Class

    <System.Runtime.Serialization.DataContract([Namespace]:="http://www.portalvendor.example/")>
    Public Class PostErrorReportResponseBody
    End Class

End Namespace
