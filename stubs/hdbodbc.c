/* Stand-in for the HANA ODBC driver, registered with unixODBC under the name HDBODBC: a thin pipe
 * to the HANA stand-in (stubs.exe hana). It reads ServerNode (host:port), UID and PWD from the
 * connection string, sends "UID\nPWD\n" and then each statement as one line, and reads back
 * "ERROR message" or "COLUMNS ROWS" followed, where COLUMNS > 0, by the names and then the rows,
 * one line each, tab-separated (ROWS is the row count of the statement where COLUMNS is 0). It
 * holds only the ODBC calls that Mono's System.Data.Odbc makes on frmSession's path; unixODBC
 * maps the W calls onto these. */
#include <sql.h>
#include <sqlext.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <netdb.h>
#include <sys/socket.h>
#include <unistd.h>

/* Every handle starts with the text of its last error. */
typedef struct { char error[512]; int fd; FILE *entrada; } Dbc;
typedef struct { char error[512]; Dbc *dbc; char **celdas; int columnas, filas, fila, leida; } Stmt;

static SQLRETURN fallo(char *error, const char *texto) {
    snprintf(error, 512, "%s", texto);
    return SQL_ERROR;
}

/* The value of key in the connection string, up to the next ';'. */
static void valor(const char *cadena, const char *clave, char *salida, size_t n) {
    size_t k = strlen(clave);
    const char *p = cadena;
    salida[0] = 0;
    for (; p && *p; p = strchr(p, ';') ? strchr(p, ';') + 1 : NULL)
        if (!strncasecmp(p, clave, k) && p[k] == '=') {
            snprintf(salida, n, "%.*s", (int)strcspn(p + k + 1, ";"), p + k + 1);
            return;
        }
}

static char *linea(Dbc *dbc) {
    char buf[4096];
    if (!fgets(buf, sizeof buf, dbc->entrada)) return strdup("ERROR connection lost");
    buf[strcspn(buf, "\n")] = 0;
    return strdup(buf);
}

SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT tipo, SQLHANDLE padre, SQLHANDLE *nuevo) {
    *nuevo = calloc(1, tipo == SQL_HANDLE_STMT ? sizeof(Stmt) : sizeof(Dbc));
    if (tipo == SQL_HANDLE_STMT) ((Stmt *)*nuevo)->dbc = padre;
    return SQL_SUCCESS;
}

static void cerrar(Stmt *s) {
    for (int i = 0; s->celdas && i < s->columnas * (s->filas + 1); i++) free(s->celdas[i]);
    free(s->celdas);
    s->celdas = NULL;
    s->columnas = s->filas = 0;
}

SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT tipo, SQLHANDLE h) {
    if (tipo == SQL_HANDLE_STMT) cerrar(h);
    free(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT h, SQLUSMALLINT opcion) {
    if (opcion == SQL_CLOSE) cerrar(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLCloseCursor(SQLHSTMT h) { return SQLFreeStmt(h, SQL_CLOSE); }
SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER n) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER n) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER n) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLMoreResults(SQLHSTMT h) { return SQL_NO_DATA; }

SQLRETURN SQL_API SQLDriverConnect(SQLHDBC h, SQLHWND w, SQLCHAR *entrada, SQLSMALLINT n, SQLCHAR *salida,
                                   SQLSMALLINT max, SQLSMALLINT *largo, SQLUSMALLINT modo) {
    Dbc *dbc = h;
    char cadena[1024], nodo[256], usuario[256], clave[256], *puerto;
    struct addrinfo *dir;
    snprintf(cadena, sizeof cadena, "%.*s", n == SQL_NTS ? (int)strlen((char *)entrada) : n, entrada);
    valor(cadena, "ServerNode", nodo, sizeof nodo);
    valor(cadena, "UID", usuario, sizeof usuario);
    valor(cadena, "PWD", clave, sizeof clave);
    if (!(puerto = strrchr(nodo, ':'))) return fallo(dbc->error, "ServerNode needs host:port");
    *puerto++ = 0;
    if (getaddrinfo(nodo, puerto, NULL, &dir)) return fallo(dbc->error, "Unknown host");
    dbc->fd = socket(dir->ai_family, SOCK_STREAM, 0);
    int conectado = !connect(dbc->fd, dir->ai_addr, dir->ai_addrlen);
    freeaddrinfo(dir);
    if (!conectado) return fallo(dbc->error, "Connection refused");
    dbc->entrada = fdopen(dbc->fd, "r");
    dprintf(dbc->fd, "%s\n%s\n", usuario, clave);
    char *respuesta = linea(dbc);
    SQLRETURN r = strncmp(respuesta, "ERROR ", 6) ? SQL_SUCCESS : fallo(dbc->error, respuesta + 6);
    free(respuesta);
    if (r != SQL_SUCCESS) fclose(dbc->entrada);
    if (salida) snprintf((char *)salida, max, "%s", cadena);
    if (largo) *largo = strlen(cadena);
    return r;
}

SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) {
    fclose(((Dbc *)h)->entrada);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLExecDirect(SQLHSTMT h, SQLCHAR *sql, SQLINTEGER n) {
    Stmt *s = h;
    cerrar(s);
    s->error[0] = 0;
    dprintf(s->dbc->fd, "%.*s\n", n == SQL_NTS ? (int)strlen((char *)sql) : (int)n, sql);
    char *cabecera = linea(s->dbc);
    if (!strncmp(cabecera, "ERROR ", 6)) {
        fallo(s->error, cabecera + 6);
        free(cabecera);
        return SQL_ERROR;
    }
    sscanf(cabecera, "%d %d", &s->columnas, &s->filas);
    free(cabecera);
    s->fila = 0;
    s->celdas = calloc(s->columnas * (s->filas + 1) + 1, sizeof(char *));
    for (int f = 0; s->columnas && f <= s->filas; f++) {
        char *texto = linea(s->dbc), *resto = texto;
        for (int c = 0; c < s->columnas; c++) s->celdas[f * s->columnas + c] = strdup(strsep(&resto, "\t") ?: "");
        free(texto);
    }
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT h, SQLSMALLINT *n) {
    *n = ((Stmt *)h)->columnas;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLRowCount(SQLHSTMT h, SQLLEN *n) {
    Stmt *s = h;
    *n = s->columnas ? -1 : s->filas;
    return SQL_SUCCESS;
}

/* Every column is a VARCHAR(256) that may be NULL. */
SQLRETURN SQL_API SQLColAttribute(SQLHSTMT h, SQLUSMALLINT col, SQLUSMALLINT campo, SQLPOINTER texto,
                                  SQLSMALLINT max, SQLSMALLINT *largo, SQLLEN *numero) {
    Stmt *s = h;
    if (campo == SQL_DESC_NAME || campo == SQL_DESC_LABEL || campo == SQL_COLUMN_NAME) {
        if (texto) snprintf(texto, max, "%s", s->celdas[col - 1]);
        if (largo) *largo = strlen(s->celdas[col - 1]);
    } else if (numero)
        *numero = campo == SQL_DESC_CONCISE_TYPE || campo == SQL_DESC_TYPE || campo == SQL_COLUMN_TYPE ? SQL_VARCHAR
                : campo == SQL_DESC_NULLABLE ? SQL_NULLABLE
                : campo == SQL_DESC_LENGTH || campo == SQL_DESC_OCTET_LENGTH || campo == SQL_DESC_DISPLAY_SIZE ? 256 : 0;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT h) {
    Stmt *s = h;
    s->leida = 0;
    return s->fila < s->filas ? (s->fila++, SQL_SUCCESS) : SQL_NO_DATA;
}

/* The whole value in one call, as SQL_C_CHAR or SQL_C_WCHAR; a second call gives SQL_NO_DATA. */
SQLRETURN SQL_API SQLGetData(SQLHSTMT h, SQLUSMALLINT col, SQLSMALLINT tipo, SQLPOINTER destino, SQLLEN max,
                             SQLLEN *largo) {
    Stmt *s = h;
    if (s->leida & (1 << col)) return SQL_NO_DATA;
    s->leida |= 1 << col;
    char *v = s->celdas[s->fila * s->columnas + col - 1];
    int ancho = tipo == SQL_C_WCHAR ? 2 : 1, n = strlen(v);
    *largo = n * ancho;
    if (max < (n + 1) * ancho) return fallo(s->error, "Buffer too small");
    for (int i = 0; i <= n; i++)
        if (ancho == 2) ((SQLWCHAR *)destino)[i] = (unsigned char)v[i];
        else ((char *)destino)[i] = v[i];
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetDiagRec(SQLSMALLINT tipo, SQLHANDLE h, SQLSMALLINT n, SQLCHAR *estado, SQLINTEGER *nativo,
                                SQLCHAR *texto, SQLSMALLINT max, SQLSMALLINT *largo) {
    char *error = h;
    if (n != 1 || !*error) return SQL_NO_DATA;
    if (estado) strcpy((char *)estado, "HY000");
    if (nativo) *nativo = 0;
    if (texto) snprintf((char *)texto, max, "%s", error);
    if (largo) *largo = strlen(error);
    return SQL_SUCCESS;
}

/* unixODBC asks for this beside SQLGetDiagRec: only the count of the records, one while an error
 * is pending. */
SQLRETURN SQL_API SQLGetDiagField(SQLSMALLINT tipo, SQLHANDLE h, SQLSMALLINT n, SQLSMALLINT campo, SQLPOINTER valor,
                                  SQLSMALLINT max, SQLSMALLINT *largo) {
    if (campo != SQL_DIAG_NUMBER) return SQL_NO_DATA;
    *(SQLINTEGER *)valor = *(char *)h != 0;
    return SQL_SUCCESS;
}
