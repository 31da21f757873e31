Imports Npgsql

''' <summary>The session: one open connection, the open transaction, the user.</summary>
Public Class ClsVariablesSesion
    ''' <summary>
    ''' Created on first read without locking. The setter replaces the session, and later reads of
    ''' Instancia return the new one.
    ''' </summary>
    Private Shared _instancia As ClsVariablesSesion
    ''' <summary>
    ''' A single connection shared by every entity and working class of the session.
    ''' </summary>
    Private _conn As NpgsqlConnection

    Public Shared Property Instancia As ClsVariablesSesion
        Get
            If _instancia Is Nothing Then _instancia = New ClsVariablesSesion
            Return _instancia
        End Get
        Set(value As ClsVariablesSesion)
            _instancia = value
        End Set
    End Property

    ''' <summary>The user's name.</summary>
    Public Property Usuario As String = ""

    Friend Property Trn As NpgsqlTransaction

    ''' <summary>The open connection, from MODIMAGENES_DB or the default.</summary>
    Public Function getConn() As NpgsqlConnection
        ' A connection that is not Open gets a new connection object in its place. Commands built
        ' earlier still refer to the old one.
        If _conn Is Nothing OrElse _conn.State <> ConnectionState.Open Then
            Dim cs = Environment.GetEnvironmentVariable("MODIMAGENES_DB")
            ' This default is used only when MODIMAGENES_DB is unset or blank.
            If String.IsNullOrWhiteSpace(cs) Then cs = "Host=localhost;Database=modimagenes;Username=modimagenes;Password=modimagenes"
            _conn = New NpgsqlConnection(cs)
            _conn.Open()
        End If
        Return _conn
    End Function

    ''' <summary>The server's time.</summary>
    Public ReadOnly Property FechaHora As Date
        Get
            ' Every read runs a query. LOCALTIMESTAMP is the server's local time in its session
            ' time zone, without the zone.
            Return CDate(ClsTabla.Escalar(getConn, "SELECT LOCALTIMESTAMP"))
        End Get
    End Property
End Class

''' <summary>Base of the module's working classes: connection, session transaction, server time.</summary>
Public Class ClsMain
    Public Function getConn() As NpgsqlConnection
        Return ClsVariablesSesion.Instancia.getConn
    End Function

    ''' <summary>The open transaction of the session; Nothing when none is open (also after Commit or Rollback).</summary>
    Public Function gettrn() As NpgsqlTransaction
        Dim s = ClsVariablesSesion.Instancia
        ' An ADO.NET transaction's Connection becomes Nothing once it is committed or rolled back,
        ' so a finished transaction is dropped here and Nothing is returned.
        If s.Trn IsNot Nothing AndAlso s.Trn.Connection Is Nothing Then s.Trn = Nothing
        Return s.Trn
    End Function

    Public Sub IniciarTrn()
        ' The new transaction replaces the stored one and is shared by every caller of gettrn.
        ClsVariablesSesion.Instancia.Trn = getConn.BeginTransaction
    End Sub

    Public Shared ReadOnly Property FechaHora As Date
        Get
            Return ClsVariablesSesion.Instancia.FechaHora
        End Get
    End Property

    Public Shared ReadOnly Property FechaHoy As Date
        Get
            ' Only the date part is kept. Each read still queries the server.
            Return FechaHora.Date
        End Get
    End Property
End Class

''' <summary>Cached lists of the session.</summary>
Public Class ClsEnumerados
    Public Enum Acceso
        Usuario = 0
        Administrador = 1
        ''' <summary>
        ''' Admin is a second name for the same value as Administrador.
        ''' </summary>
        Admin = 1
    End Enum

    ''' <summary>
    ''' Created once per process. Unlike the session, it cannot be replaced.
    ''' </summary>
    Public Shared ReadOnly Property Instancia As New ClsEnumerados

    Private _lstCaracteristica As List(Of caracteristica)
    ''' <summary>Every characteristic, retired ones too; set to Nothing to read them again.</summary>
    Public Property lstCaracteristica As List(Of caracteristica)
        Get
            ' The condition becomes "WHERE true ORDER BY …", so every row is loaded on first read.
            ' Setting the list to Nothing makes the next read load it again.
            Return ClsTabla.Perezoso(_lstCaracteristica, Function() ClsTabla.Lista(Of caracteristica)(Nothing, "true ORDER BY tipo, orden, id"))
        End Get
        Set(value As List(Of caracteristica))
            _lstCaracteristica = value
        End Set
    End Property

    Public ReadOnly Property lstCaracteristicaActivas As List(Of caracteristica)
        Get
            ' A new filtered list is built on each read, from the cached list.
            Return lstCaracteristica.FindAll(Function(x) Not x.baja)
        End Get
    End Property

    ''' <summary>The types named in the parameter TIPOS DE CARACTERISTICAS and those in use.</summary>
    Public ReadOnly Property lstTiposCaracteristicas As List(Of String)
        Get
            Dim tipos = parametro.GetValor("TIPOS DE CARACTERISTICAS", "IMAGEN.CALIDAD|IMAGEN.CATEGORIA|DOCUMENTO CLIENTE|TRAMITE|ORDEN.CARACTERISTICA",
                                           "Tipos de características, separados por ""|"". Un prefijo terminado en punto agrupa tipos (IMAGEN.CALIDAD).", Acceso.Administrador, "IMAGENES")
            ' Types in use are added, so a type still used by some row appears even if the
            ' parameter no longer names it. With the parameter "B|A" and rows of types "C" and
            ' "A", the result is A, B, C.
            Return tipos.Split("|"c).Select(Function(x) x.Trim).Where(Function(x) x <> "").Union(lstCaracteristica.Select(Function(x) x.tipo)).Distinct.OrderBy(Function(x) x).ToList
        End Get
    End Property

    Public ReadOnly Property lstCardinalidadCaracteristicas As List(Of String)
        Get
            ' A new list is built on each read.
            Return New List(Of String) From {"UNO", "CERO O UNO", "MULTIPLE"}
        End Get
    End Property

    Private _lst_Rubro As List(Of rubro)
    Public Property lst_Rubro As List(Of rubro)
        Get
            ' All rubros are loaded once, ordered by cod_bar and then id.
            Return ClsTabla.Perezoso(_lst_Rubro, Function() ClsTabla.Lista(Of rubro)(Nothing, "true ORDER BY cod_bar, id"))
        End Get
        Set(value As List(Of rubro))
            _lst_Rubro = value
        End Set
    End Property
End Class
