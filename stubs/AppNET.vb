' STAND-IN for the licence server client BeldeNo.AppNET, which is not available here.
' It never reaches a licence server and always refuses: every request is answered with no licence.
Namespace BeldeNo.AppNET

    Public Class DefaultApiClient
        Private m_Url As String

        Public Sub New(ByVal Url As String, ByVal AllKey As String, ByVal PublicKey As String)
            m_Url = Url
        End Sub

        ''' <summary>
        ''' Answers every request with an empty response: no licence is ever granted.
        ''' </summary>
        Public Function Execute(Of T As New)(ByVal Request As Object, ByVal Session As String) As T
            Return New T
        End Function
    End Class

    Namespace Request
        Public Class GetLicenseRequest
            Public Property Username As String
            Public Property AppCode As String
            Public Property Encrypt As Boolean
        End Class
    End Namespace

    Namespace Response
        Public Class AppLicense
            Public Property Expiry As String
            Public Property LastRunTime As String
            Public Property Encrypt As Boolean
            Public Property HardwareID As String
            Public Property Signatgure As String
            Public Property OnetimeKey As String
        End Class

        Public Class GetLicenseResponse
            Public Property AppLicense As AppLicense
        End Class
    End Namespace
End Namespace
