' Asks the caller's user to confirm deleting queued messages. The caller sets DisplayMsg and
' PromptOnQueueDelete, shows the form, then reads Answer once a button closes it. Ticking the
' checkbox writes the opposite value back into the prompt flag. Closing by the title bar leaves
' Answer at its previous value.
Public Class frmPromptOnDeleQueue

    Private m_PromptOnQueueDelete As Boolean
    Public Property PromptOnQueueDelete() As Boolean
        Get
            Return m_PromptOnQueueDelete
        End Get
        Set(ByVal Value As Boolean)
            m_PromptOnQueueDelete = Value
            ' Setting Checked raises CheckedChanged, which sets this property again with the same
            ' value. The round trip stops because the checkbox raises no event when its state does
            ' not change.
            chkDoNotAsk.Checked = Not Value
        End Set
    End Property

    Public Property DisplayMsg() As String
        Get
            Return lblMsg.Text
        End Get
        Set(ByVal Value As String)
            lblMsg.Text = Value
        End Set
    End Property

    Private m_Answer As MsgBoxResult
    Public ReadOnly Property Answer() As MsgBoxResult
        Get
            Return m_Answer
        End Get
    End Property

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        m_Answer = MsgBoxResult.No
        Me.Close()
    End Sub

    Private Sub chkDoNotAsk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDoNotAsk.CheckedChanged
        Me.PromptOnQueueDelete = Not chkDoNotAsk.Checked
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        m_Answer = MsgBoxResult.Yes
        Me.Close()
    End Sub
End Class
