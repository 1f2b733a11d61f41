Imports System.IO

Namespace Util

    Public Class File

        ' Mantida aberta e travada enquanto o processo existir.
        Private Shared Trava As FileStream

        ''' <summary>
        ''' Trava o primeiro byte do arquivo até o fim do processo. False quando outro processo já o travou.
        ''' </summary>
        Public Shared Function tranca(ByVal Caminho As String) As Boolean
            If Trava IsNot Nothing Then Return True

            Dim Fluxo As FileStream = Nothing
            Try
                Dim Pasta As String = Path.GetDirectoryName(Caminho)
                If Pasta <> "" AndAlso Not Directory.Exists(Pasta) Then Directory.CreateDirectory(Pasta)

                Fluxo = New FileStream(Caminho, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                Fluxo.Lock(0, 1)
                Trava = Fluxo
                Return True
            Catch Err As Exception
                If Fluxo IsNot Nothing Then Fluxo.Close()
                Return False
            End Try
        End Function

    End Class

End Namespace
