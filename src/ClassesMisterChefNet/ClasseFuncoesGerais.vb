Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace ClassesMisterChefNet

    ''' <summary>
    ''' Shared public fields carry state between the methods. ConfiguracaoMrCHEF fills the server
    ''' fields and ConexaoDados, which MontaInsertErro, UsuarioMasterInsert, RetornaMasterPassword
    ''' and ChecaDireitoAcesso then use, so it has to run first on the same instance. Each Catch
    ''' sets RotinaErro before calling MontaMsgErro and MontaInsertErro, because both read it to
    ''' name the failing routine.
    ''' </summary>
    Public Class ClasseFuncoesGerais

        ''' <summary>
        ''' Only ConfiguracaoMrCHEF reads this path. LeDadoArquivoIni and EscreveDadoArquivoIni take
        ''' their file as a parameter instead.
        ''' </summary>
        Private Const ArquivoConfiguracao As String = "C:\Ms\Sellerionet\Sellerionet.ini"

        ''' <summary>
        ''' Used as the title of every message box this class shows.
        ''' </summary>
        Public paf_nome As String = "Gerador de Arquivo Cotepe"
        ''' <summary>
        ''' Name of the routine that failed last. It keeps its value until the next failure writes
        ''' over it.
        ''' </summary>
        Public RotinaErro As String = ""
        ''' <summary>
        ''' Set by ProcuraCampos from the first returned row. Retorno2 is reset only when a second
        ''' field is asked for, so the one-field wrappers leave its earlier value in place.
        ''' </summary>
        Public Retorno1 As String = ""
        Public Retorno2 As String = ""
        ''' <summary>
        ''' Mirrors the last ChecaDireitoAcesso result. It is reset to False at each call, so an
        ''' error or a Tipo other than 1 leaves it False.
        ''' </summary>
        Public AcessoPermitido As Boolean = False

        '##### Servidor de dados (carregado por ConfiguracaoMrCHEF)
        Public ServidorDados As String = ""
        Public BancoDados As String = ""
        Public UsuarioDados As String = ""
        Public SenhaDados As String = ""
        Public ServidorDadosLocal As String = ""
        Public UsuarioDadosLocal As String = ""
        Public SenhaDadosLocal As String = ""
        ''' <summary>
        ''' Stays "" when no server is configured, and MontaInsertErro then skips logging.
        ''' </summary>
        Public ConexaoDados As String = ""
        ''' <summary>
        ''' Store number, "1" when the key is absent. Queries convert it with Val, so an empty
        ''' "Loja=" becomes store 0.
        ''' </summary>
        Public ConfigLoja As String = ""
        Public Config_Perifericos_Modelo_ECF As String = ""

        '##### Dados da licença (atribuídos por AtribuiLicenca)
        Public ConfigLicenca As String = ""
        Public CaixaNumero As Double
        Public TerminalNumero As Double
        Public ConfigProprietarioLicenca As String = ""
        Public ConfigNomeFantasia As String = ""
        Public ConfigEndereco As String = ""
        Public ConfigCidade As String = ""
        Public ConfigEstado As String = ""
        Public ConfigCEP As String = ""
        Public ConfigTelefone As String = ""
        Public ConfigFax As String = ""
        Public ConfigCNPJ As String = ""
        Public ConfigIE As String = ""
        Public ConfigFraseRevenda As String = ""
        ' Versão principal do programa instalado, comparada com a versão liberada na licença.
        Public ConfigVersao As String = GetType(ClasseFuncoesGerais).Assembly.GetName().Version.Major.ToString()

        ''' <summary>
        ''' Tipo: 1 informação, 2 exclamação, 3 erro crítico, 4 pergunta Sim/Não, 5 aviso Sim/Não (padrão Não).
        ''' </summary>
        Public Function MontaMsgBox(ByVal Mensagem As String, ByVal Tipo As Integer, ByVal Titulo As String) As MsgBoxResult
            Dim Estilo As MsgBoxStyle
            ' Any Tipo outside 1 to 5, including 0, falls back to a plain OK box.
            Select Case Tipo
                Case 1 : Estilo = MsgBoxStyle.Information
                Case 2 : Estilo = MsgBoxStyle.Exclamation
                Case 3 : Estilo = MsgBoxStyle.Critical
                Case 4 : Estilo = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
                ' DefaultButton2 puts the focus on No, so pressing Enter answers No.
                Case 5 : Estilo = MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2
                Case Else : Estilo = MsgBoxStyle.OkOnly
            End Select
            ' Returns the button clicked: Yes or No for types 4 and 5, OK for the others.
            Return MsgBox(Mensagem, Estilo, Titulo)
        End Function

        Public Sub MontaMsgErro(ByVal Mensagem As String, ByVal Exibe As Boolean)
            ' With Exibe False nothing is shown. Callers still log separately through
            ' MontaInsertErro.
            If Exibe Then
                MsgBox("Ocorreu um erro na rotina " & RotinaErro & ":" & vbCrLf & Mensagem, MsgBoxStyle.Critical, paf_nome)
            End If
        End Sub

        ''' <summary>
        ''' Grava o erro na tabela [Erros] do servidor de dados. Sem servidor configurado, ou com
        ''' falha na gravação, retorna False sem exibir nada.
        ''' </summary>
        Public Function MontaInsertErro(ByVal Mensagem As String) As Boolean
            MontaInsertErro = False
            Try
                ' Without a server there is nowhere to log, so the call does nothing and returns
                ' False.
                If ConexaoDados = "" Or ServidorDados = "" Then Exit Function

                Using Conexao As New SqlConnection(ConexaoDados)
                    Using Comando As New SqlCommand("INSERT INTO [Erros] ([Data], [Rotina], [Mensagem]) VALUES (@Data, @Rotina, @Mensagem)", Conexao)
                        ' These five seconds, with the two-second connect timeout set in
                        ' ConfiguracaoMrCHEF, bound how long logging can hold up a routine that is
                        ' already handling an error.
                        Comando.CommandTimeout = 5
                        Comando.Parameters.AddWithValue("@Data", Now)
                        ' Appending "" turns a Nothing RotinaErro or Mensagem into an empty
                        ' string, so AddWithValue never receives Nothing.
                        Comando.Parameters.AddWithValue("@Rotina", RotinaErro & "")
                        Comando.Parameters.AddWithValue("@Mensagem", Mensagem & "")
                        Conexao.Open()
                        Comando.ExecuteNonQuery()
                    End Using
                End Using

                ' Reached only after the insert succeeds. Any failure is swallowed by the empty
                ' Catch, so a logging error never raises a second dialog or another log attempt.
                MontaInsertErro = True
            Catch Err As Exception
            End Try
        End Function

        ''' <summary>
        ''' Lê o servidor de dados (seção [Dados]) e, com Perifericos, o modelo da impressora fiscal
        ''' (seção [ECF], chave Modelo) do arquivo de configuração. False quando o arquivo não existe.
        ''' </summary>
        Public Function ConfiguracaoMrCHEF(ByVal Perifericos As Boolean) As Boolean
            ConfiguracaoMrCHEF = False
            Try
                ' Without the file, every field keeps its earlier value and the call returns False
                ' without a message.
                If Not File.Exists(ArquivoConfiguracao) Then Exit Function

                ' LeDadoArquivoIni catches its own errors and returns the default, so a read
                ' problem yields "" here rather than reaching this Catch.
                ServidorDados = LeDadoArquivoIni("Dados", "Servidor", "", ArquivoConfiguracao)
                BancoDados = LeDadoArquivoIni("Dados", "Banco", "", ArquivoConfiguracao)
                UsuarioDados = LeDadoArquivoIni("Dados", "Usuario", "", ArquivoConfiguracao)
                SenhaDados = LeDadoArquivoIni("Dados", "Senha", "", ArquivoConfiguracao)
                ServidorDadosLocal = LeDadoArquivoIni("Dados", "ServidorLocal", "", ArquivoConfiguracao)
                UsuarioDadosLocal = LeDadoArquivoIni("Dados", "UsuarioLocal", "", ArquivoConfiguracao)
                SenhaDadosLocal = LeDadoArquivoIni("Dados", "SenhaLocal", "", ArquivoConfiguracao)
                ConfigLoja = LeDadoArquivoIni("Dados", "Loja", "1", ArquivoConfiguracao)

                ' An empty Servidor key means no database. Logging is then skipped, and the other
                ' database methods fail and report through their own Catch.
                If ServidorDados = "" Then
                    ConexaoDados = ""
                Else
                    ' The builder escapes each value, so a password containing ; or = still gives
                    ' a valid connection string.
                    Dim Construtor As New SqlConnectionStringBuilder
                    Construtor.DataSource = ServidorDados
                    Construtor.InitialCatalog = BancoDados
                    Construtor.UserID = UsuarioDados
                    Construtor.Password = SenhaDados
                    ' Two seconds keeps an unreachable server from stalling startup for long.
                    Construtor.ConnectTimeout = 2
                    ConexaoDados = Construtor.ConnectionString
                End If

                ' The model is read only when asked for. Otherwise Config_Perifericos_Modelo_ECF
                ' keeps its earlier value.
                If Perifericos Then
                    Config_Perifericos_Modelo_ECF = LeDadoArquivoIni("ECF", "Modelo", "", ArquivoConfiguracao)
                End If

                ConfiguracaoMrCHEF = True
            Catch Err As Exception
                RotinaErro = "ConfiguracaoMrCHEF"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        Public Function VerificaPeriodoValido(ByVal DataInicio As String, ByVal DataFim As String) As Boolean
            VerificaPeriodoValido = False

            ' IsDate and CDate parse with the current culture, so the same text can be valid on
            ' one machine and invalid on another.
            If Not IsDate(DataInicio) Then
                MontaMsgBox("Data inicial inválida !", 2, paf_nome)
                Exit Function
            End If
            If Not IsDate(DataFim) Then
                MontaMsgBox("Data final inválida !", 2, paf_nome)
                Exit Function
            End If
            ' The comparison includes any time part. Equal values pass, so a period that starts
            ' and ends on the same day is accepted.
            If CDate(DataInicio) > CDate(DataFim) Then
                MontaMsgBox("A data inicial não pode ser maior que a data final !", 2, paf_nome)
                Exit Function
            End If

            VerificaPeriodoValido = True
        End Function

        ''' <summary>
        ''' Devolve o valor da chave, ou Padrao quando o arquivo, a seção ou a chave não existem.
        ''' Seção e chave são comparadas sem distinguir maiúsculas.
        ''' </summary>
        Public Function LeDadoArquivoIni(ByVal Secao As String, ByVal Chave As String, ByVal Padrao As String, ByVal Arquivo As String) As String
            ' Set first, so a caught exception also returns Padrao after the error is shown and
            ' logged.
            LeDadoArquivoIni = Padrao
            Try
                If Not File.Exists(Arquivo) Then Exit Function

                Dim SecaoAtual As String = Nothing
                ' The whole file is read on every call, so ConfiguracaoMrCHEF rereads it eight or
                ' nine times.
                For Each Linha As String In File.ReadAllLines(Arquivo, New UTF8Encoding(False))
                    Dim Texto As String = Linha.Trim
                    ' Any trimmed line in brackets switches the current section. Lines before the
                    ' first header have no section and never match a named one.
                    If Texto.StartsWith("[") And Texto.EndsWith("]") Then
                        SecaoAtual = Texto.Substring(1, Texto.Length - 2).Trim
                    ElseIf String.Equals(SecaoAtual, Secao, StringComparison.OrdinalIgnoreCase) And Texto.Contains("=") And Not (Texto.StartsWith(";") Or Texto.StartsWith("#")) Then
                        ' Only the first = splits the line: "Senha=a=b" gives the key "Senha" and
                        ' the value "a=b".
                        Dim Posicao As Integer = Texto.IndexOf("=")
                        If String.Equals(Texto.Substring(0, Posicao).Trim, Chave, StringComparison.OrdinalIgnoreCase) Then
                            ' The first matching key wins, so a duplicate later in the same
                            ' section is never read.
                            Return Texto.Substring(Posicao + 1).Trim
                        End If
                    End If
                Next
            Catch Err As Exception
                RotinaErro = "LeDadoArquivoIni"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        ''' <summary>
        ''' Grava a chave na seção, mantendo as demais seções e chaves do arquivo. Cria o arquivo (e a
        ''' pasta) quando não existem.
        ''' </summary>
        Public Function EscreveDadoArquivoIni(ByVal Secao As String, ByVal Chave As String, ByVal Valor As String, ByVal Arquivo As String) As Boolean
            EscreveDadoArquivoIni = False
            Try
                ' A missing file starts as an empty list, which later takes the new-section
                ' branch.
                Dim Linhas As New List(Of String)
                If File.Exists(Arquivo) Then Linhas.AddRange(File.ReadAllLines(Arquivo, New UTF8Encoding(False)))

                Dim NaSecao As Boolean = False
                ' FimSecao ends up just after the last non-blank line of the matching section,
                ' where a missing key is inserted. A value of -1 means the section was not found.
                Dim FimSecao As Integer = -1
                Dim Gravou As Boolean = False
                For i As Integer = 0 To Linhas.Count - 1
                    Dim Texto As String = Linhas(i).Trim
                    If Texto.StartsWith("[") And Texto.EndsWith("]") Then
                        ' Each header re-evaluates NaSecao, so leaving the section stops both key
                        ' matching and the growth of FimSecao.
                        NaSecao = String.Equals(Texto.Substring(1, Texto.Length - 2).Trim, Secao, StringComparison.OrdinalIgnoreCase)
                        ' If the section name appears twice and the key is absent from the first
                        ' copy, FimSecao moves to the later copy and the key is added there.
                        If NaSecao Then FimSecao = i + 1
                    ElseIf NaSecao Then
                        If Texto.Contains("=") And Not (Texto.StartsWith(";") Or Texto.StartsWith("#")) Then
                            If String.Equals(Texto.Substring(0, Texto.IndexOf("=")).Trim, Chave, StringComparison.OrdinalIgnoreCase) Then
                                ' The line is rewritten with the caller's spelling of the key,
                                ' dropping its indentation and original letter case.
                                Linhas(i) = Chave & "=" & Valor
                                Gravou = True
                                ' Stops at the first match, so duplicates further down keep their
                                ' old values.
                                Exit For
                            End If
                        End If
                        ' Comment lines count as content, so an insert lands after them. For
                        ' example, with [Dados], Servidor=x, a blank line and [ECF], FimSecao ends
                        ' at 2, so the key goes between Servidor=x and the blank separator.
                        If Texto <> "" Then FimSecao = i + 1
                    End If
                Next

                If Not Gravou Then
                    If FimSecao >= 0 Then
                        Linhas.Insert(FimSecao, Chave & "=" & Valor)
                    Else
                        ' A blank line is added only when the file does not already end with one,
                        ' to separate the new section.
                        If Linhas.Count > 0 AndAlso Linhas(Linhas.Count - 1).Trim <> "" Then Linhas.Add("")
                        Linhas.Add("[" & Secao & "]")
                        Linhas.Add(Chave & "=" & Valor)
                    End If
                End If

                ' A bare file name gives an empty folder, so no folder is created and the file
                ' goes to the current directory.
                Dim Pasta As String = Path.GetDirectoryName(Arquivo)
                If Pasta <> "" AndAlso Not Directory.Exists(Pasta) Then Directory.CreateDirectory(Pasta)
                ' The whole list is rewritten in UTF-8 without a byte order mark, the same
                ' encoding LeDadoArquivoIni reads.
                File.WriteAllLines(Arquivo, Linhas.ToArray, New UTF8Encoding(False))

                EscreveDadoArquivoIni = True
            Catch Err As Exception
                RotinaErro = "EscreveDadoArquivoIni"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        Public Function ValidaEMail(ByVal Email As String) As Boolean
            ValidaEMail = Regex.IsMatch(Email & "", "^[^@\s]+@[^@\s]+\.[^@\s]+$")
            If Not ValidaEMail Then
                MontaMsgBox("E-mail inválido: " & Email & " !", 2, paf_nome)
            End If
        End Function

        ''' <summary>
        ''' A extensão (".DMA") traz dia, mês e ano menos 2000, um caractere cada em base 36
        ''' (0-9, A-Z): ".IC7" é 18/12/2007. Devolve "" quando a extensão não é uma data.
        ''' </summary>
        Public Function CotepeArquivoDiaMesAno(ByVal Extensao As String) As String
            CotepeArquivoDiaMesAno = ""
            Try
                Const Digitos As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                ' Accepts the extension with or without its dot and in any letter case. Nothing
                ' becomes "", which fails the length test.
                Dim Codigo As String = UCase(Extensao & "").TrimStart("."c)
                If Codigo.Length <> 3 Then Exit Function

                ' IndexOf gives the base-36 value of each character, or -1 for anything outside
                ' 0-9 and A-Z.
                Dim Dia As Integer = Digitos.IndexOf(Codigo(0))
                Dim Mes As Integer = Digitos.IndexOf(Codigo(1))
                Dim Ano As Integer = Digitos.IndexOf(Codigo(2))
                If Dia < 0 Or Mes < 0 Or Ano < 0 Then Exit Function

                ' Digits that are in range but form no real date throw: ".0A1" has day 0 and
                ' ".1D1" month 13, so both reach the Catch and return "". The result uses the
                ' current culture's short date format.
                CotepeArquivoDiaMesAno = New Date(2000 + Ano, Mes, Dia).ToShortDateString
            Catch Err As Exception
                ' This routine logs the error without showing any message.
                RotinaErro = "CotepeArquivoDiaMesAno"
                MontaInsertErro(Err.Message)
            End Try
        End Function

        Public Function GravaArquivoTexto(ByVal Caminho As String, ByVal Texto As String) As Boolean
            GravaArquivoTexto = False
            Try
                Dim Pasta As String = Path.GetDirectoryName(Caminho)
                ' Missing folders are created first, so a new path does not fail for lack of a
                ' directory.
                If Pasta <> "" AndAlso Not Directory.Exists(Pasta) Then Directory.CreateDirectory(Pasta)
                ' Replaces any existing file, writing UTF-8 without a byte order mark.
                File.WriteAllText(Caminho, Texto, New UTF8Encoding(False))
                GravaArquivoTexto = True
            Catch Err As Exception
                RotinaErro = "GravaArquivoTexto"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        '##### Acesso ao servidor de dados

        ''' <summary>
        ''' Um número como texto invariável para o SQL montado pelo chamador; NULL quando não é número.
        ''' </summary>
        Public Function Formata_Numerico_Dados(ByVal Valor As Object) As String
            ' IsNumeric and CDbl follow the current culture, but the output always uses a period:
            ' in a comma-decimal culture "1,5" becomes 1.5. Nothing and non-numeric text give the
            ' unquoted keyword NULL.
            If IsNumeric(Valor) Then
                Return CDbl(Valor).ToString(CultureInfo.InvariantCulture)
            End If
            Return "NULL"
        End Function

        ''' <summary>
        ''' Um texto entre aspas simples, com as aspas internas dobradas, para o SQL montado pelo chamador.
        ''' </summary>
        Public Function Formata_Texto_Dados(ByVal Texto As String) As String
            ' For example, O'Brien becomes 'O''Brien', and Nothing becomes ''.
            Return "'" & (Texto & "").Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' Executa o SQL e coloca em Retorno1 e Retorno2 os campos Campo1 e Campo2 da primeira linha.
        ''' True quando há linha. Campo3 a Campo10 não têm retorno.
        ''' </summary>
        Public Function ProcuraCampos(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Campo3 As String, ByVal Campo4 As String, ByVal Campo5 As String, ByVal Campo6 As String, ByVal Campo7 As String, ByVal Campo8 As String, ByVal Campo9 As String, ByVal Campo10 As String, ByVal Conexao As String, ByVal ComandoSQL As String, ByVal ExibeErro As Boolean) As Boolean
            ' Results are cleared before the query, so a failure or an empty result leaves
            ' Retorno1 "" rather than an earlier value.
            ProcuraCampos = False
            Retorno1 = ""
            ' Nothing counts as "" in this comparison, so calls through ProcuraCampoBD1 and
            ' ProcuraCampos1 leave Retorno2 untouched.
            If Campo2 <> "" Then Retorno2 = ""
            Try
                ' The connection string comes from the caller, not from ConexaoDados, so any
                ' server can be queried.
                Using Banco As New SqlConnection(Conexao)
                    Using Comando As New SqlCommand(ComandoSQL, Banco)
                        Banco.Open()
                        Using Leitor As SqlDataReader = Comando.ExecuteReader()
                            ' Only the first row is read; any further rows are ignored.
                            If Leitor.Read() Then
                                ' A field name missing from the result throws inside ValorCampo
                                ' and ends in the Catch, leaving Retorno1 "" and the result False.
                                Retorno1 = ValorCampo(Leitor, Campo1)
                                If Campo2 <> "" Then Retorno2 = ValorCampo(Leitor, Campo2)
                                ProcuraCampos = True
                            End If
                        End Using
                    End Using
                End Using
            Catch Err As Exception
                RotinaErro = "ProcuraCampos"
                ' ExibeErro controls only the message box; the error is logged either way.
                MontaMsgErro(Err.Message, ExibeErro)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        Public Function ProcuraCampoBD1(ByVal Campo As String, ByVal Conexao As String, ByVal ComandoSQL As String, ByVal ExibeErro As Boolean) As Boolean
            ' Passes Nothing as the second field, so only Retorno1 is filled.
            Return ProcuraCampos(Campo, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Conexao, ComandoSQL, ExibeErro)
        End Function

        Public Function ProcuraCampos1(ByVal Campo As String, ByVal Conexao As String, ByVal ComandoSQL As String, ByVal ExibeErro As Boolean) As Boolean
            ' Makes the same call as ProcuraCampoBD1.
            Return ProcuraCampos(Campo, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Conexao, ComandoSQL, ExibeErro)
        End Function

        Private Function ValorCampo(ByVal Leitor As SqlDataReader, ByVal Campo As String) As String
            Dim Valor As Object = Leitor(Campo)
            ' DBNull becomes "", so a NULL column and an empty string look the same to the caller.
            If IsDBNull(Valor) Then Return ""
            ' CStr formats numbers and dates with the current culture.
            Return CStr(Valor)
        End Function

        ''' <summary>
        ''' Cria o usuário master (9999) da loja, sem senha, se ainda não existir. A senha é definida
        ''' depois no cadastro; enquanto estiver vazia o master não entra (RetornaMasterPassword).
        ''' </summary>
        Public Function UsuarioMasterInsert(ByVal Loja As String) As Boolean
            UsuarioMasterInsert = False
            Try
                Using Banco As New SqlConnection(ConexaoDados)
                    ' IF NOT EXISTS means a second call finds the row and inserts nothing, leaving
                    ' any password already set as it is.
                    Using Comando As New SqlCommand("IF NOT EXISTS (SELECT 1 FROM [Funcionários] WHERE [Código Funcionário] = @Codigo AND [Loja] = @Loja) " &
                                                    "INSERT INTO [Funcionários] ([Código Funcionário], [Nome Funcionário], [Loja], [Senha], [Membro de Perfil]) VALUES (@Codigo, @Nome, @Loja, @Senha, 0)", Banco)
                        Comando.Parameters.AddWithValue("@Codigo", 9999)
                        Comando.Parameters.AddWithValue("@Nome", "USUARIO MASTER")
                        ' The store comes from the parameter here. RetornaMasterPassword and
                        ' ChecaDireitoAcesso use ConfigLoja instead, and Val turns "" or
                        ' non-numeric text into store 0.
                        Comando.Parameters.AddWithValue("@Loja", CInt(Val(Loja)))
                        Comando.Parameters.AddWithValue("@Senha", "")
                        Banco.Open()
                        Comando.ExecuteNonQuery()
                    End Using
                End Using
                UsuarioMasterInsert = True
            Catch Err As Exception
                RotinaErro = "UsuarioMasterInsert"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        ''' <summary>
        ''' Compara a senha digitada com a senha do usuário master (9999) da loja gravada no servidor
        ''' de dados. Senha gravada vazia não libera o acesso.
        ''' </summary>
        Public Function RetornaMasterPassword(ByVal Password As String) As Boolean
            RetornaMasterPassword = False
            Try
                Dim SenhaGravada As String = ""
                Using Banco As New SqlConnection(ConexaoDados)
                    Using Comando As New SqlCommand("SELECT [Senha] FROM [Funcionários] WHERE [Código Funcionário] = @Codigo AND [Loja] = @Loja", Banco)
                        Comando.Parameters.AddWithValue("@Codigo", 9999)
                        ' The store comes from ConfigLoja, so ConfiguracaoMrCHEF must have run for
                        ' the right store to be checked.
                        Comando.Parameters.AddWithValue("@Loja", CInt(Val(ConfigLoja)))
                        Banco.Open()
                        Dim Valor As Object = Comando.ExecuteScalar()
                        ' ExecuteScalar gives Nothing when no row exists and DBNull for a NULL
                        ' column. Both leave SenhaGravada "".
                        If Valor IsNot Nothing AndAlso Not IsDBNull(Valor) Then SenhaGravada = CStr(Valor).Trim
                    End Using
                End Using
                ' Returning here before decoding means an empty typed password can never match a
                ' master that has no password.
                If SenhaGravada = "" Then Exit Function

                Dim OpenCript As New ClasseSegurancaInterna
                ' The stored text is decoded with CriptografaMisterChef(..., False) and compared
                ' ignoring case, so a typed password that differs only in letter case is accepted.
                RetornaMasterPassword = (OpenCript.CriptografaMisterChef(SenhaGravada, False).ToUpper = (Password & "").ToUpper)
            Catch Err As Exception
                RotinaErro = "RetornaMasterPassword"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

        ''' <summary>
        ''' Verifica na tabela [Funcionários Acesso] o direito do operador (ou do seu perfil) sobre a
        ''' tela: cada operação pedida com 1 precisa estar liberada. Tipo 1 é a consulta ao servidor
        ''' de dados, o único modo. O resultado fica também em AcessoPermitido.
        ''' </summary>
        Public Function ChecaDireitoAcesso(ByVal FRM As String, ByVal Operador As String, ByVal Tipo As Integer, ByVal Adicionar As String, ByVal Alterar As String, ByVal Excluir As String, ByVal Visualizar As String) As Boolean
            ChecaDireitoAcesso = False
            AcessoPermitido = False
            Try
                ' Any other Tipo returns False at once, with AcessoPermitido already False.
                If Tipo <> 1 Then Exit Function

                Dim ComandoSQL As String =
                    "SELECT COUNT(*) FROM [Funcionários Acesso] A WHERE A.[Tela] = @Tela AND A.[Loja] = @Loja " &
                    "AND A.[Código Funcionário] = (SELECT CASE WHEN ISNULL(F.[Membro de Perfil], 0) <> 0 THEN F.[Membro de Perfil] ELSE F.[Código Funcionário] END " &
                    "FROM [Funcionários] F WHERE F.[Código Funcionário] = @Codigo AND F.[Loja] = @Loja) " &
                    "AND (@Adicionar = 0 OR A.[Adicionar] = 1) AND (@Alterar = 0 OR A.[Alterar] = 1) " &
                    "AND (@Excluir = 0 OR A.[Excluir] = 1) AND (@Visualizar = 0 OR A.[Visualizar] = 1)"

                Using Banco As New SqlConnection(ConexaoDados)
                    Using Comando As New SqlCommand(ComandoSQL, Banco)
                        Comando.Parameters.AddWithValue("@Tela", FRM & "")
                        Comando.Parameters.AddWithValue("@Loja", CInt(Val(ConfigLoja)))
                        Comando.Parameters.AddWithValue("@Codigo", CInt(Val(Operador)))
                        ' Val maps "", Nothing and non-numeric text to 0, which leaves that
                        ' operation unchecked. Any non-zero value requires the right.
                        Comando.Parameters.AddWithValue("@Adicionar", CInt(Val(Adicionar)))
                        Comando.Parameters.AddWithValue("@Alterar", CInt(Val(Alterar)))
                        Comando.Parameters.AddWithValue("@Excluir", CInt(Val(Excluir)))
                        Comando.Parameters.AddWithValue("@Visualizar", CInt(Val(Visualizar)))
                        Banco.Open()
                        ' COUNT(*) is never NULL, so the conversion always gets a number, and one
                        ' matching row is enough to grant access.
                        AcessoPermitido = CInt(Comando.ExecuteScalar()) > 0
                    End Using
                End Using

                ChecaDireitoAcesso = AcessoPermitido
            Catch Err As Exception
                RotinaErro = "ChecaDireitoAcesso"
                MontaMsgErro(Err.Message, True)
                MontaInsertErro(Err.Message)
            End Try
        End Function

    End Class

End Namespace
