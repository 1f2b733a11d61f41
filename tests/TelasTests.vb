' Jobs 5 to 10 on each brand screen (FRM_Bematech, FRM_Daruma, FRM_Epson: each its own code).
Public Class TelasTests
    Inherits TesteBase

    <Theory>
    <InlineData("Bematech", "BEF000451.mfd")>
    <InlineData("Daruma", "EP000451.IC7")>
    <InlineData("Epson", "EP000451.txt")>
    Public Sub AoAbrirListaOsArquivosDaPasta(ByVal Marca As String, ByVal NaoListado As String)
        Dim Brand As New Tela(Marca)
        Directory.CreateDirectory(Brand.Pasta)
        ' The second file differs from the listed one in its extension or in its prefix, so the
        ' listing filters on both.
        File.WriteAllText(Path.Combine(Brand.Pasta, Brand.Prefixo & "000451.IC7"), "")
        File.WriteAllText(Path.Combine(Brand.Pasta, NaoListado), "")
        Brand.Abre()
        ' Both date fields start at today, while the listed row's date comes from the .IC7
        ' extension.
        Assert.Equal(Today.ToShortDateString, Brand.Data("txtDataInicio").Text)
        Assert.Equal(Today.ToShortDateString, Brand.Data("txtDataFim").Text)
        Assert.Equal({"18/12/2007"}, Brand.Coluna("Data"))
        Assert.EndsWith(Brand.Prefixo & "000451.IC7", Brand.Coluna("Arquivo")(0))
    End Sub

    ' The Bematech folder is the one that BemaFI32.ini names, not a fixed one.
    <Fact>
    Public Sub BematechListaAPastaDoBemaFI32()
        ' The Path under [Sistema] in BemaFI32.ini decides which folder the Bematech screen lists.
        File.WriteAllText("C:\WINDOWS\System32\BemaFI32.ini", "[Sistema]" & vbCrLf & "Path=C:\Cotepe\" & vbCrLf)
        Directory.CreateDirectory("C:\Cotepe")
        File.WriteAllText(Path.Combine("C:\Cotepe", "BEF000451.IC7"), "")
        Dim Brand As Tela = New Tela("Bematech").Abre()
        Assert.Equal({"18/12/2007"}, Brand.Coluna("Data"))
        Assert.EndsWith(Path.Combine("C:\Cotepe", "BEF000451.IC7"), Brand.Coluna("Arquivo")(0))
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub GeraUmArquivoPorDiaDoPeriodo(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).Abre()
        ' A period of three days produces one file per day, and the extension's first letter
        ' advances with the day: 14 gives .ECQ, 15 .FCQ and 16 .GCQ.
        Brand.Periodo(#12/14/2026#, #12/16/2026#)
        Responder("Yes", "OK")
        Brand.Menu(0)
        Assert.Equal({".ECQ", ".FCQ", ".GCQ"}, Brand.Extensoes())
        Assert.Equal({"14/12/2026", "15/12/2026", "16/12/2026"}, Brand.Coluna("Data"))
        Assert.True(Mostrou("Operação realizada com sucesso !"))
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub PeriodoInvertidoOuFalhaDaImpressoraNaoGera(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).Abre()
        Brand.Periodo(#12/16/2026#, #12/14/2026#)
        ' An inverted period is refused at the button before anything is generated.
        CType(Brand.Janela.Controls.Find("btnArquivo", True)(0), Button).PerformClick()
        Assert.True(Mostrou("A data inicial não pode ser maior que a data final !"))
        Brand.Periodo(#12/14/2026#, #12/16/2026#)
        ' An unsupported model makes generation fail after confirmation: the error is shown, the
        ' success message is not, and no file is created.
        Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF = "SWEDA MFD"
        Responder("Yes")
        Brand.Menu(0)
        Assert.True(Mostrou("Erro ao gerar o arquivo Cotepe"))
        Assert.False(Mostrou("Operação realizada com sucesso !"))
        Assert.Empty(Brand.Extensoes())
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub SelecionaPeloPeriodo(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).ComTresDias()
        Brand.Periodo(#12/15/2026#, #12/16/2026#)
        ' Selecting by period keeps only the rows whose dates fall inside it, 15 and 16 out of the
        ' three days.
        Brand.Menu(1)
        Assert.Equal({"15/12/2026", "16/12/2026"}, Brand.Coluna("Data"))
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub MarcaEDesmarcaSoOsSelecionados(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).ComTresDias()
        Brand.Periodo(#12/15/2026#, #12/16/2026#)
        Brand.Menu(1)
        Brand.Menu(2)
        Assert.Equal({"Checked", "Checked"}, Brand.Coluna("Marcar"))
        ' Widening the period and selecting again brings the 14th back unchecked, while the rows
        ' already marked keep their marks.
        Brand.Periodo(#12/14/2026#, #12/16/2026#)
        Brand.Menu(1)
        Assert.Equal({"Unchecked", "Checked", "Checked"}, Brand.Coluna("Marcar"))
        ' Unmarking clears every row, including those just selected.
        Brand.Menu(3)
        Assert.Equal({"Unchecked", "Unchecked", "Unchecked"}, Brand.Coluna("Marcar"))
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub EnviaOsMarcadosZipadosPorEmail(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).ComTresDias()
        Brand.Periodo(#12/15/2026#, #12/16/2026#)
        Brand.Menu(1)
        Brand.Menu(2)
        Directory.CreateDirectory("C:\Ms\Sellerionet")
        ' The SMTP account and password are read from the section named after the brand.
        File.WriteAllText("C:\Ms\Sellerionet\Sellerionet.ini", "[" & Marca & "]" & vbCrLf & "Usuario Smtp=conta@loja.example" & vbCrLf & "Senha Smtp=segredo" & vbCrLf)
        Using Servidor As New ServidorSmtp
            Responder("cliente@loja.example", "contador@escritorio.example", "Yes", "OK")
            Brand.Menu(4)
            Assert.True(Mostrou("E-mail enviado com sucesso !"))
            ' The zip holds only the two marked files, and the server receives the ini's account
            ' and password.
            Assert.Equal({Brand.Prefixo & "000451.FCQ", Brand.Prefixo & "000451.GCQ"}, ServidorSmtp.ArquivosDoZip(Servidor.Mensagens.Single()))
            Assert.Equal({"conta@loja.example", "segredo"}, Servidor.Contas)
        End Using
        Dim Ini As String = File.ReadAllText("C:\Ms\Sellerionet\Sellerionet.ini")
        ' Both addresses answered in the prompts are saved back into the ini after a successful
        ' send.
        Assert.Contains("Email Cliente=cliente@loja.example", Ini)
        Assert.Contains("Email Contador=contador@escritorio.example", Ini)
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub EmailInvalidoOuListaVaziaNaoEnvia(ByVal Marca As String)
        Dim Brand As Tela = New Tela(Marca).Abre()
        Brand.Menu(4)
        Assert.True(Mostrou("Nenhum arquivo na lista para ser enviado !"))
        Brand.Janela.Close()
        Brand = New Tela(Marca).ComTresDias()
        ' Marking without selecting by period first marks all three rows, so the list is not empty
        ' when the invalid address is entered.
        Brand.Menu(2)
        Responder("cliente.loja.example")
        Brand.Menu(4)
        Assert.True(Mostrou("E-mail inválido"))
        ' An invalid address stops the send before anything is saved, so the ini is never created.
        Assert.False(File.Exists("C:\Ms\Sellerionet\Sellerionet.ini"))
    End Sub
End Class
