Imports System.Reflection
Imports Npgsql
Imports Newtonsoft.Json

''' <summary>Marks a simple-typed property that is not a column of its table.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class NoPersistirAttribute : Inherits Attribute
End Class

Public Class dbCOLUMNS
    ''' <summary>The value a column of this type holds when it is empty: "" for text, 0, False, Date.MinValue (NULL in the table).</summary>
    Public Shared Function getDefaultValue(t As Type) As Object
        If t Is GetType(String) Then Return ""
        If t.IsValueType Then Return Activator.CreateInstance(t)
        Return Nothing
    End Function
End Class

''' <summary>
''' Base of every entity: the table is named like the class and its columns are the public
''' read/write properties of simple type (not marked NoPersistir, not named v + capital).
''' </summary>
Public MustInherit Class ClsTabla
    Private Shared ReadOnly _columnas As New Dictionary(Of Type, List(Of PropertyInfo))
    Private Shared ReadOnly _simples As Type() = {GetType(String), GetType(Integer), GetType(Long), GetType(Decimal), GetType(Double), GetType(Boolean), GetType(Date), GetType(Byte())}

    Public Property id As Integer
    Public Property EstadoFila As Char
    Private _adicional As String = ""
    Private _dic As Dictionary(Of String, String)

    Public Sub New()
        For Each p In Columnas(Me.GetType).Where(Function(x) x.PropertyType Is GetType(String))
            p.SetValue(Me, "")
        Next
    End Sub

    ''' <summary>Extra values of the row, kept as JSON in one text column.</summary>
    Public Property adicional As String
        Get
            Return _adicional
        End Get
        Set(value As String)
            _adicional = If(value, "")
            _dic = Nothing
        End Set
    End Property

    Private ReadOnly Property Dic As Dictionary(Of String, String)
        Get
            If _dic Is Nothing Then
                _dic = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If _adicional <> "" Then
                    For Each kv In JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(_adicional)
                        _dic(kv.Key) = kv.Value
                    Next
                End If
            End If
            Return _dic
        End Get
    End Property

    Public Function getAdicional(key As String) As String
        Dim v As String = Nothing
        Return If(Dic.TryGetValue(key, v), v, "")
    End Function

    ''' <summary>A list or array is kept joined by commas.</summary>
    Public Sub setAdicional(key As String, value As Object)
        Dic(key) = If(TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String, String.Join(",", CType(value, IEnumerable).Cast(Of Object)), Convert.ToString(value))
        _adicional = JsonConvert.SerializeObject(Dic)
    End Sub

    Protected Sub QuitarAdicional(key As String)
        Dic.Remove(key)
        _adicional = JsonConvert.SerializeObject(Dic)
    End Sub

    Protected Function ClavesAdicional() As List(Of String)
        Return Dic.Keys.ToList
    End Function

