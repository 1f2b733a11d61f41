Imports System.IO
Imports System.Text

Namespace SegurancaMisterChef

    Public Class ClasseCriptografia

        ''' <summary>
        ''' Auto selects the Unicode entry point. Only the serial is wanted, so both name buffers
        ''' are passed as Nothing with size 0.
        ''' </summary>
        Private Declare Auto Function GetVolumeInformation Lib "kernel32.dll" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As StringBuilder, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As UInteger, ByRef lpMaximumComponentLength As UInteger, ByRef lpFileSystemFlags As UInteger, ByVal lpFileSystemNameBuffer As StringBuilder, ByVal nFileSystemNameSize As Integer) As Boolean

        ''' <summary>
        ''' Número de série do disco: no Windows o serial do volume do sistema (8 dígitos hexadecimais);
        ''' nos demais sistemas o serial do primeiro disco em /sys/block e, sem ele, /etc/machine-id.
        ''' "" quando nada pode ser lido.
        ''' </summary>
        Public Function RetornaSerialHD() As String
            Try
                ' On Windows the result is always the volume serial or "". It never falls through
                ' to the Linux sources below.
                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    Dim Serial As UInteger, Tamanho As UInteger, Flags As UInteger
                    ' GetPathRoot reduces the system folder to its drive root, whose volume serial
                    ' is read.
                    If GetVolumeInformation(Path.GetPathRoot(Environment.SystemDirectory), Nothing, 0, Serial, Tamanho, Flags, Nothing, 0) Then
                        ' X8 pads to eight uppercase hex digits: serial 6699 gives "00001A2B".
                        Return Serial.ToString("X8")
                    End If
                    Return ""
                End If

                If Directory.Exists("/sys/block") Then
                    Dim Discos() As String = Directory.GetDirectories("/sys/block")
                    ' Sorting keeps the choice of first disk the same on every run.
                    Array.Sort(Discos)
                    For Each Disco As String In Discos
                        Dim Nome As String = Path.GetFileName(Disco)
                        ' Devices whose names start with loop, ram, zram, dm- or sr are skipped.
                        If Nome.StartsWith("loop") Or Nome.StartsWith("ram") Or Nome.StartsWith("zram") Or Nome.StartsWith("dm-") Or Nome.StartsWith("sr") Then Continue For
                        For Each Arquivo As String In New String() {Disco & "/serial", Disco & "/device/serial"}
                            ' The first non-blank serial wins. The file is read once to test it
                            ' and again to return it.
                            If File.Exists(Arquivo) AndAlso File.ReadAllText(Arquivo).Trim <> "" Then Return File.ReadAllText(Arquivo).Trim
                        Next
                    Next
                End If

                ' Reached only when no disk serial was found.
                If File.Exists("/etc/machine-id") Then Return File.ReadAllText("/etc/machine-id").Trim
            Catch Err As Exception
            End Try
            ' Reached when nothing could be read or any read threw an error.
            Return ""
        End Function

    End Class

End Namespace
