Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("mySMTP.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AppLicense_Url() As String
            Get
                Return ResourceManager.GetString("AppLicense_Url")
            End Get
        End Property

        Friend ReadOnly Property mySMTP_AllKey() As String
            Get
                Return ResourceManager.GetString("mySMTP_AllKey")
            End Get
        End Property

        Friend ReadOnly Property BeldeNo_PublicKey() As String
            Get
                Return ResourceManager.GetString("BeldeNo_PublicKey")
            End Get
        End Property
    End Module
End Namespace
