' The client proxy of the forms-authentication web service that SharePoint sites offer at
' /_vti_bin/authentication.asmx (the "FormAuthenticationService" web reference): Login and its result.
Namespace FormAuthenticationService

    <Global.System.Web.Services.WebServiceBindingAttribute(Name:="AuthenticationSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Partial Public Class Authentication
        Inherits Global.System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' Each new proxy starts at the endpoint from the application settings; callers can set
            ' Url afterwards to reach another site before calling Login.
            Me.Url = Global.PeldeNor.SharePointPublisherHelperP.My.MySettings.Default.TeamPublisherHelper_FormAuthenticationService_Authentication
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Login", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function Login(ByVal username As String, ByVal password As String) As LoginResult
            ' Invoke builds the SOAP call from the attribute above, passing the arguments in the
            ' order of the method's parameters.
            Dim results() As Object = Me.Invoke("Login", New Object() {username, password})
            ' With the wrapped style the response has one return value, so the first element is
            ' the whole LoginResult.
            Return CType(results(0), LoginResult)
        End Function
    End Class

    <Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Partial Public Class LoginResult
        Public CookieName As String
        Public ErrorCode As LoginErrorCode
    End Class

    <Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum LoginErrorCode
        ''' <summary>
        ''' The members take 0, 1 and 2 in order, so an unset or default ErrorCode reads as NoError.
        ''' </summary>
        NoError
        NotInFormsAuthenticationMode
        PasswordNotMatch
    End Enum
End Namespace