#Region "Columnas y lectura"
    Friend Shared Function Columnas(t As Type) As List(Of PropertyInfo)
        SyncLock _columnas
            If Not _columnas.ContainsKey(t) Then
                _columnas(t) = t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso _simples.Contains(p.PropertyType) AndAlso
                    p.GetCustomAttribute(Of NoPersistirAttribute) Is Nothing AndAlso Not (p.Name.Length > 1 AndAlso p.Name(0) = "v"c AndAlso Char.IsUpper(p.Name(1)))).ToList
            End If
            Return _columnas(t)
        End SyncLock
    End Function

    Private Shared Function Seleccion(t As Type, conn As NpgsqlConnection, condicion As String, prms As IDictionary(Of String, Object)) As NpgsqlCommand
        Return Comando(conn, $"SELECT {String.Join(",", Columnas(t).Select(Function(p) p.Name.ToLower))} FROM {t.Name} WHERE {condicion}", prms)
    End Function

    Protected Overridable Sub Cargar(r As NpgsqlDataReader)
        Dim cols = Columnas(Me.GetType)
        For i = 0 To r.FieldCount - 1
            Dim n = r.GetName(i)
            Dim p = cols.Find(Function(x) x.Name.Equals(n, StringComparison.OrdinalIgnoreCase))
            If p Is Nothing Then Continue For
            Dim v = r.GetValue(i)
            p.SetValue(Me, If(v Is DBNull.Value, dbCOLUMNS.getDefaultValue(p.PropertyType), If(p.PropertyType Is GetType(Byte()), v, Convert.ChangeType(v, p.PropertyType))))
        Next
    End Sub

    ''' <summary>Empty dates and Nothing go as NULL.</summary>
    Friend Shared Function Comando(conn As NpgsqlConnection, sql As String, prms As IDictionary(Of String, Object), Optional trn As NpgsqlTransaction = Nothing) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(sql, If(conn, ClsVariablesSesion.Instancia.getConn), trn)
        For Each kv In prms
            Dim v = kv.Value
            If v Is Nothing OrElse (TypeOf v Is Date AndAlso CDate(v) = Date.MinValue) Then v = DBNull.Value
            cmd.Parameters.AddWithValue(kv.Key, v)
        Next
        Return cmd
    End Function

    ''' <summary>Parameters in pairs: name, value.</summary>
    Friend Shared Function Pares(prms As Object()) As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For i = 0 To prms.Length - 2 Step 2
            d(CStr(prms(i))) = prms(i + 1)
        Next
        Return d
    End Function

    Friend Shared Function Escalar(conn As NpgsqlConnection, sql As String, ParamArray prms As Object()) As Object
        Using cmd = Comando(conn, sql, Pares(prms))
            Dim v = cmd.ExecuteScalar
            Return If(v Is DBNull.Value, Nothing, v)
        End Using
    End Function

    ''' <summary>Rows of T that meet the condition (which may end in ORDER BY).</summary>
    Protected Friend Shared Function Lista(Of T As {ClsTabla, New})(conn As NpgsqlConnection, condicion As String, prms As IDictionary(Of String, Object)) As List(Of T)
        Dim lst As New List(Of T)
        Using cmd = Seleccion(GetType(T), conn, condicion, prms), r = cmd.ExecuteReader
            While r.Read
                Dim x As New T
                x.Cargar(r)
                lst.Add(x)
            End While
        End Using
        Return lst
    End Function

    Protected Friend Shared Function Lista(Of T As {ClsTabla, New})(conn As NpgsqlConnection, condicion As String, ParamArray prms As Object()) As List(Of T)
        Return Lista(Of T)(conn, condicion, Pares(prms))
    End Function

    ''' <summary>The owner object of an id column, loaded again when the id no longer matches.</summary>
    Protected Shared Function Cargado(Of T As {ClsTabla, New})(ByRef campo As T, id As Integer) As T
        ' An object set while the id column is still 0 is kept (callers set the object, then copy its id).
        If campo Is Nothing OrElse (id <> 0 AndAlso campo.id <> id) Then campo = If(If(id = 0, Nothing, Lista(Of T)(Nothing, "id=@id", "id", id).FirstOrDefault), New T)
        Return campo
    End Function

    ''' <summary>The first row that meets the condition; when there is none, a new one is made and inserted.</summary>
    Protected Shared Function BuscarOCrear(Of T As {ClsTabla, New})(crear As Func(Of T), condicion As String, ParamArray prms As Object()) As T
        Dim x = Lista(Of T)(Nothing, condicion, prms).FirstOrDefault
        If x Is Nothing Then
            x = crear()
            x.Insert(Nothing, Nothing)
        End If
        Return x
    End Function

    Friend Shared Function Perezoso(Of T)(ByRef campo As T, cargar As Func(Of T)) As T
        If campo Is Nothing Then campo = cargar()
        Return campo
    End Function

    Protected Sub LeerPorId(conn As NpgsqlConnection, idLeer As Integer)
        Using cmd = Seleccion(Me.GetType, conn, "id=@id", Pares({"id", idLeer})), r = cmd.ExecuteReader
            If r.Read Then Cargar(r)
        End Using
    End Sub

    ''' <summary>Reads the row again by id; lists and byte fields loaded on demand are dropped so they load again.</summary>
    Public Sub Refresh()
        Dim t = Me.GetType
        While t IsNot GetType(ClsTabla)
            For Each f In t.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Where(Function(x) x.FieldType Is GetType(Byte()) OrElse GetType(IList).IsAssignableFrom(x.FieldType))
                f.SetValue(Me, Nothing)
            Next
            t = t.BaseType
        End While
        LeerPorId(Nothing, id)
    End Sub

    ''' <summary>Reads a property (any case) of any object as text; Nothing and empty dates give "".</summary>
    Public Shared Function ValorPropiedad(obj As Object, nombre As String) As String
        If obj Is Nothing Then Return ""
        Dim p = obj.GetType.GetProperty(nombre, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Dim v = If(p Is Nothing, Nothing, p.GetValue(obj))
        If TypeOf v Is Date AndAlso CDate(v) = Date.MinValue Then Return ""
        Return Convert.ToString(v)
    End Function
#End Region

#Region "Escritura"
    Protected Overridable Function Valores(insertando As Boolean) As Dictionary(Of String, Object)
        Return Columnas(Me.GetType).Where(Function(p) p.Name <> "id").ToDictionary(Function(p) p.Name.ToLower, Function(p) p.GetValue(Me))
    End Function

    Public Sub Insert(conn As NpgsqlConnection, trn As NpgsqlTransaction)
        Dim v = Valores(True)
        Using cmd = Comando(conn, $"INSERT INTO {Me.GetType.Name} ({String.Join(",", v.Keys)}) VALUES ({String.Join(",", v.Keys.Select(Function(k) "@" & k))}) RETURNING id", v, trn)
            id = CInt(cmd.ExecuteScalar)
        End Using
    End Sub

    Public Sub Update(conn As NpgsqlConnection, trn As NpgsqlTransaction)
        Dim v = Valores(False)
        Dim sql = $"UPDATE {Me.GetType.Name} SET {String.Join(",", v.Keys.Select(Function(k) k & "=@" & k))} WHERE id=@id"
        v("id") = id
        Using cmd = Comando(conn, sql, v, trn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Delete(conn As NpgsqlConnection, trn As NpgsqlTransaction)
        Using cmd = Comando(conn, $"DELETE FROM {Me.GetType.Name} WHERE id=@id", Pares({"id", id}), trn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>"D" deletes; otherwise a row without id is inserted and one with id updated.</summary>
    Public Sub InsertUpdate(conn As NpgsqlConnection, trn As NpgsqlTransaction)
        If EstadoFila = "D"c Then
            Delete(conn, trn)
        ElseIf id = 0 Then
            Insert(conn, trn)
        Else
            Update(conn, trn)
        End If
    End Sub
#End Region

End Class
