''' <summary>
''' Checks frmSession with no server: its title and first values, a login that follows the base type
''' (SYSTEM for HANA, sa for SQL Server), and a Cancelar that shows no message, sets Cancel and
''' disposes the window.
''' </summary>
Public Class VentanaTests
    <Fact>
    Sub AbreConLosValoresIniciales()
        Dim f = Abrir()
        Assert.Equal("Inicio de Sesión para SQL Server (Libros Legales)", f.Text)
        Assert.Equal("ServerName", Control(Of TextBox)(f, "txtserver").Text)
        Assert.Equal("SQL-Server-2005", Control(Of ComboBox)(f, "cmbBase").SelectedItem)
        Assert.Equal("sa", Control(Of TextBox)(f, "txtlogin").Text)
        f.Close()
    End Sub

    <Fact>
    Sub ElTipoDeBaseCambiaElLogin()
        Dim f = Abrir()
        Dim cmbBase = Control(Of ComboBox)(f, "cmbBase")
        cmbBase.SelectedItem = "HANA"
        Assert.Equal("SYSTEM", Control(Of TextBox)(f, "txtlogin").Text)
        cmbBase.SelectedItem = "SQL-Server-2014"
        Assert.Equal("sa", Control(Of TextBox)(f, "txtlogin").Text)
        f.Close()
    End Sub

    <Fact>
    Sub CancelarCierraLaVentana()
        Dim f = Abrir()
        Assert.Empty(Presionar(f, "cmdCancelar"))
        Assert.Equal(DialogResult.Cancel, f.DialogResult)
        ' The form is already disposed here, so no Close call follows.
        Assert.True(f.IsDisposed)
    End Sub
End Class
