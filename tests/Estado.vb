' Runs the stand-in (stubs.exe) of one engine on a copy of its sample state, for one test; buscar,
' where given, is replaced in that copy by reemplazo.
Class Estado
    Implements IDisposable
    Public Archivo As String = IO.Path.GetTempFileName()
    Public Servidor As String = "127.0.0.1"
    Dim proceso As Process
    Shared siguiente As Integer = 14330

    Sub New(ByVal motor As String, Optional ByVal buscar As String = "", Optional ByVal reemplazo As String = "")
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Dim texto = IO.File.ReadAllText(IO.Path.Combine(dir, motor & ".xml"))
        If buscar <> "" Then texto = texto.Replace(buscar, reemplazo)
        IO.File.WriteAllText(Archivo, texto)
        Dim puerto = If(motor = "hana", 30015, Threading.Interlocked.Increment(siguiente))
        If motor <> "hana" Then Servidor &= "," & puerto
        proceso = Process.Start(New ProcessStartInfo("mono", String.Join(" ", IO.Path.Combine(dir, "stubs.exe"), motor, Archivo, puerto)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        proceso.StandardOutput.ReadLine()
    End Sub

    ' The rows of a table of the state file, each as its values joined by "|".
    Function Filas(ByVal tabla As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(Archivo)
        If Not ds.Tables.Contains(tabla) Then Return {}
        Return ds.Tables(tabla).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        proceso.Kill()
        proceso.WaitForExit()
        IO.File.Delete(Archivo)
    End Sub
End Class
