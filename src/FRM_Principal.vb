''' <summary>
''' Startup form that admits the program only after a license check and a single-instance lock, then
''' sends the user to a screen for the configured printer model. The constructor takes the result of
''' ClasseSegurancaInterna.VerificaSeguranca, passes it to AtribuiLicenca, and then takes a file
''' lock through Util.File.tranca; if any step fails, the process ends. On Load, PageLoadFRM reads
''' the configuration, maps the stored ECF model to one name per brand, and calls EscolheModeloECF
''' with Escolheu False. The brand buttons call the same method with True, which also saves the
''' choice.
''' </summary>
Public Class FRM_Principal

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim Mensagem As String

        ' Classe para verificar segurança interna
        Dim objSegurancaInterna As New ClassesSelleRioNet.ClasseSegurancaInterna

        ' VerificaSeguranca gives back an empty string, a message starting with "Erro", or any
        ' other text, which is handed on to AtribuiLicenca.
        Mensagem = objSegurancaInterna.VerificaSeguranca
        If Mensagem = "" Then

            ' An empty result is treated as a missing license file. Application.Exit only asks the
            ' message loops to close, so End follows to stop the process before the form is shown.
            OpenFuncao.MontaMsgBox("Arquivo de licença não encontrado !", 3, "Licença")

            Application.Exit()
            End
            Exit Sub

        ElseIf Mid(Mensagem, 1, 4) = "Erro" Then

            ' Style 16 shows the critical icon, and the error text returned by VerificaSeguranca
            ' is displayed as it is.
            MsgBox(Mensagem, 16, "Licença")
            Application.Exit()

            End
            Exit Sub
        End If

        If AtribuiLicenca(Mensagem, Me) = False Then
            End
        End If

        ' A False result from tranca is read as another instance already holding the lock file, so
        ' this instance ends.
        If Util.File.tranca("c:\ms\sellerionet\Cotepe.txt") = False Then
            MsgBox("Outra instância do aplicativo [Cotepe] está em execução !", vbExclamation, OpenFuncao.paf_nome)
            End
            Exit Sub
        End If

    End Sub

    Private Sub FRM_Principal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If PageLoadFRM() = False Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function PageLoadFRM() As Boolean
        Try

            ' When loading fails, the function leaves without a Return and so yields False.
            ' Exceptions are shown by their message and also yield False. In both cases the Load
            ' handler simply stops.
            If OpenFuncao.ConfiguracaoMrCHEF(True) = False Then
                OpenFuncao.MontaMsgBox("Erro ao carregar as configurações !", 3, OpenFuncao.paf_nome)
                Exit Function
            End If

            ' Aliases collapse to one name per brand; for example, "DARUMA 345" becomes "DARUMA
            ' 600". A model that matches no case opens nothing and leaves this form visible.
            Select Case OpenFuncao.Config_Perifericos_Modelo_ECF
                Case "AFRAC"
                    EscolheModeloECF("AFRAC", False)
                Case "DARUMA 345", "DARUMA 600", "DARUMA318"
                    EscolheModeloECF("DARUMA 600", False)
                Case "BEMATECH MP20", "BEMATECH MP25", "BEMATECH MP2000", "BEMATECH RESTAURANTE"
                    EscolheModeloECF("BEMATECH MP2000", False)
                Case "EPSON"
                    EscolheModeloECF("EPSON", False)
                Case "SWEDA MFD"
                    EscolheModeloECF("SWEDA MFD", False)
                Case "ZPM"
                    EscolheModeloECF("ZPM", False)
                Case "ELGIN LOGGER"
                    EscolheModeloECF("ELGIN LOGGER", False)
            End Select

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each brand button passes the same name that PageLoadFRM uses for that brand, with Escolheu
    ''' True.
    ''' </summary>
    Private Sub btnAfrac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAfrac.Click
        Try
            EscolheModeloECF("AFRAC", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnBematech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBematech.Click
        Try
            EscolheModeloECF("BEMATECH MP2000", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnDaruma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDaruma.Click
        Try
            EscolheModeloECF("DARUMA 600", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnElgin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnElgin.Click
        Try
            EscolheModeloECF("ELGIN LOGGER", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnEpson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEpson.Click
        Try
            EscolheModeloECF("EPSON", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSweda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSweda.Click
        Try
            EscolheModeloECF("SWEDA MFD", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnZPM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZPM.Click
        Try
            EscolheModeloECF("ZPM", True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Escolheu separates a button click (True) from the automatic path taken at load (False).
    ''' </summary>
    Private Function EscolheModeloECF(ByVal ModeloECF As String, ByVal Escolheu As Boolean) As Boolean
        Try


            If Escolheu = True Then
                ' Only a manual choice overwrites the stored setting; on the load path the value
                ' already came from that setting.
                OpenFuncao.Config_Perifericos_Modelo_ECF = ModeloECF
            End If

            ' Every brand hides this form first, then either runs its Cotep screen routine or
            ' shows a notice that the brand is not yet available.
            Select Case ModeloECF
                Case "AFRAC"

                    Me.Hide()

                    OpenFuncao.MontaMsgBox("Esta função ainda não está disponível para impressora AFRAC !", 2, "Cotep")

                Case "DARUMA 345", "DARUMA 600", "DARUMA318"

                    Me.Hide()

                    CotepTelaDaruma()

                Case "BEMATECH MP20", "BEMATECH MP25", "BEMATECH MP2000", "BEMATECH RESTAURANTE"
                    Me.Hide()

                    CotepTelaBematech()

                Case "EPSON"
                    Me.Hide()

                    CotepTelaEpson()

                Case "SWEDA MFD"
                    Me.Hide()

                    OpenFuncao.MontaMsgBox("Esta função ainda não está disponível para impressora SWEDA !", 2, "Cotep")

                Case "ZPM"
                    Me.Hide()

                    OpenFuncao.MontaMsgBox("Esta função ainda não está disponível para impressora ZPM !", 2, "Cotep")

                Case "ELGIN LOGGER"
                    Me.Hide()

                    OpenFuncao.MontaMsgBox("Esta função ainda não está disponível para impressora ELGIN !", 2, "Cotep")

            End Select
            ' After a click the form comes back so another model can be picked; on the load path
            ' it closes instead. For example, with "EPSON" configured, the form hides,
            ' CotepTelaEpson runs, and then the form closes.
            If Escolheu = True Then
                Me.Show()
            Else
                Me.Close()
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub FRM_Principal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Escape closes the form the same way btnSair does.
            If e.KeyCode = Keys.Escape Then
                Me.Close()
                e.Handled = False
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSair.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try

    End Sub
End Class
