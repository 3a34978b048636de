' Stateless shared helpers for the mail sessions. They take a command's argument, strip the port
' from an endpoint, read one reply from a socket, append timestamped log lines and write a bounce
' notice. The five-argument log overload pads the session id and builds a line, then hands it to
' the text overload, which opens, appends to and closes the file on each call. The socket reader
' and the two lower log overloads catch every exception; the padding overload and the bounce
' writer do not.
Public Class Core
    ''' <summary>
    ''' Takes everything after the first five characters up to the first CR, then trims it. For
    ''' example, "HELO host" plus CRLF has its CR at 9, giving Substring(5, 4) = "host". If there is
    ''' no CR, or the CR is at 5 or earlier, the rest from index 5 is taken: "HELO" plus CRLF yields
    ''' LF, which trims to empty. Input shorter than five characters throws.
    ''' </summary>
    Public Shared Function ParseParam(ByVal commandText As String) As String
        Dim param As String = ""
        Dim i As Integer
        i = commandText.IndexOf(vbCr)

        If i > 5 Then
            param = commandText.Substring(5, i - 5)
        Else
            param = commandText.Substring(5, commandText.Length - 5)
        End If

        param = param.Trim()

        Return param
    End Function

    ''' <summary>
    ''' Returns the text before the first colon, so "host:25" gives "host". With no colon, or a
    ''' colon at index 0 or 1, the whole string comes back.
    ''' </summary>
    Public Shared Function ParseIP_from_EndPoint(ByVal endpoint As String) As String
        Dim ip As String
        Dim i As Integer
        ip = endpoint
        i = endpoint.IndexOf(":")
        If i > 1 Then
            ip = endpoint.Substring(0, i)
        End If

        Return ip
    End Function

    ''' <summary>
    ''' Polls until a CRLF appears among the last five bytes held and the last line is not one that
    ''' a multi-line reply continues after, or until about 30 seconds pass with nothing available.
    ''' On completion the bytes are returned and badReply stays Nothing. On timeout the result is
    ''' Nothing and badReply gets whatever arrived, possibly an empty array.
    ''' Any exception leaves both Nothing.
    ''' </summary>
    Public Shared Function ReadReplyFromSocket(ByVal socket As System.Net.Sockets.Socket, ByRef badReply As Byte()) As Byte()
        Dim replyReceived As Byte() = Nothing
        badReply = Nothing
        Try

            Dim repData As System.IO.MemoryStream = New System.IO.MemoryStream
            ' Counts idle 30 ms sleeps. It is reset after each receipt, and the loop quits once it
            ' passes 1000, that is after 1001 quiet sleeps, or roughly 30 seconds of silence.
            Dim Timeout As Integer = 0
            Dim complete As Boolean = False

            Do While True
                If socket.Available > 0 Then
                    ' VB array bounds are inclusive, so this buffer is one byte larger than
                    ' Available; Receive returns the count actually used below.
                    Dim buffer(socket.Available) As Byte
                    Dim bytesRead As Integer = socket.Receive(buffer)
                    ' Each append lands at the end of the stream, wherever the tail check left
                    ' Position.
                    repData.Seek(0, System.IO.SeekOrigin.End)
                    repData.Write(buffer, 0, bytesRead)
                    If repData.Length > 1 Then
                        ' Get the tail of the reponse
                        Dim bufCheck(5) As Byte
                        repData.Position = Math.Max(0, repData.Length - 5)
                        repData.Read(bufCheck, 0, 5)

                        ' bufCheck has six slots but at most five are filled; the zero bytes left
                        ' do not affect the CRLF search.
                        Dim tailReply As String = System.Text.Encoding.ASCII.GetString(bufCheck)
                        ' A line with "-" after its code, such as "250-SIZE", is followed by more lines.
                        Dim lines() As String = System.Text.Encoding.ASCII.GetString(repData.ToArray()).TrimEnd().Split(CChar(vbLf))
                        Dim lastLine As String = lines(lines.Length - 1).Trim()
                        If tailReply.IndexOf(vbCrLf) > -1 AndAlso (lastLine.Length < 4 OrElse lastLine(3) <> "-"c) Then
                            complete = True
                            Exit Do
                        End If
                    End If
                    Timeout = 0
                End If
                If socket.Available = 0 Then
                    If Timeout > 1000 Then
                        Exit Do
                    Else
                        System.Threading.Thread.Sleep(30)
                        Timeout = Timeout + 1
                    End If
                End If
            Loop
            If complete = True Then
                replyReceived = repData.ToArray
            Else
                badReply = repData.ToArray
            End If
            repData.Close()
        Catch ex As Exception

        End Try
        Return replyReceived
    End Function

    ''' <summary>
    ''' Writes a blank line, then the long date and time, the exception's ToString and its message.
    ''' If the open or the write fails, the exception is swallowed and the entry is lost.
    ''' </summary>
    Public Overloads Shared Sub WriteLog(ByVal fileName As String, ByVal ex As Exception)
        Try
            Dim now As System.DateTime
            Dim fsMessage As New System.IO.FileStream(fileName, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            Dim srMessage As New System.IO.StreamWriter(fsMessage)
            now = DateAndTime.Now
            srMessage.BaseStream.Seek(0, System.IO.SeekOrigin.End)
            srMessage.Write(vbCrLf + vbCrLf + now.ToLongDateString + ", " + now.ToLongTimeString + ", " + ex.ToString + ": " + ex.Message)
            srMessage.Flush()
            srMessage.Close()
        Catch exx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each entry is preceded by one CRLF rather than followed by one, so a new file starts with an
    ''' empty line and the last entry has no line end.
    ''' </summary>
    Public Overloads Shared Sub WriteLog(ByVal fileName As String, ByVal text As String)
        Try
            Dim now As System.DateTime
            Dim fsMessage As New System.IO.FileStream(fileName, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            Dim srMessage As New System.IO.StreamWriter(fsMessage)
            now = DateAndTime.Now
            srMessage.BaseStream.Seek(0, System.IO.SeekOrigin.End)
            srMessage.Write(vbCrLf + now.ToLongDateString + ", " + now.ToLongTimeString + ", " + text)
            srMessage.Flush()
            srMessage.Close()
        Catch exx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Left-pads ids shorter than four characters to a width of five, because the loop runs 5 -
    ''' length times: "7" gains four spaces and "12" gains three, while a four-character id is left
    ''' as is. A Nothing session id throws here, uncaught.
    ''' </summary>
    Public Overloads Shared Sub WriteLog(ByVal fileName As String, ByVal sessionID As String, ByVal IP As String, ByVal prefix As String, ByVal text As String)
        Dim i As Integer
        Dim line As String
        If 4 - sessionID.Length > 0 Then
            For i = 0 To 4 - sessionID.Length Step 1
                sessionID = " " + sessionID
            Next
        End If
        line = "SessionID: " + sessionID + "  IP: " + IP + "  <<<  " + prefix + ": '" + text + "'"
        WriteLog(fileName, line)
    End Sub

    'Send failed notification to the client
    Public Shared Sub FailNotification(ByVal NotifyFile As String, ByVal MailInfo As qFILEINFO)
        ' Writes into NotifyFile a queue header addressed back to the original sender, then a MIME
        ' multipart/alternative notice with a plain-text part and an HTML part. Each part lists
        ' the sender, every recipient, the subject, the date and every fail reason. A sender equal
        ' to "mySMTP", the name this method writes as sender, gets no notice.
        Dim now As System.DateTime
        Dim item As String
        Dim reason As String
        If MailInfo.MailFrom <> "mySMTP" Then
            ' OpenOrCreate overwrites an existing file from its start without truncating it.
            Dim fsMessage As New System.IO.FileStream(NotifyFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            Dim srMessage As New System.IO.StreamWriter(fsMessage)


            'Write the action file that tells Qmgr its fate
            srMessage.WriteLine("[HEADER]")
            srMessage.WriteLine("M-From:mySMTP")
            srMessage.WriteLine("M-To:" + MailInfo.MailFrom)
            srMessage.WriteLine("M-Life:86400")
            srMessage.WriteLine("[/HEADER]")

            'Write the message file
            srMessage.WriteLine("From: ""mySMTP""")
            srMessage.WriteLine("To: <" + MailInfo.MailFrom + ">")
            srMessage.WriteLine("Subject: Return Email")
            now = DateAndTime.Now()
            srMessage.WriteLine("Date :" + Format(now, "ddd, d MMM yyyy HH:mm:ss zzz"))
            srMessage.WriteLine("MIME-Version: 1.0")
            srMessage.WriteLine("Content-Type: multipart/alternative;")
            ' Each part delimiter below is two hyphens plus this boundary value, and the last
            ' delimiter also ends with two hyphens, as MIME requires.
            srMessage.WriteLine("" + vbTab + "boundary = ""----=_NextPart_000_0007_01C2B2AD.4053DF40""")

            srMessage.WriteLine("X-Priority: 3")
            srMessage.WriteLine("X-MSMail-Priority: Normal")
            srMessage.WriteLine("X-Mailer: mySMTP")
            srMessage.WriteLine("")
            srMessage.WriteLine("This is a multi-part message in MIME format.")
            srMessage.WriteLine("")

            'Content part 1
            srMessage.WriteLine("------=_NextPart_000_0007_01C2B2AD.4053DF40")
            srMessage.WriteLine("Content-Type: text/plain;")
            srMessage.WriteLine("" + vbTab + "charset = ""iso-8859-1""")
            srMessage.WriteLine("Content-Transfer-Encoding: quoted-printable")
            srMessage.WriteLine("")
            srMessage.WriteLine("I'm sorry, I'm not able to deliver your message due to following reasons,")
            srMessage.WriteLine("Mail From: " + MailInfo.MailFrom)
            For Each item In MailInfo.MailTo
                srMessage.WriteLine("MailTo: " + item)
            Next
            srMessage.WriteLine("Subject: " + MailInfo.Subject)
            srMessage.WriteLine("Date: " + MailInfo.MailDate)
            srMessage.WriteLine("")
            For Each reason In MailInfo.FailReason
                srMessage.WriteLine(reason)
            Next
            srMessage.WriteLine("")

            'Content part 2
            srMessage.WriteLine("------=_NextPart_000_0007_01C2B2AD.4053DF40")
            srMessage.WriteLine("Content-Type: text/html;")
            srMessage.WriteLine("" + vbTab + "charset = ""iso-8859-1""")
            srMessage.WriteLine("Content-Transfer-Encoding: quoted-printable")
            srMessage.WriteLine("")
            srMessage.WriteLine("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">")
            srMessage.WriteLine("<HTML><HEAD>")
            srMessage.WriteLine("</HEAD>")
            srMessage.WriteLine("<BODY>")
            srMessage.WriteLine("<P>I'm sorry, I'm not able to deliver your message due to following reasons,</P>")
            srMessage.WriteLine("<P>Mail From: " + MailInfo.MailFrom + "<BR>")
            For Each item In MailInfo.MailTo
                srMessage.WriteLine("MailTo: " + item + "<BR>")
            Next
            srMessage.WriteLine("Subject: " + MailInfo.Subject + "<BR>")
            srMessage.WriteLine("Date: " + MailInfo.MailDate + "</P>")
            srMessage.WriteLine("<P>")
            For Each reason In MailInfo.FailReason
                srMessage.WriteLine(reason + "<BR>")
            Next
            srMessage.WriteLine("</P>")

            srMessage.WriteLine("</BODY></HTML>")
            srMessage.WriteLine("")
            srMessage.WriteLine("------=_NextPart_000_0007_01C2B2AD.4053DF40--")
            srMessage.WriteLine("")
            srMessage.Flush()

            srMessage.Close()
        End If

    End Sub

End Class
