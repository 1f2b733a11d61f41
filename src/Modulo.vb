' Holds module-wide state and helpers for the application: zip packing and unpacking through a
' late-bound zip control, price and number parsing, decoding of a fixed-width licence string into
' the Licenca_ fields and OpenFuncao settings, an online licence refresh guarded by an HTTP
' reachability test, operator login with permission checks, and small form, menu and list helpers.
' Most methods catch their own exceptions, report them through OpenFuncao.MontaMsgErro and
' MontaInsertErro, and return False or a default, so callers must check the result instead of
' expecting an exception. AtribuiLicenca must run before anything reads the Licenca_ fields or the
' OpenFuncao configuration it fills. ChecaInicioPrograma relies on OpenFuncao.Retorno1 and
' Retorno2 holding the result of the lookup made just before each read.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Net


Module Modulo

    ''' <summary>
    ''' Shared instances used by every method here; OpenFuncao also carries the error-routine name,
    ''' the lookup results Retorno1/Retorno2 and the configuration values that AtribuiLicenca
    ''' writes.
    ''' </summary>
    Public OpenFuncao As New ClassesMisterChefNet.ClasseFuncoesGerais
    Public OpenFuncaoInternet As New ClassesMisterChefNet.ClassesInternet
    Public OpenECF As New MisterNetECF.ClassesFiscais


    Public ConfigSenhaZip As Object = "<SENHA_ZIP>"

    ''' <summary>
    ''' Both strings are concatenated once, when the module is first touched, from the OpenFuncao
    ''' values at that moment; later changes to server, database or credentials are not picked up.
    ''' With Pooling = false, each connection opened with them creates a new physical connection.
    ''' </summary>
    Public ConexaoSemTimeOut As String = "data source=" & OpenFuncao.ServidorDados & ";DataBase=" & OpenFuncao.BancoDados & ";UID=" & OpenFuncao.UsuarioDados & "; pwd=" & OpenFuncao.SenhaDados & ";Pooling = false;"
    Public ConexaoSemTimeOutLocal As String = "data source=" & OpenFuncao.ServidorDadosLocal & ";DataBase=" & OpenFuncao.BancoDados & ";UID=" & OpenFuncao.UsuarioDadosLocal & "; pwd=" & OpenFuncao.SenhaDadosLocal & ";Pooling = false;"

    ''' <summary>
    ''' Counts failed password attempts in ChecaInicioPrograma; it lives for the whole process and
    ''' is only ever incremented in this module, never reset.
    ''' </summary>
    Private ArmazenaTentativa As Integer = 0
    Public VazioTxt As String = ""
    ''' <summary>
    ''' Request and response are module-level, so each Checkconnection call overwrites them; the
    ''' response is closed and cleared in that method's Finally block.
    ''' </summary>
    Private webreq As HttpWebRequest
    Private webresp As HttpWebResponse

    '##### Variaveis de Licença
    Public Licenca_Data_Renovacao As String
    ''' <summary>
    ''' Filled only by AtribuiLicenca. The Boolean flags whose key slice is blank are not assigned
    ''' there, so they keep their previous value (False on first use) instead of being reset.
    ''' </summary>
    Public Licenca_Trava As Boolean
    Public Licenca_Office As Boolean
    Public Licenca_Office_Quantidade As String
    Public Licenca_BalcaoNFD As Boolean
    Public Licenca_MesaNFD As Boolean
    Public Licenca_CartaoNFD As Boolean
    Public Licenca_EntregaNFD As Boolean
    Public Licenca_TouchNFD As Boolean
    Public Licenca_BalcaoECF As Boolean
    Public Licenca_MesaECF As Boolean
    Public Licenca_CartaoECF As Boolean
    Public Licenca_EntregaECF As Boolean
    Public Licenca_TouchECF As Boolean
    Public Licenca_TEF As Boolean
    Public Licenca_MT As Integer
    Public Licenca_RF As Integer
    Public Licenca_Pocket As Integer
    Public Licenca_Multilojas As Boolean
    Public Licenca_Multilojas_Lojas As Integer
    Public Licenca_Monitoramento As Integer
    Public Licenca_DiretorioSite As String
    Public Licenca_VersaoLiberada As String
    Public Licenca_Portaria As Boolean
    Public Licenca_Portaria_Quantidade As String
    Public Licenca_WebService As String
    Public Licenca_TerminalServer As String
    Public Licenca_Vendas As String
    Public Licenca_Revenda As Boolean


    ''' <summary>
    ''' Extracts a single entry from an existing zip into Caminho through a late-bound control that
    ''' must expose Password, OpenZip, PreservePaths, BasePath, ExtractFile and Close. Paths are
    ''' joined by plain concatenation, so CaminhoZIP and Caminho must end with a separator. Returns
    ''' True only when every step ran without an exception.
    ''' </summary>
    Public Function ZipExtrairArquivo(ByVal Controle As Object, ByVal CaminhoZIP As String, ByVal NomeArquivoZip As String, ByVal Caminho As String, ByVal NomeArquivo As String, ByVal Senha As String) As Boolean
        ZipExtrairArquivo = False

        Try
            If Not File.Exists(CaminhoZIP & NomeArquivoZip) Then
                OpenFuncao.MontaMsgBox("Arquivo " & CaminhoZIP & NomeArquivoZip & " nao foi encontrado !", 2, OpenFuncao.paf_nome)
                Exit Function
            End If

            ' The target folder is created first so that BasePath points to an existing directory.
            VerificaDiretorio(Caminho)

            '### Caso exista o arquivo, deleta a versao antiga
            If File.Exists(Caminho & NomeArquivo) Then
                ' An existing copy is removed before extraction, so after a later failure the old
                ' file is already gone.
                File.Delete(Caminho & NomeArquivo)
            End If

            ' The password is set before OpenZip so the archive is opened with it; the inner
            ' Finally closes the zip even when ExtractFile throws, and the outer Catch then
            ' reports the error.
            Controle.Password = Senha
            Controle.OpenZip(CaminhoZIP & NomeArquivoZip)
            Try
                ' PreservePaths = False places the entry directly in Caminho, ignoring any folder
                ' stored inside the archive.
                Controle.PreservePaths = False
                Controle.BasePath = Caminho
                Controle.ExtractFile(NomeArquivo)
            Finally
                Controle.Close()
            End Try

            ZipExtrairArquivo = True

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates the folder when missing; Directory.CreateDirectory also creates any missing parent
    ''' folders. Errors are shown and logged, not rethrown.
    ''' </summary>
    Public Sub VerificaDiretorio(ByVal Caminho As String)
        OpenFuncao.RotinaErro = "VerificaDiretorio"

        Try
            If Not Directory.Exists(Caminho) Then
                Directory.CreateDirectory(Caminho)
            End If

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Formats with 11 decimals and then cuts the last 9 characters, which leaves 2 decimals
    ''' truncated rather than rounded: "1.239" becomes "1,23900000000" under a comma-decimal culture
    ''' and then "1,23". Nothing or "" gives "0,00". Text that cannot be converted makes
    ''' FormatNumber throw, and the function then returns Nothing after logging.
    ''' </summary>
    Public Function FormataPreco(ByVal Preco As String) As String
        OpenFuncao.RotinaErro = "_FormataPreco"

        Try
            If Preco = Nothing Then
                FormataPreco = "0,00"
                Exit Function
            End If

            If Preco <> "" Then
                FormataPreco = FormatNumber(Preco, 11)
                ' Mid is 1-based, so taking Length - 9 characters from position 1 drops exactly
                ' the 9 extra decimal digits.
                FormataPreco = Mid(FormataPreco, 1, FormataPreco.Length - 9)
            Else
                FormataPreco = "0,00"
            End If

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Parses with the current culture and maps Nothing or whitespace-only text to 0. Invalid text
    ''' throws inside CType, is reported, and the function returns its default of 0, so callers
    ''' cannot tell bad input from zero.
    ''' </summary>
    Public Function CDbl2(ByVal Texto As String) As Double
        ' RotinaErro is appended to here rather than replaced, so the text grows with each call
        ' until another routine assigns it outright.
        OpenFuncao.RotinaErro = OpenFuncao.RotinaErro & "_CDbl2"

        Try
            If Texto = Nothing Then
                CDbl2 = 0
                Exit Function
            End If
            If Texto.Trim = "" Then
                CDbl2 = 0
            Else
                CDbl2 = CType(Texto, Double)
            End If

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decodes a fixed-width key in which every setting sits at a fixed 1-based position read with
    ''' Mid; slices past the end of the string come back empty. The checks run in order (disk
    ''' serial, expiry date, run count, minimum version), and the first failure shows a message and
    ''' returns False. Fields assigned before that point are kept, so a failed call can leave the
    ''' licence state partly updated.
    ''' </summary>
    Public Function AtribuiLicenca(ByVal ChaveGeral As String, ByVal Formulario As Object) As Boolean
        OpenFuncao.RotinaErro = OpenFuncao.RotinaErro & "_AtribuiLicenca1"

        AtribuiLicenca = False

        Try
            Dim OpenCript As New SegurancaMisterChef.ClasseCriptografia
            Dim Serial As String = OpenCript.RetornaSerialHD()

            ' The serial returned by RetornaSerialHD must match characters 1131–1230 of the key,
            ' compared case-insensitively after trimming the key slice.
            If UCase(Serial) <> Trim(UCase(Mid(ChaveGeral, 1131, 100))) Then
                OpenFuncao.MontaMsgBox("A chave de segurança 1 encontrada no seu computador não confere com a da sua licença, entre em contato com seu revendedor !", 3, "Segurança Gourmet.net")
                Exit Function
            End If

            Licenca_Data_Renovacao = Trim(UCase(Mid(ChaveGeral, 1331, 10)))
            ' CBool accepts text such as "True", "False" or numeric text; any other value throws
            ' and lands in the Catch, so the function returns False.
            Licenca_Trava = CBool(Trim(UCase(Mid(ChaveGeral, 1371, 10))))
            OpenFuncao.ConfigLicenca = Mid(ChaveGeral, 1, 10).Trim
            OpenFuncao.CaixaNumero = CDbl(Mid(ChaveGeral, 11, 2).Trim)
            ' Both numbers come from the same two characters at position 11; TerminalNumero is
            ' that value plus 31, so a field of "02" gives CaixaNumero 2 and TerminalNumero 33.
            OpenFuncao.TerminalNumero = CDbl(Mid(ChaveGeral, 11, 2).Trim) + 31

            If DateDiff(DateInterval.Day, DateValue(Now.ToShortDateString), CDate(Trim(UCase(Mid(ChaveGeral, 1331, 10))))) <= 7 Then
            End If

            ' Only dates strictly after the renewal date fail, so the key still works on the
            ' renewal date itself.
            If DateValue(Now.ToShortDateString) > CDate(Trim(UCase(Mid(ChaveGeral, 1331, 10)))) Then
                OpenFuncao.MontaMsgBox("Data de execução expirada !" & Chr(13) & "É necessário autenticar novamente no site !", 3, "Segurança Gourmet.net")
                Exit Function
            End If

            ' Characters 1351 and 1361 are compared as numbers; once the first reaches the second
            ' (for example 50 against 50) the key is refused.
            If CDbl2((Mid(ChaveGeral, 1351, 10).Trim())) >= CDbl2((Mid(ChaveGeral, 1361, 10).Trim())) Then
                OpenFuncao.MontaMsgBox("Numero máximo de execuções expirado !" & Chr(13) & "É necessário autenticar novamente no site !", 3, "Segurança Gourmet.net")
                Exit Function
            End If

            OpenFuncao.ConfigProprietarioLicenca = UCase(Mid(ChaveGeral, 31, 100)).Trim
            OpenFuncao.ConfigNomeFantasia = UCase(Mid(ChaveGeral, 131, 100)).Trim
            OpenFuncao.ConfigEndereco = UCase(Mid(ChaveGeral, 231, 100)).Trim
            OpenFuncao.ConfigCidade = UCase(Mid(ChaveGeral, 531, 100)).Trim
            OpenFuncao.ConfigEstado = UCase(Mid(ChaveGeral, 631, 100)).Trim
            OpenFuncao.ConfigCEP = UCase(Mid(ChaveGeral, 731, 100)).Trim
            OpenFuncao.ConfigTelefone = UCase(Mid(ChaveGeral, 831, 100)).Trim
            OpenFuncao.ConfigFax = UCase(Mid(ChaveGeral, 931, 100)).Trim
            OpenFuncao.ConfigCNPJ = UCase(Mid(ChaveGeral, 1031, 50)).Trim
            OpenFuncao.ConfigIE = UCase(Mid(ChaveGeral, 1081, 50)).Trim


            '####### Carrega as variaveis de licenca
            If Mid(ChaveGeral, 1401, 10).Trim <> "" Then
                ' A value above 1 enables the module and stores the count. Otherwise CBool decides
                ' the flag ("1" gives True, "0" gives False) and the count is stored as Val of the
                ' same text, converted to String.
                If Val(Mid(ChaveGeral, 1401, 10).Trim) > 1 Then
                    Licenca_Office = True
                    Licenca_Office_Quantidade = Val(Mid(ChaveGeral, 1401, 10).Trim)
                Else
                    Licenca_Office = CBool(Mid(ChaveGeral, 1401, 10).Trim)
                    Licenca_Office_Quantidade = Val(Mid(ChaveGeral, 1401, 10).Trim)
                End If
            End If

            If Mid(ChaveGeral, 1411, 1).Trim <> "" Then Licenca_BalcaoNFD = CBool(Mid(ChaveGeral, 1411, 1).Trim)
            If Mid(ChaveGeral, 1412, 1).Trim <> "" Then Licenca_MesaNFD = CBool(Mid(ChaveGeral, 1412, 1).Trim)
            If Mid(ChaveGeral, 1413, 1).Trim <> "" Then Licenca_CartaoNFD = CBool(Mid(ChaveGeral, 1413, 1).Trim)
            If Mid(ChaveGeral, 1414, 1).Trim <> "" Then Licenca_EntregaNFD = CBool(Mid(ChaveGeral, 1414, 1).Trim)
            If Mid(ChaveGeral, 1415, 1).Trim <> "" Then Licenca_TouchNFD = CBool(Mid(ChaveGeral, 1415, 1).Trim)

            If Mid(ChaveGeral, 1511, 1).Trim <> "" Then Licenca_BalcaoECF = CBool(Mid(ChaveGeral, 1511, 1).Trim)
            If Mid(ChaveGeral, 1512, 1).Trim <> "" Then Licenca_MesaECF = CBool(Mid(ChaveGeral, 1512, 1).Trim)
            If Mid(ChaveGeral, 1513, 1).Trim <> "" Then Licenca_CartaoECF = CBool(Mid(ChaveGeral, 1513, 1).Trim)
            If Mid(ChaveGeral, 1514, 1).Trim <> "" Then Licenca_EntregaECF = CBool(Mid(ChaveGeral, 1514, 1).Trim)
            If Mid(ChaveGeral, 1515, 1).Trim <> "" Then Licenca_TouchECF = CBool(Mid(ChaveGeral, 1515, 1).Trim)

            If Mid(ChaveGeral, 1611, 10).Trim <> "" Then Licenca_MT = CInt(Mid(ChaveGeral, 1611, 10).Trim) Else Licenca_MT = 0
            If Mid(ChaveGeral, 1621, 10).Trim <> "" Then Licenca_RF = CInt(Mid(ChaveGeral, 1621, 10).Trim) Else Licenca_RF = 0
            If Mid(ChaveGeral, 1631, 10).Trim <> "" Then Licenca_Pocket = CInt(Mid(ChaveGeral, 1631, 10).Trim) Else Licenca_Pocket = 0
            If Mid(ChaveGeral, 1641, 10).Trim <> "" Then Licenca_TEF = CBool(Mid(ChaveGeral, 1641, 10).Trim)
            ' The store count drives the flag: a count of 0 or a blank field leaves
            ' Licenca_Multilojas False, and any positive count sets it True.
            If Mid(ChaveGeral, 1651, 10).Trim <> "" Then
                Licenca_Multilojas_Lojas = CInt(Mid(ChaveGeral, 1651, 10).Trim)
                If Licenca_Multilojas_Lojas > 0 Then
                    Licenca_Multilojas = True
                Else
                    Licenca_Multilojas = False
                End If
            Else
                Licenca_Multilojas = False
            End If
            If Mid(ChaveGeral, 1661, 10).Trim <> "" Then Licenca_Monitoramento = CInt(Mid(ChaveGeral, 1661, 10).Trim) Else Licenca_Monitoramento = 0

            If Mid(ChaveGeral, 1671, 100).Trim <> "" Then Licenca_DiretorioSite = Mid(ChaveGeral, 1671, 10).Trim Else Licenca_DiretorioSite = ""

            If Mid(ChaveGeral, 1771, 10).Trim <> "" Then
                Licenca_VersaoLiberada = Mid(ChaveGeral, 1771, 10).Trim
            Else
                Licenca_VersaoLiberada = ""
            End If
            ' Only the part of the licensed version before the first dot is compared. With a
            ' licence of "5.2" and ConfigVersao "4", 4 < 5, so the user is told to update and
            ' False is returned. Without a dot the check is skipped.
            Dim s As Integer = InStr(Licenca_VersaoLiberada, ".")
            If s > 0 Then
                If CDbl2(OpenFuncao.ConfigVersao) < CDbl2(Mid(Licenca_VersaoLiberada, 1, s - 1)) Then
                    OpenFuncao.MontaMsgBox("A versão instalada (" & CDbl2(OpenFuncao.ConfigVersao) & ") é anterior a versão autorizada na licença (" & CDbl2(Mid(Licenca_VersaoLiberada, 1, s - 1)) & "), atualize seu sistema." & Chr(13) & "Entre em contato com seu revendedor !", 3, OpenFuncao.paf_nome)
                    Exit Function
                End If
            End If

            'quando alguem comprar o sistema antes da carga de site deve liberar para ele

            If ChaveGeral.Length < 1780 Then
                Licenca_Portaria = False
                Licenca_Portaria_Quantidade = "0"
            Else
                If Mid(ChaveGeral, 1781, 10).Trim <> "" Then
                    If Val(Mid(ChaveGeral, 1781, 10).Trim) > 1 Then
                        Licenca_Portaria = True
                        Licenca_Portaria_Quantidade = Val(Mid(ChaveGeral, 1781, 10).Trim)
                    Else
                        Licenca_Portaria = CBool(Mid(ChaveGeral, 1781, 10).Trim)
                        Licenca_Portaria_Quantidade = Val(Mid(ChaveGeral, 1781, 10).Trim)
                    End If
                Else
                    Licenca_Portaria = False
                    Licenca_Portaria_Quantidade = "0"
                End If
            End If

            'Rotina criada para quem tenha comprado o sistema sem webervice, para que entrem as novas versões sem mandar nova licença
            If ChaveGeral.Length < 1790 Then
                Licenca_WebService = "0"
            Else
                If Mid(ChaveGeral, 1791, 10).Trim <> "" Then
                    Licenca_WebService = Mid(ChaveGeral, 1791, 10).Trim
                Else
                    Licenca_WebService = "0"
                End If
            End If

            'Rotina criada para quem tenha comprado o sistema sem Terminal Service e Vendas, para que entrem as novas versões sem mandar nova licença
            If ChaveGeral.Length < 1790 Then
                Licenca_TerminalServer = "0"
                Licenca_Vendas = "0"
            Else
                If Mid(ChaveGeral, 1801, 10).Trim <> "" Then
                    Licenca_TerminalServer = Mid(ChaveGeral, 1801, 10).Trim
                    If Mid(ChaveGeral, 1401, 10).Trim <> "" Then
                        Licenca_Vendas = Val(Mid(ChaveGeral, 1811, 10).Trim)
                    Else
                        Licenca_Vendas = "0"
                    End If
                Else
                    Licenca_TerminalServer = "0"
                    Licenca_Vendas = "0"
                End If
            End If

            'Rotina criada para quem tenha comprado o sistema sem FraseRevenda, para que entrem as novas versões sem mandar nova licença
            If ChaveGeral.Length < 1790 Then
                ' The reseller phrase falls back to a fixed default when missing, and is otherwise
                ' trimmed and cut to at most 40 characters.
                OpenFuncao.ConfigFraseRevenda = "GOURMET 00-0000-0000"
            Else
                If Mid(ChaveGeral, 1821, 50).Trim <> "" Then
                    OpenFuncao.ConfigFraseRevenda = Microsoft.VisualBasic.Left(Mid(ChaveGeral, 1821, 50).Trim, 40)
                Else
                    OpenFuncao.ConfigFraseRevenda = "GOURMET 00-0000-0000"
                End If
            End If

            ' This slice is not guarded: a blank or short key gives an empty string, CBool throws,
            ' and the whole call returns False.
            Licenca_Revenda = CBool(Trim(UCase(Mid(ChaveGeral, 1881, 10))))

            AtribuiLicenca = True

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Waits until the licence host answers over HTTP, offering a dial-up each time it does not. It
    ''' then rejects responses containing "ERRO" or "ACESSO NEGADO" and writes the response text to
    ''' the local licence file. It returns True even when writing the file fails, since that case
    ''' only shows a message.
    ''' </summary>
    Public Function RevalidacaoLicenca(ByVal Formulario As Object, ByVal txtSerie As String, ByVal txtComputador As String, ByVal Chave1 As String, ByVal Chave2 As String) As Boolean
        RevalidacaoLicenca = False

        Try
            Dim OpenInternet As New ClassesMisterChefNet.ClassesInternet
            Dim ListaLicenca As String
            Dim ConfiLn As Integer

            Do Until Checkconnection("http://www.licenca-servidor.example")
                ' MontaMsgBox style 4 asks Yes/No; a result of 7 (No) abandons the refresh with
                ' False, and any other answer tries a dial-up and tests the connection again.
                If CDbl(OpenFuncao.MontaMsgBox("Não foi encontrada conexão com a internet, deseja abrir uma Dial-Up ?", 4, "Internet")) = 7 Then
                    RevalidacaoLicenca = False
                    Exit Function
                Else
                    ConfiLn = OpenFuncaoInternet.InternetDial(Formulario.Handle.ToInt32, "Comset", 0, 0, 0)
                End If
            Loop


            If InStr(ListaLicenca, "ERRO") <> 0 Then
                OpenFuncao.MontaMsgBox("Erro na autenticação:" & Chr(13) & ListaLicenca, 3, "Autenticador")
                Exit Function
            End If

            If InStr(ListaLicenca, "ACESSO NEGADO") <> 0 Then
                OpenFuncao.MontaMsgBox("Falha na autenticação:" & Chr(13) & ListaLicenca, 3, "Autenticador")
                Exit Function
            End If

            If OpenFuncao.GravaArquivoTexto("C:\Ms\MisterChefNet\Licenca.seg", ListaLicenca) = False Then
                OpenFuncao.MontaMsgBox("Erro ao gerar arquivo de licença !", 3, "Licença")
            End If

            Return True

        Catch Err As Exception
            OpenFuncao.MontaMsgBox("Erro ao autenticar no site: " & Err.Message, 3, "Autenticador")
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for an HTTP 200 answer. Other statuses return False and show the code, and
    ''' connection or protocol errors, including error statuses raised as WebException by
    ''' GetResponse, return False silently.
    ''' </summary>
    Public Function Checkconnection(ByVal url As String) As Boolean
        Dim URLTeste As String
        '# Declare variables.
        Dim TesteOK As Boolean
        URLTeste = url
        TesteOK = False


        Try
            '# Try to connect.
            webreq = WebRequest.Create(CType(URLTeste, String))
            webresp = webreq.GetResponse()
            '# Retrieve the HTTP Status Code
            '# No error, so return True.
            If webresp.StatusCode = 200 Then
                Checkconnection = True
            Else
                Checkconnection = False
                MsgBox("Status: " & webresp.StatusCode)
            End If

        Catch oException As System.Exception
            '# An error occured, return false.
            Checkconnection = False
        Finally
            If Not (webresp Is Nothing) Then webresp.Close()
            webresp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The result depends only on OpenFuncao.AcessoPermitido; the three parameters are not read.
    ''' </summary>
    Public Function TelaPassword(ByVal OpenPrograma As Boolean, ByVal Tela As String, ByVal Operacao As String) As Boolean
        TelaPassword = False

        OpenFuncao.RotinaErro = OpenFuncao.RotinaErro & "_TelaPassword"

        Try
            If OpenFuncao.AcessoPermitido Then
                TelaPassword = True
            Else
                TelaPassword = False
            End If

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Hides a late-bound menu item and removes its shortcut; Enabled is left unchanged, and any
    ''' error, such as a control without these members, is ignored.
    ''' </summary>
    Public Sub BloqueiaMenu(ByVal Botao)
        Try
            Botao.Shortcut = Shortcut.None
            Botao.Visible = False
        Catch Err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reverses BloqueiaMenu and also forces Enabled to True; errors are ignored in the same way.
    ''' </summary>
    Public Sub DesbloqueiaMenu(ByVal Botao As Object, ByVal Atalho As Shortcut)
        Try
            Botao.Enabled = True
            Botao.Shortcut = Atalho
            Botao.Visible = True
        Catch Err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the dialog modally and returns True once it closes, whatever the user did in it; only
    ''' an exception while creating or showing it gives False.
    ''' </summary>
    Public Function CotepTelaDaruma() As Boolean
        CotepTelaDaruma = False
        Try
            Dim FRMDaruma As New FRM_Daruma
            FRMDaruma.ShowDialog()
            CotepTelaDaruma = True
        Catch Err As Exception
            MsgBox(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Nothing. It clears the text only when Limpa is
    ''' True, then enables the control and gives it focus.
    ''' </summary>
    Public Function LimpaeFoco(ByVal Objeto As Object, ByVal Limpa As Boolean)
        Try
            If Limpa Then Objeto.text = ""
            Objeto.Enabled = True
            Objeto.Focus()
        Catch Err As Exception
            MsgBox(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds a row whose first column is the file name and second column the date, then scrolls the
    ''' list so the new last row is visible.
    ''' </summary>
    Public Function AdicionaArquivoLista(ByVal Controle As ListView, ByVal Arquivo As String, ByVal Data As String) As Boolean
        AdicionaArquivoLista = False

        Try
            Dim OpenItem As New ListViewItem(Arquivo)

            OpenItem.SubItems.Add(Data)
            Controle.Items.Add(OpenItem)
            Controle.EnsureVisible(Controle.Items.Count - 1)

            AdicionaArquivoLista = True

        Catch Err As Exception
            MsgBox(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Also returns Nothing, and errors while clearing are ignored.
    ''' </summary>
    Public Function LimpaListView(ByVal Controle As ListView)
        Try
            Controle.Items.Clear()
        Catch Err As Exception
        End Try
    End Function

    Public Function CotepTelaBematech() As Boolean
        CotepTelaBematech = False
        Try
            Dim FRMBematech As New FRM_Bematech
            FRMBematech.ShowDialog()
            CotepTelaBematech = True
        Catch Err As Exception
            MsgBox(Err.Message)
        End Try
    End Function

    Public Function CotepTelaEpson() As Boolean
        CotepTelaEpson = False
        Try
            Dim FRMEpson As New FRM_Epson
            FRMEpson.ShowDialog()
            CotepTelaEpson = True
        Catch Err As Exception
            MsgBox(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Logs an operator in and checks rights for one screen. Order: load configuration, look up the
    ''' operator, check the password, then check permissions unless the operator is "9999". Every
    ''' denial shows "Acesso negado !" and returns False. When InicioMCheff is True, the third
    ''' failed password ends the process with End.
    ''' </summary>
    Public Function ChecaInicioPrograma(ByVal FRM As String, ByVal Operador As String, ByVal Password As String, ByVal InicioMCheff As Boolean, ByVal ComandoSQL As String, ByVal Operacao As String) As Boolean
        ChecaInicioPrograma = False

        OpenFuncao.RotinaErro = OpenFuncao.RotinaErro & "ChecaInicioPrograma"

        Try
            Dim PasswordCad As String

            '#### Configurando as permissoes 

            If Not OpenFuncao.ConfiguracaoMrCHEF(False) Then
                OpenFuncao.MontaMsgBox("Erro ao carregar as configurações !", 3, OpenFuncao.paf_nome)
                Exit Function
            End If

            Dim OpenCript As New ClassesMisterChefNet.ClasseSegurancaInterna

            ' On success the lookup leaves the stored password in Retorno1 and the name in
            ' Retorno2, which the next steps read. A missing operator is refused unless it is
            ' "9999", for which a master user is created for the current store.
            If Not OpenFuncao.ProcuraCampos("Senha", "Nome Funcionário", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, OpenFuncao.ConexaoDados, "Execute Funcionarios_Seleciona_Usuario " & OpenFuncao.Formata_Numerico_Dados(Operador) & "," & OpenFuncao.Formata_Numerico_Dados(OpenFuncao.ConfigLoja), False) Then
                If Operador <> "9999" Then
                    OpenFuncao.MontaMsgBox("Acesso negado !", 2, OpenFuncao.paf_nome)
                    Exit Function
                Else
                    If Not OpenFuncao.UsuarioMasterInsert(OpenFuncao.ConfigLoja) Then
                        OpenFuncao.MontaMsgBox("Erro ao criar usuário Master !", 2, OpenFuncao.paf_nome)
                        Exit Function
                    End If
                End If
            End If

            ' Operator "9999" is checked by RetornaMasterPassword, and Retorno2 is overwritten
            ' with a fixed label so the later read of Retorno2 sees it.
            If Operador = "9999" Then
                If OpenFuncao.RetornaMasterPassword(Password) Then
                    'Jogando a variavel dentro do retorno 2 pois existe um outro programa que tambem utiliza a mesma
                    OpenFuncao.Retorno2 = "USUARIO MASTER"
                Else
                    ArmazenaTentativa = ArmazenaTentativa + 1
                    OpenFuncao.MontaMsgBox("Acesso negado !", 2, OpenFuncao.paf_nome)
                    ' The test is for exactly 3, so with InicioMCheff True the process ends on the
                    ' third consecutive failure counted since start-up.
                    If InicioMCheff And ArmazenaTentativa = 3 Then
                        End
                    Else
                        Exit Function
                    End If
                End If
            Else
                ' The stored value from Retorno1 is passed through CriptografaMisterChef with the
                ' False flag and compared to the typed password, ignoring case.
                If OpenCript.CriptografaMisterChef(OpenFuncao.Retorno1.Trim, False).ToUpper <> Password.ToUpper Then
                    ArmazenaTentativa = ArmazenaTentativa + 1
                    OpenFuncao.MontaMsgBox("Acesso negado !", 2, OpenFuncao.paf_nome)
                    If InicioMCheff And ArmazenaTentativa = 3 Then
                        End
                    Else
                        Exit Function
                    End If
                End If
            End If

            PasswordCad = OpenFuncao.Retorno2.Trim

            If Operador <> "9999" Then
                '### Regra criada para caso o usuário não passe FRM por causa de nao ter a tela, ai exira fora do permitido
                If InicioMCheff And Operacao = Nothing Then
                    If Not OpenFuncao.ProcuraCampoBD1("Membro de Perfil", OpenFuncao.ConexaoDados, "SELECT [Membro de Perfil] FROM [Funcionários] WHERE [Código Funcionário] = " & Val(Operador) & " AND [Loja] = " & OpenFuncao.ConfigLoja, False) Then
                        ChecaInicioPrograma = False
                        Exit Function
                    Else
                    End If

                    Dim MembrodePerfil As String
                    ' A profile number of 0 or blank means no profile, so the operator's own
                    ' number is used as the key for the access lookup.
                    If CDbl2(OpenFuncao.Retorno1) <> 0 Then
                        MembrodePerfil = OpenFuncao.Retorno1
                    Else
                        MembrodePerfil = CStr(Val(Operador))
                    End If

                    If OpenFuncao.ProcuraCampos1(ComandoSQL, OpenFuncao.ConexaoDados, "Execute FuncionariosAcessoSelect " & MembrodePerfil & "," & OpenFuncao.Formata_Texto_Dados(FRM) & "," & OpenFuncao.Formata_Numerico_Dados(OpenFuncao.ConfigLoja), False) = False Then
                        OpenFuncao.MontaMsgBox("Acesso negado !", 2, OpenFuncao.paf_nome)
                        Exit Function
                    End If

                Else
                    Dim AdicionarTxt As String
                    Dim AlterarTxt As String
                    Dim ExcluirTxt As String
                    Dim VisualizarTxt As String

                    ' Each known operation sets exactly one of the four flags to 1. Any other text
                    ' leaves all four unassigned, so they reach ChecaDireitoAcesso as Nothing.
                    If Operacao = "Incluir" Then
                        AdicionarTxt = 1
                        AlterarTxt = 0
                        ExcluirTxt = 0
                        VisualizarTxt = 0
                    End If
                    If Operacao = "Gravar" Then
                        AdicionarTxt = 0
                        AlterarTxt = 1
                        ExcluirTxt = 0
                        VisualizarTxt = 0
                    End If
                    If Operacao = "Excluir" Then
                        AdicionarTxt = 0
                        AlterarTxt = 0
                        ExcluirTxt = 1
                        VisualizarTxt = 0
                    End If
                    If Operacao = "Visualizar" Then
                        AdicionarTxt = 0
                        AlterarTxt = 0
                        ExcluirTxt = 0
                        VisualizarTxt = 1
                    End If

                    If Not OpenFuncao.ChecaDireitoAcesso(FRM, Operador, 1, AdicionarTxt, AlterarTxt, ExcluirTxt, VisualizarTxt) Then
                        OpenFuncao.MontaMsgBox("Acesso negado !", 2, OpenFuncao.paf_nome)
                        Exit Function
                    End If
                End If


            End If

            '#############
            ChecaInicioPrograma = True

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new zip, replacing any file of the same name, from one file or from every file
    ''' directly inside Caminho; subfolders are not added. A password is applied only when one is
    ''' given. Returns True when the control finished without an exception.
    ''' </summary>
    Public Function ZipaArquivo(ByVal Controle As Object, ByVal CaminhoZIP As String, ByVal NomeArquivoZip As String, ByVal Caminho As String, ByVal NomeArquivo As String, ByVal DirInteiro As Boolean, ByVal Password As String) As Boolean
        ZipaArquivo = False

        OpenFuncao.RotinaErro = "ZipaArquivo"

        Try
            '### Caso exista o arquivo, deleta a versao antiga
            If File.Exists(CaminhoZIP & NomeArquivoZip) Then
                File.Delete(CaminhoZIP & NomeArquivoZip)
            End If

            '##### Verifica se o arquivo existe
            If DirInteiro = False Then
                ' Only single-file mode checks that the source exists; in directory mode a missing
                ' folder makes GetFiles throw, and the Catch reports it.
                If Not File.Exists(Caminho & NomeArquivo) Then
                    OpenFuncao.MontaMsgBox("Arquivo " & Caminho & NomeArquivo & " não foi encontrado para ser comprimido!", 3, OpenFuncao.paf_nome)
                    Exit Function
                End If
            End If

            If Password <> "" Then Controle.Password = Password
            Controle.CreateZip(CaminhoZIP & NomeArquivoZip, "")
            Try
                ' With PreservePaths False and an empty BasePath, each entry is stored by file
                ' name only, without its folder.
                Controle.PreservePaths = False


                '### Alterado, para caso de impressoras em rede
                Controle.BasePath = ""

                If DirInteiro = False Then
                    Controle.AddFile(Caminho & NomeArquivo, "")
                Else
                    Dim diretorio As New DirectoryInfo(Caminho)
                    Dim arquivos() As FileInfo = diretorio.GetFiles("*.*")
                    Dim conta As Integer
                    For conta = 0 To arquivos.Length - 1
                        Dim arquivo As FileInfo = arquivos(conta)
                        Controle.AddFile(Caminho & arquivo.Name, "")
                    Next
                End If

            Finally
                ' Close runs even when AddFile throws, so the partially written zip is released
                ' before the error is reported.
                Controle.Close()
            End Try
            ZipaArquivo = True

        Catch Err As Exception
            OpenFuncao.MontaMsgErro(Err.Message, True)
            OpenFuncao.MontaInsertErro(Err.Message)
        End Try
    End Function


End Module
