' Stand-in for the fiscal printer (ECF), a device, and its maker's DLL (Bematech, Daruma,
' Epson), which are not available here. It writes what the DLL would leave on disk after
' reading the fiscal memory: one small file a day, named and placed as the maker's DLL does.
Imports System.IO

Namespace MisterNetECF

    Public Class ClassesFiscais

        ' Value read by the last ValorRegistryECF call.
        Public RetornoTexto As String = ""

        ' Serial number of the stand-in printer.
        Private Const Serie As String = "000451"
        Private Const Base36 As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        ' Prefix of the generated files and folder the maker's DLL writes to; False for an
        ' unknown model.
        Private Function Fabricante(ByVal Modelo As String, ByRef Prefixo As String, ByRef Pasta As String) As Boolean
            Modelo = UCase(Trim(Modelo & ""))
            If Modelo.StartsWith("BEMATECH") Then
                Prefixo = "BEF" : Pasta = PastaBematech()
            ElseIf Modelo.StartsWith("DARUMA") Then
                Prefixo = "DR" : Pasta = "C:\DARUMA"
            ElseIf Modelo.StartsWith("EPSON") Then
                Prefixo = "EP" : Pasta = "C:\Epson"
            Else
                Return False
            End If
            Return True
        End Function

        ' The Bematech DLL writes into the Path that BemaFI32.ini gives under [Sistema].
        Private Function PastaBematech() As String
            Dim Ini As String = "C:\WINDOWS\System32\BemaFI32.ini", Secao As String = ""
            If File.Exists(Ini) Then
                For Each Linha As String In File.ReadAllLines(Ini)
                    If Linha.Trim.StartsWith("[") Then Secao = Linha.Trim
                    If Secao = "[Sistema]" AndAlso Linha.Trim.StartsWith("Path=") Then Return Linha.Trim.Substring(5).TrimEnd("\"c)
                Next
            End If
            Return "C:\Bematech"
        End Function

        Public Function AbrePortaECF(ByVal Modelo As String, ByVal Porta As String) As Boolean
            Return Fabricante(Modelo, "", "")
        End Function

        ' The DLL's own setting for the model; only Path under ECF is held.
        Public Function ValorRegistryECF(ByVal Secao As String, ByVal Modelo As String, ByVal Chave As String) As Boolean
            Dim Pasta As String = ""
            RetornoTexto = ""
            If Secao <> "ECF" OrElse Chave <> "Path" OrElse Not Fabricante(Modelo, "", Pasta) Then Return False
            RetornoTexto = Pasta
            Return True
        End Function

        ' Reads the fiscal memory for each day from DataInicial to DataFinal (DataInicial alone
        ' when DataFinal is empty), writing one file per day named prefix + serial + "." + day,
        ' month and year less 2000, each as one base-36 character.
        Public Function CotepeArquivoECF(ByVal Modelo As String, ByVal DataInicial As String, ByVal DataFinal As String) As Boolean
            Dim Prefixo As String = "", Pasta As String = ""
            If Not Fabricante(Modelo, Prefixo, Pasta) Then Return False
            If DataFinal = "" Then DataFinal = DataInicial
            If Not IsDate(DataInicial) OrElse Not IsDate(DataFinal) Then Return False
            Dim Dia As Date = CDate(DataInicial).Date, Fim As Date = CDate(DataFinal).Date
            If Dia > Fim OrElse Dia.Year < 2000 OrElse Fim.Year > 2035 Then Return False

            Directory.CreateDirectory(Pasta)
            While Dia <= Fim
                Dim Extensao As String = Base36(Dia.Day) & Base36(Dia.Month) & Base36(Dia.Year - 2000)
                File.WriteAllLines(Path.Combine(Pasta, Prefixo & Serie & "." & Extensao), New String() {
                    "ECF: " & Modelo,
                    "Numero de serie: " & Serie,
                    "Memoria fiscal do dia: " & Dia.ToString("dd/MM/yyyy")})
                Dia = Dia.AddDays(1)
            End While
            Return True
        End Function

    End Class

End Namespace
