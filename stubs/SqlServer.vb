' The SQL Server half of the stand-in: TDS 7.4 as Mono's SqlClient speaks it, over plain TCP (the
' prelogin answers that encryption is not supported). It answers only the statements that
' frmSession sends, on the logins, databases, users and roles of its state.
Class SesionSql
    Inherits Sesion
    Dim red As IO.Stream
    Dim base As String
    Dim salida As New IO.MemoryStream
    Dim w As New IO.BinaryWriter(salida, Text.Encoding.Unicode)

    Sub New(ByVal red As IO.Stream)
        Me.red = red
    End Sub

    Sub Atender()
        Do
            Dim tipo As Byte
            Dim datos = Leer(tipo)
            Select Case tipo
                Case &H12 ' PRELOGIN: VERSION, ENCRYPTION (not supported), INSTOPT, MARS (off)
                    w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 13, 0, 0, 0, 0, 0, 2, 0, 0})
                Case &H10 ' LOGIN7
                    Dim p = BitConverter.ToUInt16(datos, 44)
                    For i = p To p + 2 * BitConverter.ToUInt16(datos, 46) - 1
                        Dim b = datos(i) Xor &HA5
                        datos(i) = ((b << 4) Or (b >> 4)) And &HFF
                    Next
                    ' The database named at login is taken without checking that it exists,
                    ' whereas SQL Server refuses a login to a missing database.
                    base = Campo(datos, 68)
                    Dim nombre = Campo(datos, 40)
                    Dim login = Filas("Login", "Nombre", nombre)
                    If login.Count = 0 OrElse login(0)("Clave") <> Campo(datos, 44) Then
                        Fallo(New Falla(18456, "Login failed for user '" & nombre & "'."))
                    Else
                        w.Write(CByte(&HAD))
                        w.Write(CShort(26))
                        w.Write(New Byte() {1, &H74, 0, 0, 4})
                        Texto("Stand-in")
                        w.Write(New Byte() {13, 0, 0, 0})
                        Hecho(0, 0)
                    End If
                Case 1 ' SQL batch, after its ALL_HEADERS
                    Lote(Text.Encoding.Unicode.GetString(datos, BitConverter.ToInt32(datos, 0), datos.Length - BitConverter.ToInt32(datos, 0)))
            End Select
            Enviar()
        Loop
    End Sub

    ' The statements of a batch run in order; the first error ends it.
    Sub Lote(ByVal texto As String)
        ' Splitting on every semicolon also cuts one inside a quoted string, such as a password,
        ' which SQL Server keeps whole.
        Dim sentencias = texto.Split(";"c)
        For i = 0 To sentencias.Length - 1
            Dim mas = If(i < sentencias.Length - 1, 1, 0)
            Try
                SyncLock Estado
                    Dim n = Ejecutar(sentencias(i).Trim)
                    Hecho(If(n < 0, 0, &H10) Or mas, Math.Max(n, 0))
                End SyncLock
            Catch ex As Falla
                Fallo(ex)
                Return
            End Try
        Next
    End Sub

    ' Runs one statement; returns the count of the rows that it sent, or -1.
    Function Ejecutar(ByVal s As String) As Integer
        If Es(s, "select COUNT\(name\) as (\w+) from (syslogins|sysdatabases) where name = '(.*)'") Then
            Return Resultado({G(1)}, {New Object() {Filas(If(G(2).ToLower = "syslogins", "Login", "Base"), "Nombre", G(3)).Count}})
        ElseIf Es(s, "Select \* from \[SBO-COMMON\]\.\[dbo\]\.SRGC WHERE dbuser = '(.*)'") Then
            Uno(New Falla(208, "Invalid object name '[SBO-COMMON].[dbo].SRGC'."), "Base", "Nombre", "SBO-COMMON")
            Return Resultado(Estado.Tables("SRGC").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray, Filas("SRGC", "dbUser", G(1)).Select(Function(r) r.ItemArray).ToArray)
        ElseIf Es(s, "CREATE LOGIN (\w+) WITH PASSWORD = '(.*)',\s*CHECK_EXPIRATION =\s+OFF,\s*CHECK_POLICY = OFF") OrElse Es(s, "exec sp_addlogin '(.*)','(.*)'") Then
            If Filas("Login", "Nombre", G(1)).Count > 0 Then Throw New Falla(15025, "The server principal '" & G(1) & "' already exists.")
            Agregar("Login", G(1), G(2), "")
        ElseIf Es(s, "USE \[(.*)\]") Then
            base = Uno(New Falla(911, "Database '" & G(1) & "' does not exist. Make sure that the name is entered correctly."), "Base", "Nombre", G(1))("Nombre")
        ElseIf Es(s, "EXEC sp_adduser '(.*)'") Then
            Login(G(1))
            If Filas("Usuario", "Base", base, "Nombre", G(1)).Count > 0 Then Throw New Falla(15023, "User, group, or role '" & G(1) & "' already exists in the current database.")
            Agregar("Usuario", base, G(1), "")
        ElseIf Es(s, "EXEC sp_addrolemember '(.*)','(.*)'") Then
            Sumar(Uno(New Falla(15410, "User or role '" & G(2) & "' does not exist in this database."), "Usuario", "Base", base, "Nombre", G(2)), G(1))
        Else
            Throw New Falla(102, "Incorrect syntax near '" & s & "'.")
        End If
        Return -1
    End Function

    Function Login(ByVal nombre As String) As DataRow
        Return Uno(New Falla(15007, "'" & nombre & "' is not a valid login or you do not have permission."), "Login", "Nombre", nombre)
    End Function

    Sub Sumar(ByVal fila As DataRow, ByVal rol As String)
        ' Any role name is added here, whereas SQL Server's sp_addrolemember reports an error for
        ' a role that does not exist.
        If Not fila("Roles").ToString.Split(" "c).Contains(rol) Then
            fila("Roles") = (fila("Roles").ToString & " " & rol).Trim
            Guardar()
        End If
    End Sub

    ' COLMETADATA and ROW tokens: a column is INTN(4) where the first row holds an Integer, else
    ' NVARCHAR(256) in Latin1_General_CI_AS.
    Function Resultado(ByVal columnas() As String, ByVal filas()() As Object) As Integer
        Dim entero = columnas.Select(Function(c, i) filas.Length > 0 AndAlso TypeOf filas(0)(i) Is Integer).ToArray
        w.Write(CByte(&H81))
        w.Write(CShort(columnas.Length))
        For i = 0 To columnas.Length - 1
            w.Write(0)
            w.Write(CShort(1))
            w.Write(If(entero(i), New Byte() {&H26, 4}, New Byte() {&HE7, 0, 2, 9, 4, &HD0, 0, &H34}))
            Texto(columnas(i))
        Next
        For Each fila In filas
            w.Write(CByte(&HD1))
            For i = 0 To columnas.Length - 1
                If entero(i) Then
                    w.Write(CByte(4))
                    w.Write(CInt(fila(i)))
                Else
                    w.Write(CShort(2 * fila(i).ToString.Length))
                    w.Write(fila(i).ToString.ToCharArray)
                End If
            Next
        Next
        Return filas.Length
    End Function

    ' ERROR token, then DONE with its error bit.
    Sub Fallo(ByVal ex As Falla)
        w.Write(CByte(&HAA))
        w.Write(CShort(4 + 1 + 1 + 2 + 2 * ex.Message.Length + 1 + 2 * 8 + 1 + 4))
        w.Write(ex.Numero)
        w.Write(New Byte() {1, 16})
        w.Write(CShort(ex.Message.Length))
        w.Write(ex.Message.ToCharArray)
        Texto("Stand-in")
        Texto("")
        w.Write(1)
        Hecho(2, 0)
    End Sub

    Sub Hecho(ByVal estado As Short, ByVal filas As Long)
        w.Write(CByte(&HFD))
        w.Write(estado)
        w.Write(CShort(0))
        w.Write(filas)
    End Sub

    Sub Texto(ByVal s As String)
        w.Write(CByte(s.Length))
        w.Write(s.ToCharArray)
    End Sub

    ' A string of LOGIN7, whose offset and length in characters stand at position p.
    Function Campo(ByVal datos() As Byte, ByVal p As Integer) As String
        Return Text.Encoding.Unicode.GetString(datos, BitConverter.ToUInt16(datos, p), 2 * BitConverter.ToUInt16(datos, p + 2))
    End Function

    ' One message, whatever the count of its packets.
    Function Leer(ByRef tipo As Byte) As Byte()
        Dim datos As New IO.MemoryStream
        Dim cabecera(7) As Byte
        Do
            Llenar(cabecera)
            tipo = cabecera(0)
            Dim cuerpo(cabecera(2) * 256 + cabecera(3) - 9) As Byte
            Llenar(cuerpo)
            datos.Write(cuerpo, 0, cuerpo.Length)
        Loop Until (cabecera(1) And 1) = 1
        Return datos.ToArray
    End Function

    Sub Llenar(ByVal b() As Byte)
        Dim n = 0
        While n < b.Length
            Dim k = red.Read(b, n, b.Length - n)
            If k = 0 Then Throw New IO.EndOfStreamException
            n += k
        End While
    End Sub

    ' The reply, in packets of at most 4096 bytes.
    Sub Enviar()
        Dim datos = salida.ToArray
        salida.SetLength(0)
        Dim p = 0
        Do
            Dim n = Math.Min(4088, datos.Length - p)
            red.Write(New Byte() {4, If(p + n = datos.Length, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, 1, 0}, 0, 8)
            red.Write(datos, p, n)
            p += n
        Loop While p < datos.Length
    End Sub
End Class
