' The HANA half of the stand-in, reached through the HDBODBC driver of stubs/hdbodbc.c (whose top
' describes the lines they exchange). It answers only the statements that frmSession sends, on the
' users, schemas and grants of its state.
Class SesionHana
    Inherits Sesion
    Dim entrada As IO.StreamReader
    Dim salida As IO.StreamWriter

    Sub New(ByVal red As IO.Stream)
        entrada = New IO.StreamReader(red)
        salida = New IO.StreamWriter(red) With {.AutoFlush = True, .NewLine = vbLf}
    End Sub

    Sub Atender()
        Dim nombre = entrada.ReadLine
        Dim usuarios = Filas("Usuario", "Nombre", nombre)
        If usuarios.Count = 0 OrElse usuarios(0)("Clave") <> entrada.ReadLine Then
            salida.WriteLine("ERROR [10] authentication failed")
            Return
        End If
        salida.WriteLine("OK")
        Dim s = entrada.ReadLine
        While s IsNot Nothing
            Try
                SyncLock Estado
                    salida.WriteLine(Ejecutar(s.Trim))
                End SyncLock
            Catch ex As Falla
                salida.WriteLine("ERROR [" & ex.Numero & "] " & ex.Message)
            End Try
            s = entrada.ReadLine
        End While
    End Sub

    ' Runs one statement; returns the whole reply.
    Function Ejecutar(ByVal s As String) As String
        If Es(s, "SELECT \* FROM ""SYS""\.""USERS"" WHERE ""SYS""\.""USERS""\.""USER_NAME""='(.*)'") Then
            ' Filas matches the name without regard to case, whereas HANA compares this string in
            ' the WHERE clause with case.
            Return Resultado("USER_NAME", Filas("Usuario", "Nombre", G(1)).Select(Function(r) r("Nombre").ToString))
        ElseIf Es(s, "SELECT ""SBOCOMMON""\.""SRGC""\.""dbName"" AS ""DB_NAME"" FROM ""SBOCOMMON""\.""SRGC""") Then
            Uno(New Falla(362, "invalid schema name: SBOCOMMON"), "Esquema", "Nombre", "SBOCOMMON")
            Return Resultado("DB_NAME", Estado.Tables("SRGC").Rows.Cast(Of DataRow).Select(Function(r) r("dbName").ToString))
        ElseIf Es(s, "CREATE USER (\w+) PASSWORD (\S+)") Then
            If Filas("Usuario", "Nombre", G(1)).Count > 0 Then Throw New Falla(331, "user name already exists: " & G(1).ToUpper)
            ' The password is stored as given, whereas HANA checks it against its password policy
            ' and rejects a weak one.
            Agregar("Usuario", G(1).ToUpper, G(2), "true")
        ElseIf Es(s, "ALTER USER (\w+) DISABLE PASSWORD LIFETIME") Then
            Usuario(G(1))("Caduca") = "false"
            Guardar()
        ElseIf Es(s, "GRANT (.+) ON SCHEMA ""([^""]+)"" TO (\w+)( WITH GRANT OPTION)?") Then
            Uno(New Falla(362, "invalid schema name: " & G(2)), "Esquema", "Nombre", G(2))
            Usuario(G(3))
            Dim fila = Filas("Permiso", "Esquema", G(2), "Usuario", G(3)).FirstOrDefault
            If fila Is Nothing Then fila = Estado.Tables("Permiso").Rows.Add(G(2), G(3).ToUpper, "", "false")
            ' Any privilege name is accepted here, unlike HANA, which rejects a privilege it does
            ' not know.
            fila("Privilegios") = String.Join(",", fila("Privilegios").ToString.Split(","c).Concat(G(1).Split(","c)).Select(Function(p) p.Trim.ToUpper).Where(Function(p) p <> "").Distinct)
            If G(4) <> "" Then fila("ConOpcion") = "true"
            Guardar()
        Else
            Throw New Falla(257, "sql syntax error: " & s)
        End If
        Return "0 0"
    End Function

    Function Usuario(ByVal nombre As String) As DataRow
        Return Uno(New Falla(332, "invalid user name: " & nombre.ToUpper), "Usuario", "Nombre", nombre)
    End Function

    Function Resultado(ByVal columna As String, ByVal valores As IEnumerable(Of String)) As String
        Return String.Join(vbLf, {"1 " & valores.Count, columna}.Concat(valores))
    End Function
End Class
