' Stand-in for the two database servers that frmSession talks to, SQL Server and HANA, neither of
' which can be had on these machines. Start: stubs.exe sqlserver|hana STATEFILE [PORT]. It
' listens on 127.0.0.1 (1433 or 30015 unless PORT is given), loads its state from STATEFILE (a
' DataSet's XML) and writes it back after every change.
Module Servidor
    Public Estado As New DataSet("Estado")
    Dim Archivo As String

    Sub Main(ByVal args() As String)
        Dim hana As Boolean = args(0) = "hana"
        If hana Then
            Tabla("Usuario", "Nombre", "Clave", "Caduca")
            Tabla("Esquema", "Nombre")
            Tabla("SRGC", "dbName", "cmpName")
            Tabla("Permiso", "Esquema", "Usuario", "Privilegios", "ConOpcion")
        Else
            Tabla("Login", "Nombre", "Clave", "Roles")
            Tabla("Base", "Nombre")
            Tabla("Usuario", "Base", "Nombre", "Roles")
            Tabla("SRGC", "dbName", "cmpName", "dbUser")
        End If
        Archivo = args(1)
        Estado.ReadXml(Archivo, XmlReadMode.IgnoreSchema)
        Dim oyente As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, If(args.Length > 2, CInt(args(2)), If(hana, 30015, 1433)))
        oyente.Start()
        Console.WriteLine("Escuchando en " & oyente.LocalEndpoint.ToString)
        Do
            Dim cliente = oyente.AcceptTcpClient()
            Dim hilo As New Threading.Thread(Sub()
                                                 Try
                                                     If hana Then
                                                         Call New SesionHana(cliente.GetStream).Atender()
                                                     Else
                                                         Call New SesionSql(cliente.GetStream).Atender()
                                                     End If
                                                 Catch ex As IO.IOException
                                                 End Try
                                                 cliente.Close()
                                             End Sub)
            hilo.IsBackground = True
            hilo.Start()
        Loop
    End Sub

    Sub Tabla(ByVal nombre As String, ByVal ParamArray columnas() As String)
        Dim t = Estado.Tables.Add(nombre)
        For Each c In columnas
            t.Columns.Add(c)
        Next
    End Sub

    ' The rows of tabla whose columns (name, value, name, value...) hold the values, without case.
    Function Filas(ByVal tabla As String, ByVal ParamArray pares() As String) As List(Of DataRow)
        Return Estado.Tables(tabla).Rows.Cast(Of DataRow).Where(Function(r) Enumerable.Range(0, pares.Length \ 2).All(Function(i) String.Equals(r(pares(2 * i)).ToString, pares(2 * i + 1), StringComparison.OrdinalIgnoreCase))).ToList
    End Function

    ' The one row that Filas finds, or the error given when there is none.
    Function Uno(ByVal falta As Falla, ByVal tabla As String, ByVal ParamArray pares() As String) As DataRow
        Dim f = Filas(tabla, pares)
        If f.Count = 0 Then Throw falta
        Return f(0)
    End Function

    Sub Agregar(ByVal tabla As String, ByVal ParamArray valores() As Object)
        Estado.Tables(tabla).Rows.Add(valores)
        Guardar()
    End Sub

    Sub Guardar()
        Estado.WriteXml(Archivo)
    End Sub
End Module

' An error that the server sends back instead of a result, with its number.
Class Falla
    Inherits Exception
    Public Numero As Integer

    Sub New(ByVal numero As Integer, ByVal mensaje As String)
        MyBase.New(mensaje)
        Me.Numero = numero
    End Sub
End Class

' A client's connection: its statements are told apart by the patterns that they match.
Class Sesion
    Dim m As Match

    Function Es(ByVal s As String, ByVal patron As String) As Boolean
        m = Regex.Match(s, "^" & patron & "$", RegexOptions.IgnoreCase)
        Return m.Success
    End Function

    Function G(ByVal i As Integer) As String
        Return m.Groups(i).Value
    End Function
End Class
