<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives frmSession as a user does: opens it, fills it, presses its buttons, and reads and closes
' the message boxes that it shows.
Module Ventana
    Public Const Fin As String = "Instalación de Usuario Addon Finalizada"

    Function Abrir() As frmSession
        Dim f As New frmSession
        f.Show()
        Return f
    End Function

    Function Control(Of T As Control)(ByVal f As Form, ByVal nombre As String) As T
        Return CType(f.Controls(nombre), T)
    End Function

    ' Presses the button and returns the text of every message box shown meanwhile, in order.
    Function Presionar(ByVal f As Form, ByVal boton As String) As List(Of String)
        Dim mensajes As New List(Of String)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   For Each w As Form In Application.OpenForms
                                       If w.GetType().Name = "MessageBoxForm" Then
                                           mensajes.Add(w.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w))
                                           w.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Control(Of Button)(f, boton).PerformClick()
        reloj.Dispose()
        Return mensajes
    End Function

    ' Fills the window as a user does and presses Aceptar; returns the messages shown.
    Function Aceptar(ByVal f As Form, ByVal servidor As String, ByVal tipo As String, ByVal clave As String) As List(Of String)
        Control(Of TextBox)(f, "txtserver").Text = servidor
        Control(Of ComboBox)(f, "cmbBase").SelectedItem = tipo
        Control(Of TextBox)(f, "txtpasswd").Text = clave
        Return Presionar(f, "cmdAceptar")
    End Function
End Module
