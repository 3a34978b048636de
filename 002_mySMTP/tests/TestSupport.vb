Imports System.Reflection

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>
''' What the tests share: an SMTP client that waits for each reply, a server on a loopback port
''' with its queues emptied, calls into the program's private members, and a closer for the
''' modal dialogs that the program's code opens.
''' </summary>
Public Module TestSupport
    Public Const DnsServer As String = "127.0.0.60"   ' dnsmasq, started by tests/run

    Public Class SmtpTalk
        Private m_Client As New TcpClient
        Private m_Stream As NetworkStream
        Public Greeting As String

        Public Sub New(ByVal Port As Integer)
            m_Client.Connect("127.0.0.1", Port)
            m_Stream = m_Client.GetStream()
            m_Stream.ReadTimeout = 40000   ' above the session's 30 s DATA time-out
            Greeting = ReadReply()
        End Sub

        ''' <summary>Sends one line and returns the whole reply.</summary>
        Public Function Say(ByVal Line As String) As String
            Dim bytes() As Byte = Encoding.ASCII.GetBytes(Line & vbCrLf)
            m_Stream.Write(bytes, 0, bytes.Length)
            Return ReadReply()
        End Function

        Private Function ReadReply() As String
            ' Reads lines until one whose code is followed by a space, the last line of a reply.
            Dim reply As New StringBuilder
            Dim line As New StringBuilder
            Do
                Dim b As Integer = m_Stream.ReadByte()
                If b < 0 Then Exit Do
                line.Append(ChrW(b))
                If b = 10 Then
                    reply.Append(line)
                    If line.Length < 4 OrElse line(3) <> "-"c Then Exit Do
                    line.Clear()
                End If
            Loop
            Return reply.ToString
        End Function

        Public Sub Close()
            m_Client.Close()
        End Sub
    End Class

    Public Function B64(ByVal Text As String) As String
        Return Convert.ToBase64String(Encoding.ASCII.GetBytes(Text))
    End Function

    ''' <summary>Sends one mail through a whole SMTP conversation; returns the reply to the final dot.</summary>
    Public Function SendMail(ByVal Port As Integer, ByVal From As String, ByVal Rcpt As String, ByVal Subject As String) As String
        Dim smtp As New SmtpTalk(Port)
        smtp.Say("HELO tester")
        smtp.Say("MAIL FROM:<" & From & ">")
        smtp.Say("RCPT TO:<" & Rcpt & ">")
        smtp.Say("DATA")
        Dim reply As String = smtp.Say("Subject: " & Subject & vbCrLf & "Date: Thu, 24 Dec 2026 10:00:00 +0000" & vbCrLf & vbCrLf & "Hello." & vbCrLf & ".")
        smtp.Say("QUIT")
        smtp.Close()
        Return reply
    End Function

    ''' <summary>
    ''' A server as the program makes it, on 127.0.0.1:Port, with the loopback DNS server and
    ''' all three queues empty; PollInterval large keeps received mail in the remote queue.
    ''' </summary>
    Public Function NewServer(ByVal Port As Integer, Optional ByVal PollInterval As Integer = 100000) As SMTP_Server
        Dim server As New SMTP_Server
        server.Config.HostIP = "127.0.0.1"
        server.Config.Port = Port
        server.Config.AutoDNS = False
        server.Config.DNS = DnsServer
        server.Config.Client_Config.PollInterval = PollInterval
        For Each q As Queue In New Queue() {server.RemoteQueue, server.RetryQueue, server.BadQueue}
            For Each f As String In Directory.GetFiles(q.Path)
                File.Delete(f)
            Next
        Next
        Return server
    End Function

    Public Function CallPrivate(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Dim m As MethodInfo = Target.GetType().GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return m.Invoke(Target, Args)
    End Function

    Public Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(Seconds)
        While Now < until
            If Condition() Then Return True
            Application.DoEvents()
            Thread.Sleep(100)
        End While
        Return Condition()
    End Function

    ''' <summary>
    ''' While the code under test runs, answers each modal window it opens with Answer (or closes
    ''' it), and records the windows' captions and texts.
    ''' </summary>
    Public Class DialogCloser
        Private WithEvents m_Timer As New System.Windows.Forms.Timer With {.Interval = 200}
        Private m_Answer As Action(Of Form)
        Public Seen As New List(Of String)

        Private Shared m_Current As DialogCloser    ' a test that failed early leaves its closer running

        Public Sub New(ByVal Answer As Action(Of Form))
            If m_Current IsNot Nothing Then m_Current.Stop()
            m_Current = Me
            m_Answer = Answer
            m_Timer.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If Not f.Modal OrElse Not f.Visible Then Continue For
                Dim text As New StringBuilder(f.Text)
                For Each c As Control In f.Controls
                    text.Append("|" & c.Text)
                Next
                Seen.Add(text.ToString)
                If m_Answer Is Nothing Then f.Close() Else m_Answer(f)
            Next
        End Sub

        Public Sub [Stop]()
            m_Timer.Stop()
        End Sub
    End Class
End Module
