Imports System.Collections.Generic
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Threading
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data


''' <summary>
''' Wraps a DataTable as a list of objects of a runtime-emitted type whose properties mirror the
''' table's columns. Each read builds a fresh object from a row. Add, Insert, Remove and the indexer
''' setter change only the in-memory table, while Save and Delete send SQL to the database.
''' </summary>
Public Class DynamicClassManager
    Implements IManagerObject(Of Object), IList(Of Object), IDisposable

    ''' <summary>
    ''' cacheLock guards AssemblyCache, which all instances and threads share, so managers whose
    ''' columns have the same names and types in the same order reuse one emitted type.
    ''' </summary>
    Private Shared cacheLock As New Object
    ''' <summary>
    ''' Keyed by the CalculateMD5 result of the column signature built in GetOrCreateType.
    ''' </summary>
    Private Shared AssemblyCache As New Dictionary(Of String, Type)

    ''' <summary>
    ''' The query must run before the type is made, because the emitted properties come from the
    ''' DataTypes of the returned columns. Field text such as "expr AS alias" goes verbatim into the
    ''' SELECT and is recorded by EvaluateForAliases.
    ''' </summary>
    Public Sub New(ByVal table As String, ByVal fields As List(Of String))
        mFields = fields
        dt = GetData(GenerateSelect(table, fields))
        mType = GetOrCreateType(GetFieldTypes(dt))
        fieldAliases = EvaluateForAliases(fields)
    End Sub

    Public Sub New(ByVal table As String, ByVal fields As List(Of String), ByVal where As Dictionary(Of String, String))
        mFields = fields
        ' Each where value becomes @w0, @w1, … by enumeration position, matching the names
        ' GenerateSelect writes beside the keys; Keys and Values of one Dictionary enumerate in
        ' the same order.
        dt = GetData(GenerateSelect(table, fields, where), where.Values.Select(Function(v, i) New SqlParameter("@w" & i, v)).ToArray)
        mType = GetOrCreateType(GetFieldTypes(dt))
        fieldAliases = EvaluateForAliases(fields)
    End Sub

    ''' <summary>
    ''' No aliases are evaluated here, so fieldAliases stays empty and Save and Delete use the
    ''' column names as SQL names.
    ''' </summary>
    Public Sub New(ByVal table As DataTable)
        mFields = (From c As DataColumn In table.Columns Select c.ColumnName).ToList

        dt = table
        mType = GetOrCreateType(GetFieldTypes(dt))
    End Sub


    Public Sub Add(ByVal o As Object) Implements System.Collections.Generic.ICollection(Of Object).Add
        ' Only instances of mType itself pass, meaning objects from AddNew, the indexer, the
        ' enumerator, or another manager that shares the cached type.
        If o.GetType IsNot mType Then Throw New InvalidCastException(String.Format("Cannot cast type '{0}' to type '{1}'", o.GetType.Name, mType.Name))
        ' Contains matches by column values, not by reference, so a different object whose values
        ' all equal an existing row is refused too.
        If Me.Contains(o) = True Then Throw New DataException("This object is already in the collection")

        Dim newR As DataRow = dt.NewRow
        For Each column As DataColumn In dt.Columns
            ' Every column has a same-named property because mType was emitted from these columns.
            ' Nothing reaches the database until Save.
            newR(column.ColumnName) = mType.GetProperty(column.ColumnName).GetValue(o, Nothing)
        Next

        dt.Rows.Add(newR)
        newObejcts.Add(o)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of Object).Clear
        ' Empties only the in-memory rows; no database rows are deleted.
        dt.Rows.Clear()
    End Sub


    Public Function Contains(ByVal item As Object) As Boolean Implements System.Collections.Generic.ICollection(Of Object).Contains
        Return IndexOf(item) > -1
    End Function

    Public Sub CopyTo(ByVal array() As Object, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of Object).CopyTo
        Dim l As New List(Of Object)
        ' Goes through the enumerator, so the array receives freshly built objects, not stored
        ' instances.
        For Each obj As Object In Me
            l.Add(obj)
        Next
        l.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of Object).Count
        Get
            ' dt is Nothing after Dispose, which makes the count 0 there.
            If dt Is Nothing Then
                Return 0
            Else
                Return dt.Rows.Count
            End If
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of Object).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As Object) As Boolean Implements System.Collections.Generic.ICollection(Of Object).Remove
        Dim i As Integer = IndexOf(item)
        If i < 0 Then Return False
        RemoveAt(i)
        Return True
    End Function

    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of Object) Implements System.Collections.Generic.IEnumerable(Of Object).GetEnumerator
        ' Delegates to the non-generic GetEnumerator, which hands out a DynamicClassEnumerator.
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Linear scan for the first row whose every column equals the item's same-named property after
    ''' both sides pass through nz. ret counts the rows visited, so it ends on that row's position.
    ''' Example: with rows Id=1 and Id=2 and an item with Id=2, the first row fails, the second
    ''' matches, and the method returns 1; no match returns -1.
    ''' </summary>
    Public Function IndexOf(ByVal item As Object) As Integer Implements System.Collections.Generic.IList(Of Object).IndexOf
        Dim ret As Integer = -1
        Dim found As Boolean = False
        For Each dr As DataRow In dt.Rows
            ret += 1
            Dim allEqual As Boolean = True
            For Each column As DataColumn In dt.Columns
                If (nz(dr(column.ColumnName), Nothing) <> nz(mType.GetProperty(column.ColumnName).GetValue(item, Nothing), Nothing)) Then

                    allEqual = False
                    Exit For
                End If
            Next
            found = allEqual
            If found = True Then Exit For
        Next
        If found = False Then Return -1
        Return ret
    End Function

    ''' <summary>
    ''' Unlike Add, there is no type or duplicate check, so the item only needs a readable property
    ''' for every column.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal item As Object) Implements System.Collections.Generic.IList(Of Object).Insert
        Dim newRow As DataRow = dt.NewRow
        For Each column As DataColumn In dt.Columns
            newRow(column.ColumnName) = mType.GetProperty(column.ColumnName).GetValue(item, Nothing)
        Next
        ' DataRowCollection.InsertAt appends the row when the index is past the end.
        dt.Rows.InsertAt(newRow, index)
    End Sub

    Default Public Property Item(ByVal index As Integer) As Object Implements System.Collections.Generic.IList(Of Object).Item
        Get
            ' Builds a new object on each read, so changing the returned object leaves the row
            ' untouched until it is assigned back through this setter.
            Dim ret As Object = Activator.CreateInstance(mType)
            Dim dr As DataRow = dt.Rows(index)
            For Each column As DataColumn In dt.Columns
                ' A cell for which nz gives Nothing is not assigned, so that property keeps its
                ' type's default.
                If nz(dr(column.ColumnName), Nothing) IsNot Nothing Then mType.GetProperty(column.ColumnName).SetValue(ret, dr(column.ColumnName), Nothing)
            Next
            Return ret
        End Get
        Set(ByVal value As Object)
            Dim ret As Object = Activator.CreateInstance(mType)
            Dim dr As DataRow = dt.Rows(index)
            For Each column As DataColumn In dt.Columns
                Dim newV As Object = mType.GetProperty(column.ColumnName).GetValue(value, Nothing)
                ' Only values that differ are written, so an unchanged read-only column, such as
                ' the identity key, is never assigned; DataRow refuses writes to read-only
                ' columns.
                If Not Object.Equals(dr(column.ColumnName), newV) Then
                    dr(column.ColumnName) = newV
                End If

            Next
        End Set
    End Property

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of Object).RemoveAt
        ' Removes the row in memory only; use Delete for the database.
        dt.Rows.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' The new object has all default values, including key 0, so Save treats it as an INSERT.
    ''' While an all-default row is still in the table, a second AddNew throws from the duplicate
    ''' check in Add.
    ''' </summary>
    Public Function AddNew() As Object Implements IManagerObject(Of Object).AddNew
        Dim o As Object = Activator.CreateInstance(mType)
        Add(o)
        Return o
    End Function

    Public Sub Delete(ByVal itm As Object) Implements IManagerObject(Of Object).Delete
        ' The key is the first AutoIncrement column; First throws when there is none, so Delete
        ' and Save both need an identity column.
        Dim pkFleld As String = (From c As DataColumn In dt.Columns Where c.AutoIncrement = True Select c.ColumnName).First
        Dim value As String = itm.GetType.GetProperty(pkFleld).GetValue(itm, Nothing)
        ' When the key was selected under an alias, the SQL uses the expression text from before "
        ' AS ".
        pkFleld = If(fieldAliases.ContainsKey(pkFleld), fieldAliases(pkFleld), pkFleld)

        ' The table name is whatever dt.TableName holds. The row itself stays in the in-memory
        ' table.
        Dim sql As String = String.Format("DELETE FROM {0} WHERE {1} = @pk", dt.TableName, pkFleld)
        Dim ex As Exception = Nothing
        Dim ret As Boolean = ScalarConnection.TryRunSql(sql, ex, New SqlParameter() {New SqlParameter("@pk", value)})

        ' A False result is turned into an exception carrying ex as its inner exception.
        If Not ret Then Throw New Exception("Unable to delete record", ex)
    End Sub

    ''' <summary>
    ''' Each enumerated object is a fresh copy. For an insert, Save(itm) still finds the matching
    ''' row through IndexOf and writes the new key into it.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of Object).Save
        For Each itm As Object In Me
            Save(itm)
        Next
    End Sub

    Public Sub Save(ByVal itm As Object) Implements IManagerObject(Of Object).Save
        Dim sql As String = String.Empty
        Dim tableName As String = dt.TableName
        ' Identity and read-only columns are left out, so they are never sent in INSERT or UPDATE.
        Dim fields As IEnumerable(Of String) = From c As DataColumn In dt.Columns Where c.AutoIncrement = False And c.ReadOnly = False Select c.ColumnName
        Dim parameters As New List(Of SqlParameter)
        Dim pkFleld As String = (From c As DataColumn In dt.Columns Where c.AutoIncrement = True Select c.ColumnName).First
        Dim value As String = itm.GetType.GetProperty(pkFleld).GetValue(itm, Nothing)
        pkFleld = If(fieldAliases.ContainsKey(pkFleld), fieldAliases(pkFleld), pkFleld)

        ' A key of 0 or less, the default of a new object, means INSERT; a positive key means
        ' UPDATE. Example: AddNew gives Id 0, which becomes an INSERT, while a loaded row with Id
        ' 42 becomes an UPDATE with @pk = 42.
        If value <= 0 Then 'We're an INSERT
            sql = "INSERT INTO {0} ({1}) VALUES ({2})"
            Dim _fields As String = String.Empty
            Dim _params As String = String.Empty

            ' Parameters are named @p0, @p1, … by position in fields, and the column list uses the
            ' alias source where one exists.
            For i As Integer = 0 To fields.Count - 1
                Dim str As String = fields(i)
                Dim field As String = If(fieldAliases.ContainsKey(str), fieldAliases(str), str)
                Dim param As New SqlParameter(String.Format("@p{0}", i), itm.GetType.GetProperty(str).GetValue(itm, Nothing))
                parameters.Add(param)

                If _fields.IsNullOrEmpty = False Then _fields &= ", "
                _fields &= field
                If _params.IsNullOrEmpty = False Then _params &= ", "
                _params &= param.ParameterName
            Next
            ' Example: a table Person with Id (identity), Name and Age gives "INSERT INTO Person
            ' (Name, Age) VALUES (@p0, @p1)".
            sql = String.Format(sql, tableName, _fields, _params)
            'The INSERT hands back its new key, which goes to the item and its row, so the next Save is an UPDATE
            Dim pkColumn As DataColumn = (From c As DataColumn In dt.Columns Where c.AutoIncrement = True).First
            ' The row position is found before the key is set, while the item still matches its
            ' row value for value; after SetValue the key would differ and IndexOf would return
            ' -1.
            Dim index As Integer = IndexOf(itm)
            ' SCOPE_IDENTITY runs in the same batch, so it returns the key generated by this
            ' INSERT.
            Dim newID As Object = ScalarConnection.RunScalar(sql & " SELECT SCOPE_IDENTITY()", parameters.ToArray)
            If nz(newID, Nothing) Is Nothing Then Throw New Exception("Unable to save record")
            ' SCOPE_IDENTITY returns a decimal, so it is converted to the column's type before
            ' being set on a property of that type.
            newID = Convert.ChangeType(newID, pkColumn.DataType)
            itm.GetType.GetProperty(pkColumn.ColumnName).SetValue(itm, newID, Nothing)
            Dim isReadOnly As Boolean = pkColumn.ReadOnly 'an identity column is read only for the rows in the table
            ' The read-only flag is lifted only long enough to store the key in the row, then
            ' restored.
            pkColumn.ReadOnly = False
            If index > -1 Then dt.Rows(index)(pkColumn) = newID
            pkColumn.ReadOnly = isReadOnly
            ' Returns early because the INSERT already ran through RunScalar and must not run
            ' again through TryRunSql below.
            Return

        Else 'We're an UPDATE
            Dim _fields As String = String.Empty

            ' Example: "UPDATE Person SET Name=@p0, Age=@p1 WHERE Id = @pk".
            sql = "UPDATE {0} SET {1} WHERE {2} = @pk"
            For i As Integer = 0 To fields.Count - 1
                Dim str As String = fields(i)
                Dim field As String = If(fieldAliases.ContainsKey(str), fieldAliases(str), str)
                Dim param As New SqlParameter(String.Format("@p{0}", i), itm.GetType.GetProperty(str).GetValue(itm, Nothing))
                parameters.Add(param)
                If _fields.IsNullOrEmpty = False Then _fields &= ", "
                _fields &= String.Format("{0}={1}", field, param.ParameterName)
            Next

            parameters.Add(New SqlParameter("@pk", value))
            sql = String.Format(sql, tableName, _fields, pkFleld)
        End If

        Dim ex As Exception = Nothing
        Dim ret As Boolean = ScalarConnection.TryRunSql(sql, ex, parameters.ToArray)
        If Not ret Then Throw New Exception("Unable to save record", ex)
    End Sub

    ''' <summary>
    ''' Column order becomes property order and also the order of the cache key in GetOrCreateType.
    ''' </summary>
    Private Shared Function GetFieldTypes(ByVal dt As DataTable) As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)
        For Each column As DataColumn In dt.Columns
            ret.Add(column.ColumnName, column.DataType)
        Next
        Return ret
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New DynamicClassEnumerator(Me)
    End Function

    Private Shared Function GetData(ByVal sql As String, ParamArray params() As SqlParameter) As DataTable
        Return ScalarConnection.DTable(sql, params)
    End Function

    ''' <summary>
    ''' Splits each field at the first case-insensitive " as " and maps the text after those four
    ''' characters to the text before them. Example: "FirstName as Name" maps Name to FirstName. A
    ''' repeated alias makes Dictionary.Add throw.
    ''' </summary>
    Private Shared Function EvaluateForAliases(ByVal fields As List(Of String)) As Dictionary(Of String, String)
        Dim ret As New Dictionary(Of String, String)
        For Each f As String In fields
            If f.ToLower.Contains(" as ") Then
                Dim i As Integer = f.ToLower.IndexOf(" as ")
                Dim islength As Integer = i + 4
                ret.Add(f.Substring(islength), f.Substring(0, i))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Joins the fields with ", " verbatim and appends the table as given. Example: Id and Name
    ''' from Person give "SELECT Id, Name FROM Person". _fields starts as Nothing, which VB treats
    ''' as "" in &lt;&gt; and &amp;=.
    ''' </summary>
    Private Shared Function GenerateSelect(ByVal table As String, ByVal fields As List(Of String))
        Dim sql As String = "SELECT {0} FROM {1}"
        Dim _fields As String
        For Each f As String In fields
            If _fields <> "" Then _fields &= ", "
            _fields &= f
        Next
        Return String.Format(sql, _fields, table)
    End Function

    Private Shared Function GenerateSelect(ByVal table As String, ByVal fields As List(Of String), ByVal where As Dictionary(Of String, String))
        Dim sql As String = GenerateSelect(table, fields)
        Dim whereClause As String = ""

        If where.Count > 0 Then
            For Each kvp As KeyValuePair(Of String, String) In where
                If whereClause <> "" Then whereClause &= " AND "
                whereClause &= String.Format(" {0} = @w{1} ", kvp.Key, where.Keys.ToList.IndexOf(kvp.Key))
            Next
        End If

        If whereClause = "" Then Return sql

        Return String.Format("{0} WHERE {1}", sql, whereClause)
    End Function

    ''' <summary>
    ''' Emits a public type that has, for each entry, a public backing field m_&lt;name&gt; and a
    ''' property whose get and set accessors just load or store that field. Every call defines a new
    ''' run-only dynamic assembly, so GetOrCreateType caches the result per column shape.
    ''' </summary>
    Private Shared Function CreateType(ByVal fields As Dictionary(Of String, Type)) As Type
        Dim AssemblyName As New System.Reflection.AssemblyName()

        AssemblyName.Name = "tempAssembly"

        Dim NewAssembly As AssemblyBuilder = Thread.GetDomain().DefineDynamicAssembly(AssemblyName, AssemblyBuilderAccess.Run)

        ' Create a new module in the assembly.
        Dim NewModule As ModuleBuilder = NewAssembly.DefineDynamicModule("tempModule")

        ' Define the class.
        Dim tBuilder As TypeBuilder = NewModule.DefineType("tempType", Reflection.TypeAttributes.Public)

        ' Define a public property.

        For Each kvp As KeyValuePair(Of String, Type) In fields
            ' No parameter types are given, so the property is not indexed.
            Dim pBuilder As PropertyBuilder = tBuilder.DefineProperty(kvp.Key, Reflection.PropertyAttributes.None, kvp.Value, Nothing)

            ' Define the backing field.
            Dim FieldBuilder As FieldBuilder = tBuilder.DefineField(String.Format("m_{0}", kvp.Key), kvp.Value, Reflection.FieldAttributes.Public)

            ' Define the Get accessor method for the property.
            Dim GetPropMthdBldr As MethodBuilder = _
                tBuilder.DefineMethod(String.Format("get_{0}", kvp.Key), _
                  MethodAttributes.SpecialName Or _
                  MethodAttributes.Family Or _
                  MethodAttributes.HideBySig Or _
                  MethodAttributes.FamANDAssem, _
                  kvp.Value, _
                  Type.EmptyTypes)
            ' Family (4) Or FamANDAssem (2) equals 6, the value of MethodAttributes.Public, so the
            ' accessors are public and GetProperty(name) finds them.
            Dim GetIL As ILGenerator = GetPropMthdBldr.GetILGenerator()
            ' Loads this, reads the backing field, and returns it.
            GetIL.Emit(OpCodes.Ldarg_0)
            GetIL.Emit(OpCodes.Ldfld, FieldBuilder)
            GetIL.Emit(OpCodes.Ret)

            Dim SetPropMthdBldr As MethodBuilder = _
                tBuilder.DefineMethod(String.Format("set_{0}", kvp.Key), _
                  MethodAttributes.SpecialName Or _
                  MethodAttributes.Family Or _
                  MethodAttributes.HideBySig Or _
                  MethodAttributes.FamANDAssem, _
                  Nothing, _
                  New Type() {kvp.Value})
            Dim SetIL As ILGenerator = SetPropMthdBldr.GetILGenerator()
            ' Loads this and the incoming value, then stores the value in the backing field.
            SetIL.Emit(OpCodes.Ldarg_0)
            SetIL.Emit(OpCodes.Ldarg_1)
            SetIL.Emit(OpCodes.Stfld, FieldBuilder)
            SetIL.Emit(OpCodes.Ret)

            ' Map the Get and Set methods defined above to the PropertyBuilder.
            pBuilder.SetGetMethod(GetPropMthdBldr)
            pBuilder.SetSetMethod(SetPropMthdBldr)
        Next


        ' The type becomes usable only after CreateType; the builders can no longer be changed
        ' afterwards.
        Return tBuilder.CreateType
    End Function

    ''' <summary>
    ''' The key string has one "(name:TypeName)" per column in order. Example: Id Int32 and Name
    ''' String give "(Id:Int32)(Name:String)" before hashing. The same columns in a different order
    ''' produce a separate type.
    ''' </summary>
    Private Shared Function GetOrCreateType(ByVal fields As Dictionary(Of String, Type)) As Type
        Dim key As String = String.Empty
        For Each kvp As KeyValuePair(Of String, Type) In fields
            key &= String.Format("({0}:{1})", kvp.Key, kvp.Value.Name)
        Next
        key = key.CalculateMD5

        ' The check and the add happen under one lock, so two threads cannot both emit a type for
        ' the same key.
        SyncLock cacheLock
            If AssemblyCache.ContainsKey(key) = False Then
                AssemblyCache.Add(key, CreateType(fields))
            End If

            Return AssemblyCache(key)
        End SyncLock
    End Function


    ''' <summary>
    ''' Friend so that the nested enumerator can read the rows directly.
    ''' </summary>
    Friend dt As DataTable
    Private mFields As List(Of String)
    ''' <summary>
    ''' The type of every object this manager hands out and the only type Add accepts.
    ''' </summary>
    Public mType As Type

    ''' <summary>
    ''' Collects each object passed to Add and is cleared in Dispose.
    ''' </summary>
    Private newObejcts As New List(Of Object)
    ''' <summary>
    ''' Maps an alias to its source expression for the SQL built by Save and Delete.
    ''' </summary>
    Private fieldAliases As New Dictionary(Of String, String)

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If mFields IsNot Nothing Then mFields.Clear()
                mFields = Nothing

                ' Afterwards dt is Nothing, so Count reports 0.
                If dt IsNot Nothing Then dt.Dispose()
                dt = Nothing

                If newObejcts IsNot Nothing Then newObejcts.Clear()
                newObejcts = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    ''' <summary>
    ''' Builds a fresh mType instance per row, just as the indexer getter does. It reads master.dt
    ''' live on each step, so rows added during enumeration are reached and removed rows shift the
    ''' positions.
    ''' </summary>
    Public Class DynamicClassEnumerator
        Implements System.Collections.Generic.IEnumerator(Of Object)

        Private cur As Object
        Private index As Integer = -1
        Private master As DynamicClassManager


        Public ReadOnly Property Current As Object Implements IEnumerator(Of Object).Current, System.Collections.IEnumerator.Current
            Get
                Return cur
            End Get
        End Property

        Public Sub New(ByVal m As DynamicClassManager)
            master = m
            Reset()
        End Sub

        Public Function MoveNext() As Boolean Implements IEnumerator(Of Object).MoveNext
            ' The next position is checked against the current row count at every step.
            If master Is Nothing OrElse index + 1 >= master.dt.Rows.Count Then Return False
            index += 1
            Dim ret As Object = Activator.CreateInstance(master.mType)
            Dim dr As DataRow = master.dt.Rows(index)
            For Each column As DataColumn In master.dt.Columns
                ' A cell for which nz gives Nothing is not assigned, so that property keeps its
                ' type's default.
                If nz(dr(column.ColumnName), Nothing) IsNot Nothing Then master.mType.GetProperty(column.ColumnName).SetValue(ret, dr(column.ColumnName), Nothing)
            Next
            cur = ret
            Return True
        End Function

        Public Sub Reset() Implements IEnumerator(Of Object).Reset
            index = -1
            ' cur is cleared only when the table has rows; on an empty table it keeps its value,
            ' which is Nothing for a new enumerator.
            If master IsNot Nothing AndAlso master.dt.Rows.Count <> index + 1 Then
                cur = Nothing
            End If
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Class
