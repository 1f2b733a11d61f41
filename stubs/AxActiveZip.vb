' Stand-in for the ActiveZip ActiveX control (COM), which is not available here. It does the
' same zip work through SharpZipLib: CreateZip / AddFile / Close write an archive, OpenZip /
' ExtractFile / Close read one, and a Password set before CreateZip / OpenZip encrypts or
' decrypts the entries (ZipCrypto).
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace AxACTIVEZIPLib

    Public Class AxActiveZip
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Property Password As String = ""
        Public Property PreservePaths As Boolean
        Public Property BasePath As String = ""
        ' Saved state of the ActiveX control; nothing is kept in it here.
        Public Property OcxState As System.Windows.Forms.AxHost.State

        Private Escrita As ZipOutputStream
        Private Leitura As ZipFile

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ' Starts a new archive at Arquivo; Comentario is the archive comment.
        Public Sub CreateZip(ByVal Arquivo As String, ByVal Comentario As String)
            Close()
            Escrita = New ZipOutputStream(File.Create(Arquivo))
            If Password <> "" Then Escrita.Password = Password
            If Comentario <> "" Then Escrita.SetComment(Comentario)
        End Sub

        ' Adds the file to the archive being created, under Pasta inside the archive when given.
        Public Sub AddFile(ByVal Arquivo As String, ByVal Pasta As String)
            Dim Nome As String = Path.GetFileName(Arquivo)
            If PreservePaths Then
                Nome = Arquivo
                If BasePath <> "" AndAlso Arquivo.StartsWith(BasePath) Then Nome = Arquivo.Substring(BasePath.Length)
            End If
            If Pasta <> "" Then Nome = Pasta & "/" & Nome
            Dim Entrada As New ZipEntry(ZipEntry.CleanName(Nome))
            Entrada.DateTime = File.GetLastWriteTime(Arquivo)
            Entrada.Size = New FileInfo(Arquivo).Length
            Escrita.PutNextEntry(Entrada)
            Using Origem As FileStream = File.OpenRead(Arquivo)
                Origem.CopyTo(Escrita)
            End Using
            Escrita.CloseEntry()
        End Sub

        ' Opens an existing archive for extraction.
        Public Sub OpenZip(ByVal Arquivo As String)
            Close()
            Leitura = New ZipFile(Arquivo)
            If Password <> "" Then Leitura.Password = Password
        End Sub

        ' Writes the named entry into BasePath, with its folders only when PreservePaths is True.
        Public Sub ExtractFile(ByVal Nome As String)
            Dim Entrada As ZipEntry = Leitura.GetEntry(ZipEntry.CleanName(Nome))
            If Entrada Is Nothing Then Throw New FileNotFoundException("Arquivo " & Nome & " não está no zip.")
            Dim Destino As String = Path.Combine(BasePath, If(PreservePaths, Entrada.Name, Path.GetFileName(Entrada.Name)))
            If Path.GetDirectoryName(Destino) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(Destino))
            Using Origem As Stream = Leitura.GetInputStream(Entrada), Saida As FileStream = File.Create(Destino)
                Origem.CopyTo(Saida)
            End Using
        End Sub

        ' Writes the archive being created, or releases the one opened, and ends the session.
        Public Sub Close()
            If Escrita IsNot Nothing Then Escrita.Close()
            If Leitura IsNot Nothing Then Leitura.Close()
            Escrita = Nothing
            Leitura = Nothing
        End Sub

    End Class

End Namespace
