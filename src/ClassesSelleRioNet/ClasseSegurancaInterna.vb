Imports System.IO
Imports System.Text

Namespace ClassesSelleRioNet

    Public Class ClasseSegurancaInterna

        Private Const ArquivoLicenca As String = "C:\Ms\MisterChefNet\Licenca.seg"

        ''' <summary>
        ''' Devolve o texto do arquivo de licença, "" quando ele não existe, ou uma mensagem
        ''' começando com "Erro" quando não pode ser lido.
        ''' </summary>
        Public Function VerificaSeguranca() As String
            Try
                If Not File.Exists(ArquivoLicenca) Then Return ""
                Return File.ReadAllText(ArquivoLicenca, New UTF8Encoding(False))
            Catch Err As Exception
                Return "Erro ao ler o arquivo de licença: " & Err.Message
            End Try
        End Function

    End Class

End Namespace
