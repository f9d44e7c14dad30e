Imports System.Collections.Concurrent
Imports System.Configuration
Imports System.Reflection
Imports Npgsql

' The connection to the PostgreSQL database of the connection string "PelroTec", and the helpers that
' the DAL classes use to run SQL with parameters (@p0, @p1, ... in the order given) and to fill
' entities: each column fills the entity's property of the same name, whatever its case.
Public Class Conection
    Private Shared ReadOnly tableColumns As New ConcurrentDictionary(Of String, List(Of String))

    Public ReadOnly Property ConnectionString As String = ConfigurationManager.ConnectionStrings("PelroTec").ConnectionString

    Public Function Open() As NpgsqlConnection
        Dim connection As New NpgsqlConnection(ConnectionString)
        connection.Open()
        Return connection
    End Function

    Private Shared Function Command(connection As NpgsqlConnection, sql As String, values() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(sql, connection)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Public Function Execute(sql As String, ParamArray values() As Object) As Integer
        Using connection = Open()
            Return Command(connection, sql, values).ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using connection = Open()
            Return Command(connection, sql, values).ExecuteScalar()
        End Using
    End Function

    Public Function List(Of T As New)(sql As String, ParamArray values() As Object) As List(Of T)
        Dim result As New List(Of T)
        Using connection = Open(), reader = Command(connection, sql, values).ExecuteReader()
            Dim properties = Enumerable.Range(0, reader.FieldCount).Select(Function(i) GetType(T).GetProperty(reader.GetName(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)).ToArray()
            While reader.Read()
                Dim item As New T
                For i = 0 To reader.FieldCount - 1
                    If properties(i) IsNot Nothing AndAlso Not reader.IsDBNull(i) Then
                        Dim type = properties(i).PropertyType
                        properties(i).SetValue(item, If(type.IsEnum, [Enum].ToObject(type, reader.GetValue(i)), Convert.ChangeType(reader.GetValue(i), type)))
                    End If
                Next
                result.Add(item)
            End While
        End Using
        Return result
    End Function

    ' The first row, or Nothing when there is none.
    Public Function Find(Of T As New)(sql As String, ParamArray values() As Object) As T
        Return List(Of T)(sql, values).FirstOrDefault()
    End Function

    ' Stores the entity as a new row of the table. With a key, the database numbers the row and the
    ' entity's key property takes that number.
    Public Sub Insert(table As String, entity As Object, Optional key As String = Nothing)
        Dim properties = Stored(table, entity, key)
        Dim sql = String.Format("insert into {0} ({1}) values ({2})", table, String.Join(",", properties.Select(Function(p) p.Name)), String.Join(",", properties.Select(Function(p, i) "@p" & i)))
        Dim values = properties.Select(Function(p) Value(p, entity)).ToArray()
        If key Is Nothing Then
            Execute(sql, values)
        Else
            Dim keyProperty = entity.GetType().GetProperty(key)
            keyProperty.SetValue(entity, Convert.ChangeType(Scalar(sql & " returning " & key, values), keyProperty.PropertyType))
        End If
    End Sub

    ' Stores the entity: a StatusType of UPDATED, _actualizacion or APPROVED changes the row that has
    ' its key, when there is one; any other stores a new row.
    Public Sub Save(table As String, entity As Object, key As String)
        Select Case entity.StatusType
            Case Enumerator.StatusType.UPDATED, Enumerator.StatusType._actualizacion, Enumerator.StatusType.APPROVED
                If Update(table, entity, key) > 0 Then Return
        End Select
        Insert(table, entity, key)
    End Sub

    ' Every row of the entity's table.
    Public Function All(Of T As New)() As List(Of T)
        Return List(Of T)("select * from tbl" & GetType(T).Name.ToLower())
    End Function

    ' Stores the entity's values in the row of the table whose key column holds the entity's key.
    Public Function Update(table As String, entity As Object, key As String) As Integer
        Dim properties = Stored(table, entity, key)
        Dim values = properties.Select(Function(p) Value(p, entity)).ToList()
        values.Add(entity.GetType().GetProperty(key).GetValue(entity))
        Dim sql = String.Format("update {0} set {1} where {2}=@p{3}", table, String.Join(",", properties.Select(Function(p, i) p.Name & "=@p" & i)), key, properties.Count)
        Return Execute(sql, values.ToArray())
    End Function

    ' The greatest value of a numbered column, 0 for an empty table.
    Public Function MaxId(table As String, key As String) As Long
        Return CLng(Scalar("select coalesce(max(" & key & "),0) from " & table))
    End Function

    ' The entity's properties that the table has columns for, the key left out.
    Private Function Stored(table As String, entity As Object, key As String) As List(Of PropertyInfo)
        Dim columns = tableColumns.GetOrAdd(table, Function(name)
                                                       Using connection = Open(), reader = Command(connection, "select * from " & name & " limit 0", {}).ExecuteReader()
                                                           Return Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetName(i)).ToList()
                                                       End Using
                                                   End Function)
        Return entity.GetType().GetProperties().Where(Function(p) columns.Contains(p.Name.ToLower()) AndAlso Not p.Name.Equals(key, StringComparison.OrdinalIgnoreCase)).ToList()
    End Function

    Private Shared Function Value(p As PropertyInfo, entity As Object) As Object
        Dim result = p.GetValue(entity)
        Return If(p.PropertyType.IsEnum, Convert.ToInt32(result), result)
    End Function
End Class
