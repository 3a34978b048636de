''' <summary>
''' What a queue knows of one queued mail file, read from its [HEADER] block and its message headers.
''' </summary>
''' <remarks>LifeBeginPos is the byte offset of the "M-Life:" line, LifeEndPos the offset just after its value.</remarks>
Public Class qFILEINFO
    Public Key As String            ' file name without extension
    Public FileName As String       ' file name in the queue folder
    Public MailFrom As String = ""
    Public MailTo As New ArrayList
    Public Subject As String = ""
    Public MailDate As String = ""
    Public FailReason As New ArrayList
    Public Life As Integer
    Public LifeBeginPos As Integer
    Public LifeEndPos As Integer

    ''' <summary>
    ''' Reads the queue header (M-From, M-To, M-Life, M-Fail) and the Subject and Date of the message.
    ''' </summary>
    Public Shared Function Parse(ByVal FilePath As String) As qFILEINFO
        Dim fi As New qFILEINFO
        fi.FileName = Path.GetFileName(FilePath)
        fi.Key = Path.GetFileNameWithoutExtension(FilePath)
        Dim text As String = Encoding.ASCII.GetString(File.ReadAllBytes(FilePath))
        Dim pos As Integer = 0
        Dim inHeader As Boolean = False
        Dim headerDone As Boolean = False
        While pos < text.Length
            Dim eol As Integer = text.IndexOf(vbLf, pos)
            If eol < 0 Then eol = text.Length
            Dim line As String = text.Substring(pos, eol - pos).TrimEnd(ControlChars.Cr)
            If line = "[HEADER]" Then
                inHeader = True
            ElseIf line = "[/HEADER]" Then
                inHeader = False
                headerDone = True
            ElseIf inHeader AndAlso line.StartsWith("M-From:") Then
                fi.MailFrom = line.Substring(7).Trim
            ElseIf inHeader AndAlso line.StartsWith("M-To:") Then
                fi.MailTo.Add(line.Substring(5).Trim)
            ElseIf inHeader AndAlso line.StartsWith("M-Fail:") Then
                fi.FailReason.Add(line.Substring(7).Trim)
            ElseIf inHeader AndAlso line.StartsWith("M-Life:") Then
                fi.LifeBeginPos = pos
                fi.LifeEndPos = pos + line.Length
                fi.Life = Integer.Parse(line.Substring(7).Trim)
            ElseIf Not headerDone OrElse inHeader Then
            ElseIf line = "" Then
                Exit While ' end of the message headers
            ElseIf fi.Subject = "" AndAlso line.StartsWith("Subject:", StringComparison.OrdinalIgnoreCase) Then
                fi.Subject = line.Substring(8).Trim
            ElseIf fi.MailDate = "" AndAlso line.StartsWith("Date:", StringComparison.OrdinalIgnoreCase) Then
                fi.MailDate = line.Substring(5).Trim
            End If
            pos = eol + 1
        End While
        Return fi
    End Function
End Class
