''' <summary>
''' Edits the IP and port of one proxy; OK tells whether the user confirmed.
''' </summary>
Public Class frmProxyEdit
    ''' <summary>
    ''' The caller's own Proxy object. OK edits it in place, so the caller sees the change without
    ''' copying anything back.
    ''' </summary>
    Private m_Proxy As Proxy
    Private m_OK As Boolean = False

    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property Proxy() As Proxy
        Get
            Return m_Proxy
        End Get
        Set(ByVal value As Proxy)
            ' Setting the property also fills the text boxes, so set it before the form is shown.
            m_Proxy = value
            txtIP.Text = value.IP
            txtPort.Text = value.Port
        End Set
    End Property

    Public ReadOnly Property OK() As Boolean
        Get
            Return m_OK
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Proxy.IP = txtIP.Text.Trim
        ' Val reads the leading number and ignores the rest: "1080x" gives 1080, and text with no
        ' number gives 0.
        m_Proxy.Port = CInt(Val(txtPort.Text))
        m_OK = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel leaves the Proxy unchanged, and callers tell the cases apart by OK.
        m_OK = False
        Me.Close()
    End Sub
End Class
