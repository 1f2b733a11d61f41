Imports System.Net
Imports System.Net.Mail

Namespace ClassesMisterChefNet

    Public Class ClassesInternet

        ''' <summary>
        ''' Abre a conexão Dial-Up (wininet, somente Windows). Devolve o código de erro do Windows, 0 quando conecta.
        ''' </summary>
        Public Declare Function InternetDial Lib "wininet.dll" (ByVal hwndParent As Integer, ByVal lpszConnectoid As String, ByVal dwFlags As Integer, ByRef lpdwConnection As Integer, ByVal dwReserved As Integer) As Integer

        ''' <summary>
        ''' Envia a mensagem em HTML com o arquivo anexo pelo servidor SMTP (porta 25). False quando o envio falha.
        ''' </summary>
        Public Function EnviarEmail(ByVal Para As String, ByVal De As String, ByVal ServidorSmtp As String, ByVal Assunto As String, ByVal Anexo As String, ByVal Mensagem As String, ByVal Usuario As String, ByVal Senha As String) As Boolean
            EnviarEmail = False
            Try
                Using Email As New MailMessage(De, Para, Assunto, Mensagem)
                    Email.IsBodyHtml = True
                    If Anexo <> "" Then Email.Attachments.Add(New Attachment(Anexo))

                    Using Smtp As New SmtpClient(ServidorSmtp, 25)
                        Smtp.Credentials = New NetworkCredential(Usuario, Senha)
                        Smtp.Send(Email)
                    End Using
                End Using

                EnviarEmail = True
            Catch Err As Exception
                OpenFuncao.RotinaErro = "EnviarEmail"
                OpenFuncao.MontaInsertErro(Err.Message)
            End Try
        End Function

    End Class

End Namespace
