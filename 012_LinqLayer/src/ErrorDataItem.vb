' Collects error reports and posts them to a SOAP message service built from GetBinding and
' GetEndpoint. GetUnhandledExceptions reads the queued Unhandled.xml in the app data folder into
' items and deletes the file, and SendErrorReports posts each of those. SendDebuggerInfo posts at
' most one environment report per calendar day, gated by a registry value. SendErrorReport posts a
' single live exception and swallows any failure.
Imports System.Net.Mail
Imports System.Xml.XPath
Public Class ErrorDataItem

    Public Property ExceptionType As String
    Public Property Version As String
    Public Property Assembly As String
    Public Property ErrorDate As Date
    Public Property Message As String
    Public Property StackTrace As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Expects an element with a DateTime attribute and child elements named by field; unknown
    ''' children are ignored and missing ones leave the property Nothing. A missing or unparsable
    ''' DateTime attribute throws.
    ''' </summary>
    Public Sub New(exception As Xml.Linq.XElement)
        ' Date.Parse uses the current culture, so the file must have been written in a format that
        ' culture accepts.
        ErrorDate = Date.Parse(exception.Attribute("DateTime").Value)
        For Each node In exception.Elements
            If node.Name = "Exception_Type" Then
                Me.ExceptionType = node.Value
            ElseIf node.Name = "Application_Version" Then
                Me.Version = node.Value
            ElseIf node.Name = "Message" Then
                Me.Message = node.Value
            ElseIf node.Name = "Target_Site" Then
                Me.Assembly = node.Value
            ElseIf node.Name = "Stack_Trace" Then
                Me.StackTrace = node.Value
            End If
        Next
    End Sub

    Public Shared Function GetUnhandledExceptions() As List(Of ErrorDataItem)
        Dim DataDirectory = Utility.GetOTAppDataDirectory()
        Dim ExceptionFile = New IO.FileInfo(Combine(DataDirectory.FullName, "Unhandled.xml"))
        Dim lst As New List(Of ErrorDataItem)
        If ExceptionFile.Exists Then

            Try
                ' A file that will not load as XML yields an empty list, but it is still deleted
                ' below.
                Dim xml = Global.System.Xml.Linq.XElement.Load(ExceptionFile.FullName)
                For Each node In xml.Elements
                    Try
                        ' A malformed entry throws in the constructor and is skipped, so one bad
                        ' element does not lose the rest.
                        lst.Add(New ErrorDataItem(node))
                    Catch ex As Exception
                        'don't do anything with this
                    End Try
                Next
                xml = Nothing
            Catch ex As Exception

            End Try

            'remove file
            ExceptionFile.Delete()

        End If
        Return lst
    End Function

    Public Shared Sub SendErrorReports()
        Using wcfServiceClient = New LinqLayer.MessageProxy.MessageProxySoapClient(GetBinding(), GetEndpoint())
            Dim companyName As String
            Try
                ' A failed lookup or a null result both give the same placeholder name.
                companyName = Utility.nz(Utility.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0"), "Unable to retrieve Company Name")
            Catch ex As Exception
                companyName = "Unable to retrieve Company Name"
            End Try
            Dim machinename As String = My.Computer.Name
            Dim userName As String = Environment.GetEnvironmentVariable("USERNAME")

            ' poster starts as the Using-owned client and may be replaced after a fault, so the
            ' Using block alone does not cover every client.
            Dim poster = wcfServiceClient
            For Each itm In GetUnhandledExceptions()
                Try
                    poster.PostErrorReport(companyName, machinename, userName, itm.ExceptionType, itm.Message, itm.StackTrace, itm.Assembly, itm.Version, itm.ErrorDate)
                Catch ex As Exception
                    'skip over
                    If poster.State = System.ServiceModel.CommunicationState.Faulted Then
                        poster.Abort()
                        poster = New LinqLayer.MessageProxy.MessageProxySoapClient(GetBinding(), GetEndpoint())
                    End If
                End Try
            Next
            ' Releases a replacement client; the original is disposed by End Using.
            If poster IsNot wcfServiceClient Then poster.Abort()
        End Using

    End Sub

    Public Shared Sub SendDebuggerInfo()
        'check is debugger was sent today
        'if it was sent, exit sub
        Dim regKey As String = "dbgSnd"

        ' The day number is stored as an integer and read back as text; a missing value gives 0,
        ' so the first run always sends.
        Dim regValue As String = RegistrySettings.GetRegistryValue(Of Integer)(regKey, 0)
        Dim lastSent As Integer = 0
        If Not regValue.IsNullOrEmpty Then
            lastSent = Integer.Parse(regValue)
        End If

        ' Compares whole day numbers: ToOADate of a midnight date is a whole number. If the stored
        ' value is one less than today's, the report is sent; if it equals today's, nothing
        ' happens.
        If lastSent < CInt(Date.Now.Date.ToOADate) Then
            Using wcfServiceClient = New LinqLayer.MessageProxy.MessageProxySoapClient(GetBinding(), GetEndpoint())
                ' Reads the company name from the MyCompany cache, while SendErrorReports looks it
                ' up with DLookup.
                Dim companyName = MyCompany.Cache(-1).MyCompany1.CompanyName
                Dim machinename As String = My.Computer.Name
                Dim userName As String = Environment.GetEnvironmentVariable("USERNAME")
                Dim ItemToProcess As New ErrorDataItem
                ' Uses the entry assembly, so the report names the running application rather than
                ' this library.
                Dim assm = Reflection.Assembly.GetEntryAssembly
                ItemToProcess.Assembly = assm.GetName.Name
                ItemToProcess.Version = assm.GetName.Version.ToString
                ItemToProcess.ErrorDate = Date.Now
                ItemToProcess.ExceptionType = "DebuggerAttachedException"

                ItemToProcess.Message = GetInfoString()

                ' The stack trace is a fixed text, because no exception is thrown for this report.
                ItemToProcess.StackTrace = "at PelriNor_Professional.Home.SendDebuggerInfo()" & vbCrLf & "at PelriNor_Professional.Home.LoginThreadEntryPoint()"

                Try
                    wcfServiceClient.PostErrorReport(companyName, machinename, userName, ItemToProcess.ExceptionType, ItemToProcess.Message, ItemToProcess.StackTrace, ItemToProcess.Assembly, ItemToProcess.Version, ItemToProcess.ErrorDate)
                Catch ex As Exception
                    'skip over
                    If wcfServiceClient.State = System.ServiceModel.CommunicationState.Faulted Then wcfServiceClient.Abort()
                End Try
            End Using
            ' Written only after a send attempt, so days that are skipped leave the value
            ' untouched.
            RegistrySettings.SetRegistryValue(regKey, CInt(Date.Now.Date.ToOADate()))
        End If

    End Sub

    Private Shared Function GetInfoString() As String
        ' The four placeholders are the company name, the product code, the environment lines and
        ' the address block, in that order.
        Dim frmt = "Company Name : {0}" & vbCrLf & "License Code : {1}" & vbCrLf & "Environment Info : {2}" & vbCrLf & "{3}"
        Using company As New MyCompany
            Dim address1 = "Address:" & vbNewLine
            ' Each address line is added only if it is not empty. The phone and fax lines below
            ' are always added, so an empty number leaves a blank line.
            If Not company.MyCompany1.AddressLine1.IsNullOrEmpty Then
                address1 &= company.MyCompany1.AddressLine1 & vbNewLine
            End If
            If Not company.MyCompany1.AddressLine2.IsNullOrEmpty Then
                address1 &= company.MyCompany1.AddressLine2 & vbNewLine
            End If
            If Not company.MyCompany1.AddressLine3.IsNullOrEmpty Then
                address1 &= company.MyCompany1.AddressLine3 & vbNewLine
            End If
            address1 &= vbNewLine & $"{company.MyCompany1.City}, {company.MyCompany1.State} {company.MyCompany1.Zip}" & vbNewLine
            address1 &= vbNewLine & "Phone Numbers:" & vbNewLine
            address1 &= company.MyCompany1.VoicePhone1 & vbNewLine
            address1 &= company.MyCompany1.VoicePhone2 & vbNewLine
            address1 &= company.MyCompany1.FaxPhone & vbNewLine

            If Not company.MyCompany1.EmailSMTPAccount.IsNullOrEmpty Then
                address1 &= vbNewLine & "Email Address : " & company.MyCompany1.EmailSMTPAccount & vbNewLine
            End If
            ' The product code falls back to "" when the lookup returns nothing.
            Dim Product As String = Utility.nz(Utility.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0"), "")
            Dim environmentInfo = vbNewLine & "Domain : " & Environment.UserDomainName & vbNewLine &
                "User : " & Environment.UserName
            Return String.Format(frmt, company.MyCompany1.CompanyName, Product, environmentInfo, address1)
        End Using
    End Function

    Public Shared Sub SendErrorReport(ex As Exception)
        Try
            ' Everything sits inside the Try, so a failure in the cache, the proxy or the post is
            ' ignored and never hides the original exception.
            Dim companyName = MyCompany.Cache(-1).MyCompany1.CompanyName
            Dim machinename As String = My.Computer.Name
            Dim userName As String = Environment.GetEnvironmentVariable("USERNAME")
            ' Executing assembly here is this library, not the entry application used by
            ' SendDebuggerInfo.
            Dim assm = Reflection.Assembly.GetExecutingAssembly.GetName
            Using wcfServiceClient = New LinqLayer.MessageProxy.MessageProxySoapClient(GetBinding(), GetEndpoint())
                wcfServiceClient.PostErrorReport(companyName, machinename, userName, ex.GetType.Name, ex.Message, ex.StackTrace, assm.Name, assm.Version.ToString, Date.Now)
            End Using
        Catch ex2 As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The service address comes from the MessageProxyEndpoint registry value, or the default if
    ''' that is unset.
    ''' </summary>
    Private Shared Function GetEndpoint() As System.ServiceModel.EndpointAddress
        Return New System.ServiceModel.EndpointAddress(RegistrySettings.GetRegistryValue(Of String)("MessageProxyEndpoint", "https://license.example/UpdateService/MessageProxy.asmx"))
    End Function

    ''' <summary>
    ''' Builds the binding in code rather than from a config file; it caps buffered replies at
    ''' 524288 bytes and limits reader depth and string sizes.
    ''' </summary>
    Private Shared Function GetBinding() As System.ServiceModel.BasicHttpBinding
        Dim result As System.ServiceModel.BasicHttpBinding = New System.ServiceModel.BasicHttpBinding()
        result.Name = "MessageProxySoap"
        result.Security.Transport.ClientCredentialType = ServiceModel.HttpClientCredentialType.None
        result.CloseTimeout = System.TimeSpan.FromMinutes(1)
        result.OpenTimeout = System.TimeSpan.FromMinutes(1)
        result.ReceiveTimeout = System.TimeSpan.FromMinutes(10)
        result.AllowCookies = False
        result.BypassProxyOnLocal = False
        result.HostNameComparisonMode = System.ServiceModel.HostNameComparisonMode.StrongWildcard
        result.MaxBufferSize = 524288
        result.MaxReceivedMessageSize = 524288
        result.MaxBufferPoolSize = 1048576
        result.MessageEncoding = System.ServiceModel.WSMessageEncoding.Text
        result.TextEncoding = System.Text.Encoding.UTF8
        result.TransferMode = System.ServiceModel.TransferMode.Buffered
        result.ReaderQuotas.MaxDepth = 12
        result.ReaderQuotas.MaxStringContentLength = 8192
        result.ReaderQuotas.MaxArrayLength = 16384
        result.ReaderQuotas.MaxBytesPerRead = 4096
        result.ReaderQuotas.MaxNameTableCharCount = 16384
        ' An http endpoint (a local service) is called without transport security.
        result.Security.Mode = If(GetEndpoint().Uri.Scheme = Uri.UriSchemeHttps, ServiceModel.BasicHttpSecurityMode.Transport, ServiceModel.BasicHttpSecurityMode.None)
        result.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.None
        result.Security.Transport.ProxyCredentialType = System.ServiceModel.HttpProxyCredentialType.None
        result.Security.Transport.Realm = ""
        result.Security.Message.ClientCredentialType = System.ServiceModel.BasicHttpMessageCredentialType.UserName
        result.Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default
        Return result
    End Function

End Class
