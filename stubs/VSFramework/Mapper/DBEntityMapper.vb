' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.Data
Imports System.Reflection
Imports LorlaVel.VSFramework.Base.Data
Imports LorlaVel.VSFramework.Data

Namespace LorlaVel.VSFramework.Mapper
    ''' <summary>Names the RMS table of an entity class and its business key column.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Friend Class DBTableAttribute
        Inherits Attribute
        Public ReadOnly Name As String
        Public ReadOnly BusinessKey As String
        Public Sub New(ByVal name As String, Optional ByVal businessKey As String = Nothing)
            Me.Name = name
            Me.BusinessKey = businessKey
        End Sub
    End Class

    ''' <summary>
    ''' Reads and writes the rows of an entity's RMS table: each public read/write property is the
    ''' column of the same name, and the property ID is the table's identity.
    ''' </summary>
    Public Class DBEntityMapper
        Private ReadOnly _type As Type
        Private ReadOnly _table As DBTableAttribute
        Private ReadOnly _columns As PropertyInfo()

        Private Sub New(ByVal type As Type)
            _type = type
            _table = type.GetCustomAttribute(Of DBTableAttribute)()
            _columns = type.GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.Name <> "ID").ToArray()
        End Sub

        Public Shared Function GetMapper(Of T)() As DBEntityMapper
            Return New DBEntityMapper(GetType(T))
        End Function

        ''' <summary>Every row, ordered by the named column (a property of the entity).</summary>
        Public Function GetAll(Of T)(ByVal orderBy As String) As List(Of T)
            If Not _columns.Any(Function(p) p.Name = orderBy) Then Throw New ArgumentException("no column " & orderBy, "orderBy")
            Return Load(String.Format("SELECT * FROM [{0}] ORDER BY [{1}], [ID]", _table.Name, orderBy)).Cast(Of T)().ToList()
        End Function

        ''' <summary>The row whose business key equals key, or Nothing.</summary>
        Public Function LoadByBusinessKey(ByVal key As String) As Object
            Return Load(String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", _table.Name, _table.BusinessKey), key).FirstOrDefault()
        End Function

        ''' <summary>Deletes the entity's row. The flag is kept for the callers' sake: no table here has dependent rows.</summary>
        Public Sub DeleteEntity(ByVal entity As Object, ByVal flag As Boolean)
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                dal.Execute(String.Format("DELETE FROM [{0}] WHERE [ID] = @p0", _table.Name), entity.ID)
                dal.Complete()
            End Using
        End Sub

        ''' <summary>Inserts a new entity (ID 0) and sets its ID, or updates the row of an existing one.</summary>
        Public Sub Save(ByVal entity As Object)
            Dim values = _columns.Select(Function(p) ToDb(p.GetValue(entity))).ToList()
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                If entity.ID = 0 Then
                    Dim names = String.Join(", ", _columns.Select(Function(p) "[" & p.Name & "]"))
                    Dim marks = String.Join(", ", _columns.Select(Function(p, i) "@p" & i))
                    entity.ID = CInt(dal.ExecuteScalar(String.Format("INSERT INTO [{0}] ({1}) VALUES ({2}); SELECT LAST_INSERT_ID()", _table.Name, names, marks), values.ToArray()))
                Else
                    Dim sets = String.Join(", ", _columns.Select(Function(p, i) "[" & p.Name & "] = @p" & i))
                    values.Add(entity.ID)
                    dal.Execute(String.Format("UPDATE [{0}] SET {1} WHERE [ID] = @p{2}", _table.Name, sets, _columns.Length), values.ToArray())
                End If
                dal.Complete()
            End Using
        End Sub

        Private Function Load(ByVal sql As String, ByVal ParamArray values As Object()) As List(Of Object)
            Dim table As DataTable
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                table = dal.Read(sql, values)
            End Using
            Dim entities As New List(Of Object)
            For Each row As DataRow In table.Rows
                Dim entity = Activator.CreateInstance(_type)
                For Each p In _columns.Concat({_type.GetProperty("ID")})
                    If Not IsDBNull(row(p.Name)) Then p.SetValue(entity, FromDb(row(p.Name), p.PropertyType))
                Next
                entities.Add(entity)
            Next
            Return entities
        End Function

        Private Shared Function FromDb(ByVal value As Object, ByVal type As Type) As Object
            If type.IsEnum Then Return [Enum].ToObject(type, Convert.ToInt32(value))
            Return Convert.ChangeType(value, type)
        End Function

        Private Shared Function ToDb(ByVal value As Object) As Object
            If TypeOf value Is [Enum] Then Return Convert.ToInt32(value)
            Return value
        End Function
    End Class
End Namespace
