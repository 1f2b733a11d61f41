' The rules that the jobs rest on.
Public Class RegrasTests
    Inherits TesteBase

    <Fact>
    Public Sub ExtensaoTrazODiaOMesEOAno()
        ' The date comes from the extension alone, with no file content involved: ".IC7" gives
        ' 18/12/2007 and ".53Q" gives 05/03/2026.
        Assert.Equal("18/12/2007", Modulo.OpenFuncao.CotepeArquivoDiaMesAno(".IC7"))
        Assert.Equal("05/03/2026", Modulo.OpenFuncao.CotepeArquivoDiaMesAno(".53Q"))
    End Sub

    <Fact>
    Public Sub PeriodoValido()
        ' Equal start and end dates are accepted; a start after the end and an impossible date
        ' such as 31/02 are refused.
        Assert.True(Modulo.OpenFuncao.VerificaPeriodoValido("14/12/2026", "14/12/2026"))
        Assert.False(Modulo.OpenFuncao.VerificaPeriodoValido("15/12/2026", "14/12/2026"))
        Assert.False(Modulo.OpenFuncao.VerificaPeriodoValido("31/02/2026", "14/12/2026"))
        ' The accepted period shows no message, and the two refusals together add exactly two.
        Assert.Equal(2, Mostrados.Count)
    End Sub

    <Fact>
    Public Sub EnderecoDeEmail()
        Assert.True(Modulo.OpenFuncao.ValidaEMail("contador@escritorio.example"))
        ' An address with a space and no @ is refused and the refusal is shown to the user.
        Assert.False(Modulo.OpenFuncao.ValidaEMail("contador escritorio.example"))
        Assert.True(Mostrou("E-mail inválido"))
    End Sub

    <Fact>
    Public Sub ArquivoIniGuardaAsOutrasChaves()
        ' A key that is missing returns the given default.
        Dim Ini As String = "C:\Ms\Sellerionet\Sellerionet.ini"
        Assert.Equal("padrão", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Email Cliente", "padrão", Ini))
        Modulo.OpenFuncao.EscreveDadoArquivoIni("Dados", "Loja", "2", Ini)
        Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Cliente", "a@loja.example", Ini)
        Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Contador", "b@escritorio.example", Ini)
        ' Writing Email Cliente a second time replaces its value, and the keys written in between,
        ' in both sections, keep theirs.
        Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Cliente", "c@loja.example", Ini)
        Assert.Equal("2", Modulo.OpenFuncao.LeDadoArquivoIni("Dados", "Loja", "", Ini))
        Assert.Equal("c@loja.example", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Email Cliente", "", Ini))
        Assert.Equal("b@escritorio.example", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Email Contador", "", Ini))
        Assert.Equal("padrão", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Modelo", "padrão", Ini))
    End Sub

    ' A key of 1400 characters with the disk serial, renewal date and run counts in their places.
    Private Shared Function Chave(ByVal Serial As String, ByVal Renovacao As Date, ByVal Execucoes As Integer, ByVal Limite As Integer) As String
        ' Fields are placed at 1-based positions over a line of 1400 spaces, so Key - 1 gives the
        ' array index: the serial at 1131 starts at index 1130. The date text follows the current
        ' culture's short date format.
        Dim Texto As Char() = Space(1400).ToCharArray()
        Dim Campos As New Dictionary(Of Integer, String) From {{11, "01"}, {1131, Serial}, {1331, Renovacao.ToShortDateString}, {1351, CStr(Execucoes)}, {1361, CStr(Limite)}, {1371, "False"}}
        For Each Campo In Campos
            Campo.Value.CopyTo(0, Texto, Campo.Key - 1, Campo.Value.Length)
        Next
        Return New String(Texto)
    End Function

    <Fact>
    Public Sub LicencaRecusada()
        ' The real disk serial is used so that each refused key below fails on just the one field
        ' it changes.
        Dim Serial As String = New SegurancaMisterChef.ClasseCriptografia().RetornaSerialHD()
        Assert.NotEqual("", Serial)
        ' The keys are refused for a serial from another disk, for a renewal date of yesterday,
        ' and for 10 runs out of a limit of 10, so the run count is refused once it reaches the
        ' limit.
        Assert.False(Modulo.AtribuiLicenca(Chave("OUTRO-DISCO", Today.AddDays(30), 1, 10), Nothing))
        Assert.True(Mostrou("A chave de segurança 1 encontrada no seu computador não confere"))
        Assert.False(Modulo.AtribuiLicenca(Chave(Serial, Today.AddDays(-1), 1, 10), Nothing))
        Assert.True(Mostrou("Data de execução expirada !"))
        Assert.False(Modulo.AtribuiLicenca(Chave(Serial, Today.AddDays(30), 10, 10), Nothing))
        Assert.True(Mostrou("Numero máximo de execuções expirado !"))
    End Sub

    <Fact>
    Public Sub EmailRecusadoPeloServidor()
        ' An empty zip file is enough for an attachment to exist, so the send fails only because
        ' the server refuses it.
        File.WriteAllText("Cotepe.zip", "")
        Using Servidor As New ServidorSmtp(Recusa:=True)
            Assert.False(Modulo.OpenFuncaoInternet.EnviarEmail("contador@escritorio.example", "cliente@loja.example", "smtp.mail.example", "Arquivo Cotepe Zipado", "Cotepe.zip", "texto", "envio", "senha"))
        End Using
    End Sub
End Class
