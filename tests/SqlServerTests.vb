Public Class SqlServerTests
    ' Job 3 (2005 to 2016) and job 4 (2000): the login gets no server role, only its users.
    <Theory>
    <InlineData("SQL-Server-2012")>
    <InlineData("SQL-Server-2000")>
    Sub CreaElLoginYSusUsuarios(ByVal tipo As String)
        Using s As New Estado("sqlserver")
            Dim f = Abrir()
            Assert.Equal({Fin}, Aceptar(f, s.Servidor, tipo, "Clave.Admin1"))
            Assert.True(f.IsDisposed)
            Assert.Equal({"sa|Clave.Admin1|sysadmin", "SapLlUser|<SQL_ADDON_USER_PASSWORD>|"}, s.Filas("Login"))
            Assert.Equal({"master|SapLlUser|db_datareader", "SBO-COMMON|SapLlUser|db_owner", "EMPRESA_UNO|SapLlUser|db_owner"}, s.Filas("Usuario"))
        End Using
    End Sub

    <Theory>
    <InlineData("<Base><Nombre>SBO-COMMON</Nombre></Base>", "", "No existe Catalogo B1 SBO-COMMON en Servidor [127.0.0.1,")>
    <InlineData("<dbUser>dbo</dbUser>", "<dbUser>otro</dbUser>", "No se Existen Compañías B1 en Catálogo SBO-COMMON del Servidor [127.0.0.1,")>
    Sub SinCatalogoNiCompaniasNoCreaNada(ByVal buscar As String, ByVal reemplazo As String, ByVal mensaje As String)
        ' buscar and reemplazo either drop the SBO-COMMON base or change dbUser from dbo to otro
        ' in the sample state.
        Using s As New Estado("sqlserver", buscar, reemplazo)
            Dim f = Abrir()
            Dim mensajes = Aceptar(f, s.Servidor, "SQL-Server-2008", "Clave.Admin1")
            Assert.Single(mensajes)
            ' Only the start is compared, since the message goes on with the port, which changes
            ' from test to test.
            Assert.StartsWith(mensaje, mensajes(0))
            Assert.False(f.IsDisposed)
            Assert.Single(s.Filas("Login"))
            Assert.Empty(s.Filas("Usuario"))
            f.Close()
        End Using
    End Sub
End Class
