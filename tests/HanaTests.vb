''' <summary>
''' Runs a full HANA install against the sample state and checks the outcome: only the finish
''' message, a closed window, an ADDONUSERCHILE user whose password lifetime is disabled, and the
''' same privilege list, granted with grant option, on both company schemas.
''' </summary>
Public Class HanaTests
    <Fact>
    Sub CreaElUsuarioConSusPermisos()
        Using s As New Estado("hana")
            Dim f = Abrir()
            Assert.Equal({Fin}, Aceptar(f, s.Servidor, "HANA", "Clave.Admin1"))
            Assert.True(f.IsDisposed)
            Assert.Equal({"SYSTEM|Clave.Admin1|true", "ADDONUSERCHILE|<ADDON_USER_PASSWORD>|false"}, s.Filas("Usuario"))
            Dim permisos = "|ADDONUSERCHILE|CREATE ANY,ALTER,DROP,INDEX,SELECT,EXECUTE,INSERT,DELETE,UPDATE|true"
            Assert.Equal({"EMPRESA_UNO" & permisos, "EMPRESA_DOS" & permisos}, s.Filas("Permiso"))
        End Using
    End Sub
End Class
