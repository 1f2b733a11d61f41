<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The second process of the single-copy test: takes the lock and holds it until its input closes.
Module Programa
    Sub Main(ByVal Argumentos() As String)
        Console.WriteLine(Util.File.tranca(Argumentos(0)))
        Console.ReadLine()
    End Sub
End Module
