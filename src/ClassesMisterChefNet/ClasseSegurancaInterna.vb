Imports System.Text

Namespace ClassesMisterChefNet

    Public Class ClasseSegurancaInterna

        ''' <summary>
        ''' Codifica (Criptografa True) ou decodifica (False) a senha gravada do operador: cada
        ''' caractere é deslocado de 3 a 7 posições, conforme a sua posição no texto.
        ''' </summary>
        Public Function CriptografaMisterChef(ByVal Texto As String, ByVal Criptografa As Boolean) As String
            Dim Resultado As New StringBuilder
            Dim Sentido As Integer = If(Criptografa, 1, -1)
            Dim Letras As String = Texto & ""
            For i As Integer = 0 To Letras.Length - 1
                Resultado.Append(ChrW(AscW(Letras(i)) + Sentido * (3 + i Mod 5)))
            Next
            Return Resultado.ToString
        End Function

    End Class

End Namespace
