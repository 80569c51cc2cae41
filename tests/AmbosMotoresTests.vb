' The paths that SQL Server and HANA share.
Public Class AmbosMotoresTests
    <Theory>
    <InlineData("sqlserver", "SQL-Server-2016")>
    <InlineData("hana", "HANA")>
    Sub UnUsuarioExistenteSoloDaAvisoYConservaSusPermisos(ByVal motor As String, ByVal tipo As String)
        Using s As New Estado(motor)
            ' The first run creates the addon user. The state file is read only afterwards, so the
            ' second run is measured against a state that already holds that user.
            Aceptar(Abrir(), s.Servidor, tipo, "Clave.Admin1")
            Dim antes = IO.File.ReadAllText(s.Archivo)
            Dim f = Abrir()
            Dim mensajes = Aceptar(f, s.Servidor, tipo, "Clave.Admin1")
            Assert.Equal(2, mensajes.Count)
            Assert.StartsWith("Usuario Addon ya Existe.", mensajes(0))
            Assert.Equal(Fin, mensajes(1))
            Assert.True(f.IsDisposed)
            Assert.Equal(antes, IO.File.ReadAllText(s.Archivo))
        End Using
    End Sub

    <Theory>
    <InlineData("sqlserver", "SQL-Server-2005")>
    <InlineData("hana", "HANA")>
    Sub ClaveErroneaNoConectaNiCambiaNada(ByVal motor As String, ByVal tipo As String)
        Using s As New Estado(motor)
            Dim antes = IO.File.ReadAllText(s.Archivo)
            Dim f = Abrir()
            ' The password "mala" does not match the admin password of the sample state, so the
            ' connection fails before anything is sent. For SQL Server, s.Servidor carries
            ' ",port", which the expected message includes.
            Dim mensajes = Aceptar(f, s.Servidor, tipo, "mala")
            Assert.Single(mensajes)
            Assert.StartsWith("No se pudo establecer conexión con el servidor [" & s.Servidor & "]", mensajes(0))
            ' After a failed connection the window stays open, so the test closes it itself at the
            ' end.
            Assert.False(f.IsDisposed)
            Assert.Equal(antes, IO.File.ReadAllText(s.Archivo))
            f.Close()
        End Using
    End Sub
End Class
