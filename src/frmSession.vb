' Provisions a fixed add-on database account on either a HANA or a SQL Server server, using
' administrator credentials typed into the form. cmdAceptar_Click dispatches on the text of
' cmbBase's selected item to Database_Hana or Database_SQLServer. Each of these opens its own
' connection from txtserver, txtlogin and txtpasswd, and checks whether the account already
' exists. If it does not, the account is created; either way it is then given rights on each
' company database listed in the SRGC catalog table. On SQL Server the creation and grants are
' handed to Crear_Usuario_2000 or Crear_Usuario_2005, which share the caller's command object and
' company DataTable. After a completed run the form closes itself, while the early error exits
' show a message and leave it open.
Imports System.Data.Sql
Imports System.Data.Odbc
Imports System.Data.SqlClient
Public Class frmSession
    ''' <summary>
    ''' Login and user name for SQL Server; Crear_Usuario_2000, Crear_Usuario_2005 and
    ''' Elimina_Usuario all build their statements from this field and password.
    ''' </summary>
    Dim Usuario As String = "SapLlUser"
    Dim password As String = "<SQL_ADDON_USER_PASSWORD>"

    Dim UsuarioLL As String = "AddOnUserChile"
    Dim passwordLL As String = "<ADDON_USER_PASSWORD>"

    ''' <summary>
    ''' HANA account name. It is compared as-is with USER_NAME in SYS.USERS and written unquoted
    ''' into CREATE USER, ALTER USER and GRANT.
    ''' </summary>
    Dim UsuarioHana As String = "ADDONUSERCHILE"
    Dim passwordHana As String = "<ADDON_USER_PASSWORD>"


    ''' <summary>
    ''' Connects through ODBC with the admin credentials, then runs three steps in order: check for
    ''' the account and create it, disable its password lifetime, and grant schema rights for each
    ''' company. Each step's Try exits the method on failure, so a step runs only if the ones before
    ''' it succeeded. An existing account is not treated as a failure and still goes on to the
    ''' rights steps. Finally restores the cursor and disposes the connection on every exit path,
    ''' including the Exit Sub statements in the inner handlers.
    ''' </summary>
    Private Sub Database_Hana()
        Dim HdbServer As String
        Dim HdbPort As String = ":30015"
        Dim HdbUsr As String
        Dim HdbPwd As String

        Dim strConnection As String = String.Empty
        Dim Conn As OdbcConnection
        Me.Cursor = Cursors.WaitCursor

        HdbServer = txtserver.Text  ' Your selected server
        HdbUsr = txtlogin.Text.Trim
        HdbPwd = txtpasswd.Text.Trim

        ' IntPtr.Size is 8 only in a 64-bit process, so the driver name is chosen to match the
        ' bitness of the running process.
        If IntPtr.Size = 8 Then
            strConnection = strConnection + "Driver={HDBODBC};"
        Else
            strConnection = strConnection + "Driver={HDBODBC32};"
        End If

        ' With server text srv01, this gives "ServerNode=srv01:30015;". The server text is not
        ' trimmed, unlike the login and password.
        strConnection = strConnection + "ServerNode=" + HdbServer + HdbPort + ";"
        strConnection = strConnection + "UID=" + HdbUsr + ";"
        strConnection = strConnection + "PWD=" + HdbPwd + ";"

        Conn = New OdbcConnection(strConnection)
        Try

            Dim Comando_sql As System.Data.Odbc.OdbcCommand
            Dim sql As String
            Dim doAdapter As System.Data.Odbc.OdbcDataAdapter
            Dim Ds As System.Data.DataSet
            Dim row As DataRow

            ' The connection is opened inside the outer Try, so a failure to connect reaches the
            ' handler at the end of the method, which names the server.
            Conn.Open()
            Dim dbname As String = ""

            ' Validar Usuario 
            Try
                sql = "SELECT * FROM " + ControlChars.Quote + "SYS" + ControlChars.Quote + "." + ControlChars.Quote + "USERS" + ControlChars.Quote + " WHERE " + ControlChars.Quote + "SYS" + ControlChars.Quote + "." + ControlChars.Quote + "USERS" + ControlChars.Quote + "." + ControlChars.Quote + "USER_NAME" + ControlChars.Quote + "='" + UsuarioHana + "'"
                Comando_sql = New System.Data.Odbc.OdbcCommand(sql, Conn)
                doAdapter = New System.Data.Odbc.OdbcDataAdapter(Comando_sql)
                Ds = New DataSet
                doAdapter.Fill(Ds, "Tabla")
                Comando_sql.ExecuteNonQuery()
                ' Any returned row means the account already exists. Throwing the "existe"
                ' sentinel skips CREATE USER, and the handler below recognises it by its message
                ' text.
                If Ds.Tables(0).Rows.Count > 0 Then
                    Throw New Exception("existe")
                End If
                ' crear usuario

                sql = "CREATE USER " & UsuarioHana & " PASSWORD " & passwordHana & ""
                Comando_sql = New System.Data.Odbc.OdbcCommand(sql, Conn)
                Comando_sql.CommandType = CommandType.Text
                Comando_sql.ExecuteNonQuery()
            Catch ex As Exception
                ' Only the sentinel message lets the method continue. Any other exception,
                ' including a failed CREATE USER, shows the error and exits.
                Select Case ex.Message
                    Case "existe"
                        MessageBox.Show("Usuario Addon ya Existe. Presione OK para Continuar" & ControlChars.CrLf & ControlChars.CrLf & "Se Verificarán los Permisos del Usuario 'ADDONUSERCHILE'", "Usuario AddOn", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case Else
                        MessageBox.Show("No hubo acceso a SYS.USERS para Verificar Usuario Addon" & ControlChars.CrLf & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                End Select
            End Try
            ' Deshabilitar Expiracion password

            Try
                ' Runs for new and existing accounts alike, so running the tool again reapplies
                ' this setting.
                sql = "ALTER USER " & UsuarioHana & " DISABLE PASSWORD LIFETIME"
                Comando_sql = New System.Data.Odbc.OdbcCommand(sql, Conn)
                Comando_sql.CommandType = CommandType.Text
                Comando_sql.ExecuteNonQuery()
            Catch ex As Exception
                MessageBox.Show("No se pudo establecer la expiración de la contrseña del Usuario Addon", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            Try
                ' Lists each company schema name from SBOCOMMON.SRGC. The DB_NAME alias is the
                ' column the loop reads below.
                sql = "SELECT " + ControlChars.Quote + "SBOCOMMON" + ControlChars.Quote + "." + ControlChars.Quote + "SRGC" + ControlChars.Quote + "." + ControlChars.Quote + "dbName" + ControlChars.Quote + " AS " + ControlChars.Quote + "DB_NAME" + ControlChars.Quote + " FROM " + ControlChars.Quote + "SBOCOMMON" + ControlChars.Quote + "." + ControlChars.Quote + "SRGC" + ControlChars.Quote + ""
                Comando_sql = New System.Data.Odbc.OdbcCommand(sql, Conn)
                doAdapter = New System.Data.Odbc.OdbcDataAdapter(Comando_sql)
                Ds = New DataSet
                doAdapter.Fill(Ds, "Tabla")
                Comando_sql.ExecuteNonQuery()
                ' Issues one GRANT per company schema. The first failing GRANT ends both the loop
                ' and the method, so schemas after it get no grant on that run, while grants
                ' already issued stay in place. If SRGC has no rows, no grants are made but the
                ' finished message is still shown.
                For Each row In Ds.Tables(0).Rows

                    dbname = row("DB_NAME").ToString.Trim

                    ' The schema name is double-quoted so its exact case is kept. For example,
                    ' dbname SBODEMO produces ON SCHEMA "SBODEMO".
                    sql = "GRANT CREATE ANY, ALTER, DROP, INDEX, SELECT, EXECUTE, INSERT, DELETE ,UPDATE ON SCHEMA " & ControlChars.Quote & dbname & ControlChars.Quote & " TO " & UsuarioHana & " WITH GRANT OPTION"
                    Comando_sql = New System.Data.Odbc.OdbcCommand(sql, Conn)
                    Comando_sql.CommandType = CommandType.Text
                    Comando_sql.ExecuteNonQuery()
                Next
            Catch ex As Exception
                MessageBox.Show("No se pudo accesar Catálogo de B1 en Servidor [" & txtserver.Text.Trim & "]" & ControlChars.CrLf & ControlChars.CrLf & ex.Message)
                Exit Sub
            End Try

            ' Success path. The connection is closed here, and Finally disposes it afterwards.
            Me.Cursor = Cursors.Default

            MessageBox.Show("Instalación de Usuario Addon Finalizada")
            Conn.Close()
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("No se pudo establecer conexión con el servidor [" & txtserver.Text & "]" & ControlChars.CrLf & ex.ToString)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
            Conn.Dispose()
        End Try


    End Sub


    ''' <summary>
    ''' Connects to master with the admin credentials and checks whether the login exists; this
    ''' check is informational only and never stops the method. It then requires the SBO-COMMON
    ''' database, loads the company rows and hands off by version. There is no Finally here, so each
    ''' exit path resets the cursor and closes the connection itself. Any new early return must do
    ''' the same.
    ''' </summary>
    Private Sub Database_SQLServer()
        Me.Cursor = Cursors.WaitCursor
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim sqlCompanias As String
        Dim da As SqlClient.SqlDataAdapter
        Dim dt As DataTable
        Dim con As System.Data.SqlClient.SqlConnection
        Try
            ' Connects to master so that syslogins and sysdatabases can be queried. Later commands
            ' switch to other databases with USE.
            con = New SqlClient.SqlConnection("Data Source=" & txtserver.Text.Trim & ";Initial Catalog=master;User Id=" & txtlogin.Text.Trim & ";Password=" & txtpasswd.Text.Trim & " ")
            con.Open()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("No se pudo establecer conexión con el servidor [" & txtserver.Text & "]" & ControlChars.CrLf & ex.ToString)
            Return
        End Try
        sqlcmd.Connection = con
        sqlcmd.CommandType = CommandType.Text
        Try
            sqlcmd.CommandText = "select COUNT(name) as Existe from syslogins where name = '" & Usuario & "'"
            ' A count of 1 only triggers the informational message. Whether the login exists, is
            ' missing, or the query fails, the handler does not return, and execution continues to
            ' the catalog check.
            If CInt(sqlcmd.ExecuteScalar()) = 1 Then
                Me.Cursor = Cursors.Default
                Throw New Exception("existe")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Select Case ex.Message
                Case "existe"
                    MessageBox.Show("Usuario Addon ya Existe. Presione OK para Continuar" & ControlChars.CrLf & ControlChars.CrLf & "Se Verificarán los Permisos del Usuario 'SapLlUser'", "Usuario AddOn", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case Else
                    MessageBox.Show("No hubo acceso a syslogins para Verificar Usuario Addon", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
        End Try
        Try
            ' A missing SBO-COMMON database ends the method, because the later query and the user
            ' steps refer to that database by name.
            sqlcmd.CommandText = "select COUNT(name) as Valor from sysdatabases where name = 'SBO-COMMON'"
            If CInt(sqlcmd.ExecuteScalar()) = 0 Then
                Me.Cursor = Cursors.Default
                MessageBox.Show("No existe Catalogo B1 SBO-COMMON en Servidor [" & txtserver.Text.Trim & "]")
                con.Close()
                Exit Sub
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("No se pudo accesar Catálogo de B1 en Servidor [" & txtserver.Text.Trim & "]" & ControlChars.CrLf & ControlChars.CrLf & ex.Message)
            con.Close()
            Return
        End Try

        ' Only rows whose dbuser is 'dbo' count as company databases. Their dbname column drives
        ' the per-database loop in Crear_Usuario_2000 and Crear_Usuario_2005.
        sqlCompanias = "Select * from [SBO-COMMON].[dbo].SRGC WHERE dbuser = 'dbo'"
        da = New SqlClient.SqlDataAdapter(sqlCompanias, con)
        dt = New DataTable
        Try
            da.Fill(dt)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("No se pudo Rescatar Listado de Compañías de B1 en Servidor [" & txtserver.Text.Trim & "]" & ControlChars.CrLf & ControlChars.CrLf & ex.Message)
            con.Close()
            Return
        End Try
        ' An empty list stops the method before any login is created.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MessageBox.Show("No se Existen Compañías B1 en Catálogo SBO-COMMON del Servidor [" & txtserver.Text.Trim & "]")
            con.Close()
            Exit Sub
        End If

        Try
            ' The selected item is compared as text. Versions 2005 through 2016 all share the
            ' CREATE LOGIN path, and an item not listed here matches no Case, so no account work
            ' is done.
            Select Case cmbBase.SelectedItem
                Case "SQL-Server-2000"
                    Crear_Usuario_2000(sqlcmd, dt, con)
                Case "SQL-Server-2005", "SQL-Server-2008"
                    Crear_Usuario_2005(sqlcmd, dt, con)
                Case "SQL-Server-2012", "SQL-Server-2014", "SQL-Server-2016"
                    Crear_Usuario_2005(sqlcmd, dt, con)
            End Select

        Catch ex As SqlException
            Me.Cursor = Cursors.Default
            Select Case ex.Number
                Case 15025
                    MessageBox.Show("Usuario Addon ya existe. Utilice Administrador Corporativo" & ControlChars.CrLf & "para asignar los siguientes permisos : " & ControlChars.CrLf & ControlChars.CrLf & "[master]=db_datareader" & ControlChars.CrLf & "[SBO-COMMON]=db_datareader" & ControlChars.CrLf & "[SBO-DATA'S]=db_owner (todas)", "Permisos a Asignar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case Else
                    MessageBox.Show("No se pudo crear usuario de Addon en SQL Server en  Servidor [" & txtserver.Text.Trim & "]" & ControlChars.CrLf & ControlChars.CrLf & ex.Message & ControlChars.CrLf & "Error : " & ex.Number)
            End Select

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("No se pudo crear usuario de Addon en SQL Server en  Servidor " & txtserver.Text.Trim & ControlChars.CrLf & ControlChars.CrLf & ex.Message)
            con.Close()
            Return
        End Try

        ' Reached after the version dispatch completes, or after the SqlException handler above.
        Me.Cursor = Cursors.Default
        MessageBox.Show("Instalación de Usuario Addon Finalizada")
        con.Close()
        Me.Close()

    End Sub

    ''' <summary>
    ''' "HANA" takes the ODBC path. Every other item, including all the SQL Server versions, takes
    ''' the SqlClient path.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        If cmbBase.SelectedItem = "HANA" Then

            Database_Hana()
        Else
            Database_SQLServer()
        End If

    End Sub

    ''' <summary>
    ''' Drops the database user in master, SBO-COMMON and each company database, and only then drops
    ''' the server login. The login goes last because a login still mapped to database users cannot
    ''' be dropped. Returns True only when every step succeeded. The first failure skips the
    ''' remaining drops, shows the list of permissions, and returns False.
    ''' </summary>
    Private Function Elimina_Usuario(ByVal dtt As DataTable, ByVal cmd As SqlClient.SqlCommand, ByVal cnn As SqlConnection) As Boolean
        Dim x As Integer
        Try

            cmd.CommandText = "USE [master] ;EXEC sp_dropuser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [SBO-COMMON] ;EXEC sp_dropuser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            For x = 0 To dtt.Rows.Count - 1
                cmd.CommandText = "USE [" & dtt.Rows(x)("dbname").ToString.Trim & "];EXEC sp_dropuser '" & Usuario & "'"
                cmd.ExecuteNonQuery()
            Next x
            cmd.CommandText = "exec sp_droplogin '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MessageBox.Show("Usuario no puede ser Eliminado. Utilice Administrador Corporativo" & ControlChars.CrLf & "para asignar los siguientes permisos : " & ControlChars.CrLf & ControlChars.CrLf & "[master]=db_datareader" & ControlChars.CrLf & "[SBO-COMMON]=db_datareader" & ControlChars.CrLf & "[SBO-DATA'S]=db_owner (todas)", "Permisos a Asignar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates the login with sp_addlogin. It then adds the user to master as db_datareader and to
    ''' SBO-COMMON as db_owner, and finally adds the user as db_owner in each company database. The
    ''' server-level steps share one Try, so the first failure among them skips the rest of that
    ''' block. Each company database has its own Try, so a failure in one database does not stop the
    ''' others.
    ''' </summary>
    Private Sub Crear_Usuario_2000(ByVal cmd As SqlClient.SqlCommand, ByVal dtt As DataTable, ByVal cnn As SqlConnection)
        Dim x As Integer
        Try

            cmd.CommandText = "exec sp_addlogin '" & Usuario & "','" & password & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [master] ;EXEC sp_adduser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [master] ;EXEC sp_addrolemember 'db_datareader','" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [SBO-COMMON] ;EXEC sp_adduser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [SBO-COMMON] ;EXEC sp_addrolemember 'db_owner','" & Usuario & "'"
            cmd.ExecuteNonQuery()
        Catch ex As SqlException
            Select Case ex.Number
                ' Error 15025 is passed over without a message, and any other SqlException is
                ' shown. Non-SQL exceptions are swallowed by the empty handler. In every case the
                ' company loop still runs.
                Case 15025
                Case Else
                    MessageBox.Show("Error al Tratar de crear Acceso a master o SBO-COMMON." & ControlChars.CrLf & "(" & ex.Number & ") " & ex.Message)
            End Select

        Catch ex As Exception

        End Try
        ' Each command carries its own USE, so it does not depend on which database the previous
        ' command left active. A dbname of " SBODEMO " is trimmed to give "USE [SBODEMO];exec
        ' sp_adduser ...". The brackets allow names containing hyphens.
        For x = 0 To dtt.Rows.Count - 1
            Try
                cmd.CommandText = "USE [" & dtt.Rows(x)("dbname").ToString.Trim & "];exec sp_adduser '" & Usuario & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "USE [" & dtt.Rows(x)("dbname").ToString.Trim & "];EXEC sp_addrolemember 'db_owner','" & Usuario & "'"
                cmd.ExecuteNonQuery()
            Catch ex As SqlException
                Select Case ex.Number
                    ' Error 15023 is passed over silently. Any other error names the database, and
                    ' the loop moves on to the next row.
                    Case 15023
                    Case Else
                        MessageBox.Show("No se pudo dar acceso a Base de Datos " & dtt.Rows(x)("dbname").ToString.Trim, "Error AddRoleMember", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
            Catch ex As Exception
                MessageBox.Show("No se pudo dar acceso a Base de Datos " & dtt.Rows(x)("dbname").ToString.Trim, "Error AddRoleMember", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Same sequence as Crear_Usuario_2000, except that the login is created with CREATE LOGIN. The
    ''' master, SBO-COMMON and per-database steps and their error handling are identical.
    ''' </summary>
    Private Sub Crear_Usuario_2005(ByVal cmd As SqlClient.SqlCommand, ByVal dtt As DataTable, ByVal cnn As SqlConnection)
        Dim x As Integer
        Try
            ' Creates the login with expiration and policy checks off and no server role. If the
            ' login exists, error 15025 ends this block, so the master and SBO-COMMON user steps
            ' below it are skipped too.
            cmd.CommandText = "CREATE LOGIN " & Usuario & " WITH PASSWORD = '" & password & "',CHECK_EXPIRATION =  OFF,CHECK_POLICY = OFF"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [master] ;EXEC sp_adduser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [master] ;EXEC sp_addrolemember 'db_datareader','" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [SBO-COMMON] ;EXEC sp_adduser '" & Usuario & "'"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "USE [SBO-COMMON] ;EXEC sp_addrolemember 'db_owner','" & Usuario & "'"
            cmd.ExecuteNonQuery()
        Catch ex As SqlException
            Select Case ex.Number
                Case 15025
                Case Else
                    MessageBox.Show("Error al Tratar de crear Acceso a master o SBO-COMMON." & ControlChars.CrLf & "(" & ex.Number & ") " & ex.Message)
            End Select

        Catch ex As Exception

        End Try
        ' Per company database, adds the user and makes it db_owner. A failure affects only that
        ' row, and the loop continues with the next one.
        For x = 0 To dtt.Rows.Count - 1
            Try
                cmd.CommandText = "USE [" & dtt.Rows(x)("dbname").ToString.Trim & "];exec sp_adduser '" & Usuario & "'"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "USE [" & dtt.Rows(x)("dbname").ToString.Trim & "];EXEC sp_addrolemember 'db_owner','" & Usuario & "'"
                cmd.ExecuteNonQuery()
            Catch ex As SqlException
                Select Case ex.Number
                    Case 15023
                    Case Else
                        MessageBox.Show("No se pudo dar acceso a Base de Datos " & dtt.Rows(x)("dbname").ToString.Trim, "Error AddRoleMember", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
            Catch ex As Exception
                MessageBox.Show("No se pudo dar acceso a Base de Datos " & dtt.Rows(x)("dbname").ToString.Trim, "Error AddRoleMember", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Sets Cancel before closing, so a caller that opened the form modally receives that result.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Setting SelectedIndex raises cmbBase_SelectedValueChanged, which fills txtlogin with the
    ''' default admin login for whichever platform is at index 1.
    ''' </summary>
    Private Sub frmSession_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbBase.SelectedIndex = 1
        txtserver.Text = "ServerName"
        cmbBase.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Fills in the usual administrator login for the chosen platform, SYSTEM for HANA and sa
    ''' otherwise, and overwrites anything already typed in txtlogin.
    ''' </summary>
    Private Sub cmbBase_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBase.SelectedValueChanged

        If cmbBase.SelectedItem = "HANA" Then
            txtlogin.Text = "SYSTEM"
        Else
            txtlogin.Text = "sa"
        End If

    End Sub
End Class
