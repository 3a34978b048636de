' STAND-IN for the outside hardware id library BeldeNo.HardwareID: reads what this machine
' offers under Mono (network cards, /sys and /proc) and leaves the rest empty.
Imports System.Net.NetworkInformation

Namespace BeldeNo.HardwareID

    Public Class NIC
        Public MAC As String
    End Class

    Public Class HD
        Public SerialNumber As String
    End Class

    Public Class CPU
        Public ProcessorID As String
    End Class

    Public Class MB
        Public SerialNumber As String = ""
    End Class

    Public Class HardwareID
        Public NICs As New ArrayList
        Public HDs As New ArrayList
        Public CPUs As New ArrayList
        Public MB As New MB

        Private Shared Function ReadFile(ByVal FileName As String) As String
            Try
                Return File.ReadAllText(FileName).Trim
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Sub GetNIC(ByVal IncludeVirtual As Boolean)
            For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                    NICs.Add(New NIC With {.MAC = ni.GetPhysicalAddress().ToString})
                End If
            Next
        End Sub

        Public Sub GetHD(ByVal IncludeRemovable As Boolean)
            If Not Directory.Exists("/sys/block") Then Return
            For Each dev As String In Directory.GetDirectories("/sys/block")
                Dim serial As String = ReadFile(Path.Combine(dev, "device/serial"))
                If serial <> "" Then HDs.Add(New HD With {.SerialNumber = serial})
            Next
        End Sub

        Public Sub GetMB()
            MB.SerialNumber = ReadFile("/sys/class/dmi/id/board_serial")
        End Sub

        Public Sub GetCPU(ByVal AllCores As Boolean)
            For Each line As String In ReadFile("/proc/cpuinfo").Split(ControlChars.Lf)
                If line.StartsWith("model name") Then
                    CPUs.Add(New CPU With {.ProcessorID = line.Substring(line.IndexOf(":") + 1).Trim})
                    Exit For
                End If
            Next
        End Sub

        Public Shared Function GetMD5(ByVal Text As String) As String
            Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(Text))).Replace("-", "")
            End Using
        End Function
    End Class
End Namespace
