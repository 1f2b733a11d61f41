' Jobs 3, 4 and 10, from their own entries: the chooser itself sits behind the licence.
Public Class PrincipalTests
    Inherits TesteBase

    <Fact>
    Public Sub ConfiguracaoLeOModeloDaImpressora()
        ' Without the Modelo key in the ini the configuration read returns False; once the key is
        ' written it returns True and exposes the model.
        Assert.False(Modulo.OpenFuncao.ConfiguracaoMrCHEF(True))
        Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Modelo", "BEMATECH MP2000", "C:\Ms\Sellerionet\Sellerionet.ini")
        Assert.True(Modulo.OpenFuncao.ConfiguracaoMrCHEF(True))
        Assert.Equal("BEMATECH MP2000", Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF)
    End Sub

    <Theory>
    <InlineData("Bematech")>
    <InlineData("Daruma")>
    <InlineData("Epson")>
    Public Sub AbreATelaDaMarcaESairFecha(ByVal Marca As String)
        ' The brand screen call does not return while the screen is open, so a WinForms timer,
        ' whose ticks run on the same thread's message loop, finds the visible FRM_ form every 200
        ' ms, keeps its caption and clicks the sixth item of its first menu to close it.
        Dim Aberta As String = Nothing
        Dim Relogio As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler Relogio.Tick,
            Sub()
                Dim Janela As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "FRM_" & Marca AndAlso f.Visible)
                If Janela Is Nothing Then Return
                Aberta = Janela.Text
                Janela.Menu.MenuItems(0).MenuItems(5).PerformClick()
            End Sub
        Relogio.Start()
        Dim Abriu As Boolean
        Select Case Marca
            Case "Bematech" : Abriu = Modulo.CotepTelaBematech()
            Case "Daruma" : Abriu = Modulo.CotepTelaDaruma()
            Case Else : Abriu = Modulo.CotepTelaEpson()
        End Select
        ' Stopping the timer keeps its ticks out of later tests.
        Relogio.Stop()
        Assert.True(Abriu)
        ' The caption must be the brand between ".: " and " :.", for example ".: Daruma :.".
        Assert.Equal(".: " & Marca & " :.", Aberta)
    End Sub
End Class
