' Stand-in for the host's ArcObjects libraries ESRI.ArcGIS.Geodatabase and
' ESRI.ArcGIS.DataSourcesGDB (not to be had here): only the types and members that LorvoNia, its
' example and its tests call. Tables and feature classes live in memory.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriFieldType
        esriFieldTypeString = 4
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 1
    End Enum

    Public Enum esriDatasetType
        esriDTAny = 1
        esriDTFeatureClass = 5
        esriDTTable = 10
    End Enum

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
    End Interface

    Public Interface IFieldEdit
        Property Name() As String
        Property Type() As esriFieldType
        Property Length() As Integer
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Property FieldCount() As Integer
        Property Field(ByVal Index As Integer) As IField
        Sub AddField(ByVal Field As IField)
    End Interface

    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
    End Interface

    Public Interface IRowBuffer
        Property Value(ByVal Index As Integer) As Object
        ReadOnly Property Fields() As IFields
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
        ReadOnly Property OID() As Integer
        ReadOnly Property Table() As ITable
        Sub Store()
    End Interface

    Public Interface IFeature
        Inherits IRow
        Property Shape() As IGeometry
        ReadOnly Property ShapeCopy() As IGeometry
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
        Function InsertRow(ByVal buffer As IRowBuffer) As Object
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface ITable
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal Name As String) As Integer
        Function CreateRowBuffer() As IRowBuffer
        Function CreateRow() As IRow
        Function Insert(ByVal useBuffering As Boolean) As ICursor
        Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function GetRow(ByVal OID As Integer) As IRow
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property Fields() As IFields
        ReadOnly Property ShapeFieldName() As String
        Function FindField(ByVal Name As String) As Integer
        Function CreateFeature() As IFeature
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface ISelectionSet
        Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    Public Interface ITableSortCallBack
        Function Compare(ByVal value1 As Object, ByVal value2 As Object, ByVal FieldIndex As Integer, ByVal fieldSortIndex As Integer) As Integer
    End Interface

    Public Interface ITableSort
        Property Table() As ITable
        ''' <summary>Comma-separated field names, the first sorts first.</summary>
        Property Fields() As String
        Property Ascending(ByVal Field As String) As Boolean
        Property CaseSensitive(ByVal Field As String) As Boolean
        Property Compare() As ITableSortCallBack
        Property QueryFilter() As IQueryFilter
        Sub Sort(ByVal TrackCancel As Object)
        ReadOnly Property Rows() As ICursor
    End Interface

    ''' <summary>A join of two tables: what the display table of a joined layer is.</summary>
    Public Interface IRelQueryTable
    End Interface

    Public Interface IDataset
        ReadOnly Property Name() As String
        Sub Delete()
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
        Sub Reset()
    End Interface

    Public Interface IWorkspace
        ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset
    End Interface

    Public Interface IFeatureWorkspace
        Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As IUID, ByVal EXTCLSID As IUID, ByVal ConfigKeyword As String) As ITable
    End Interface

    Public Class Field
        Implements IField, IFieldEdit

        Public Property Name() As String = "" Implements IField.Name, IFieldEdit.Name
        Public Property Type() As esriFieldType Implements IField.Type, IFieldEdit.Type
        Public Property Length() As Integer Implements IField.Length, IFieldEdit.Length
    End Class

    Public Class Fields
        Implements IFields, IFieldsEdit

        Private ReadOnly m_colFields As New List(Of IField)

        ''' <summary>Setting it sizes the list (new places are empty until Field(i) is set).</summary>
        Public Property FieldCount() As Integer Implements IFields.FieldCount, IFieldsEdit.FieldCount
            Get
                Return m_colFields.Count
            End Get
            Set(ByVal value As Integer)
                If value < m_colFields.Count Then m_colFields.RemoveRange(value, m_colFields.Count - value)
                Do While m_colFields.Count < value
                    m_colFields.Add(Nothing)
                Loop
            End Set
        End Property

        Public Property Field(ByVal Index As Integer) As IField Implements IFields.Field, IFieldsEdit.Field
            Get
                Return m_colFields(Index)
            End Get
            Set(ByVal value As IField)
                m_colFields(Index) = value
            End Set
        End Property

        ''' <summary>The index of the named field (case-insensitive), or -1.</summary>
        Public Function FindField(ByVal Name As String) As Integer Implements IFields.FindField
            Return m_colFields.FindIndex(Function(f) f IsNot Nothing AndAlso String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddField(ByVal Field As IField) Implements IFieldsEdit.AddField
            m_colFields.Add(Field)
        End Sub

        Friend Function IndexOfType(ByVal eType As esriFieldType) As Integer
            Return m_colFields.FindIndex(Function(f) f IsNot Nothing AndAlso f.Type = eType)
        End Function
    End Class

    Public Class QueryFilter
        Implements IQueryFilter

        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Class SpatialFilter
        Implements ISpatialFilter

        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause
        Public Property Geometry() As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField() As String = "" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel() As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
    End Class

    ''' <summary>A where clause bound to a table's fields: empty, or comparisons `field op value`
    ''' (=, &lt;&gt;, &lt;, &gt;, &lt;=, &gt;=, LIKE with %) joined by AND.</summary>
    Friend Class WhereClause

        ''' <summary>
        ''' Only comparisons of one field with a quoted string or a number, joined by AND, are
        ''' understood here. OR, NOT, parentheses, IN, BETWEEN or IS NULL leave text unmatched, so
        ''' the constructor throws ArgumentException. A geodatabase where clause accepts these SQL
        ''' forms.
        ''' </summary>
        Private Shared ReadOnly s_rxTerm As New Regex("\G\s*(?:""(?<f>[^""]+)""|\[(?<f>[^\]]+)\]|(?<f>\w+))\s*(?<op><>|<=|>=|=|<|>|LIKE\b)\s*" &
            "(?:'(?<s>(?:[^']|'')*)'|(?<n>[-+]?(?:\d+\.?\d*|\.\d+)(?:E[-+]?\d+)?))\s*(?:AND\b|$)", RegexOptions.IgnoreCase)
        Private ReadOnly m_colTerms As New List(Of (Field As Integer, Op As String, Value As Object))

        Public Sub New(ByVal sClause As String, ByVal pFields As IFields)
            If String.IsNullOrWhiteSpace(sClause) Then Return
            Dim lEnd As Integer = 0
            For Each m As Match In s_rxTerm.Matches(sClause)
                Dim lField As Integer = pFields.FindField(m.Groups("f").Value)
                If lField < 0 Then Throw New ArgumentException("Unknown field in where clause: " & m.Groups("f").Value)
                Dim vValue As Object = If(m.Groups("n").Success, CObj(Double.Parse(m.Groups("n").Value, CultureInfo.InvariantCulture)), m.Groups("s").Value.Replace("''", "'"))
                m_colTerms.Add((lField, m.Groups("op").Value.ToUpperInvariant(), vValue))
                lEnd = m.Index + m.Length
            Next
            If lEnd < sClause.Length Then Throw New ArgumentException("Invalid where clause: " & sClause)
        End Sub

        Public Function Matches(ByVal vValues() As Object) As Boolean
            Return m_colTerms.All(Function(t) Test(vValues(t.Field), t.Op, t.Value))
        End Function

        ''' <summary>Numeric when both sides are numeric, else text; a null value matches nothing.</summary>
        Private Shared Function Test(ByVal vField As Object, ByVal sOp As String, ByVal vValue As Object) As Boolean
            If vField Is Nothing OrElse IsDBNull(vField) Then Return False
            Dim sField As String = Convert.ToString(vField, CultureInfo.InvariantCulture)
            Dim sValue As String = Convert.ToString(vValue, CultureInfo.InvariantCulture)
            ' Only % is a wildcard here, and an underscore matches only itself. In a geodatabase
            ' where clause, _ stands for any single character.
            If sOp = "LIKE" Then Return Regex.IsMatch(sField, "^" & Regex.Escape(sValue).Replace("%", ".*") & "$", RegexOptions.Singleline)
            Dim d As Double, lCmp As Integer
            If TypeOf vValue Is Double AndAlso Double.TryParse(sField, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                lCmp = d.CompareTo(CDbl(vValue))
            Else
                lCmp = String.CompareOrdinal(sField, sValue)
            End If
            Select Case sOp
                Case "=" : Return lCmp = 0
                Case "<>" : Return lCmp <> 0
                Case "<" : Return lCmp < 0
                Case ">" : Return lCmp > 0
                Case "<=" : Return lCmp <= 0
                Case Else : Return lCmp >= 0
            End Select
        End Function

    End Class

    Public Class Row
        Implements IRow

        Friend ReadOnly m_pTable As Table
        Friend ReadOnly m_vValues() As Object

        Friend Sub New(ByVal pTable As Table, ByVal vValues() As Object)
            m_pTable = pTable
            m_vValues = vValues
        End Sub

        Public Property Value(ByVal Index As Integer) As Object Implements IRowBuffer.Value
            Get
                Return m_vValues(Index)
            End Get
            Set(ByVal value As Object)
                m_vValues(Index) = value
            End Set
        End Property

        Public ReadOnly Property Fields() As IFields Implements IRowBuffer.Fields
            Get
                Return m_pTable.Fields
            End Get
        End Property

        ''' <summary>-1 until the row is stored.</summary>
        Public ReadOnly Property OID() As Integer Implements IRow.OID
            Get
                Return If(IsDBNull(m_vValues(m_pTable.OIDField)), -1, CInt(m_vValues(m_pTable.OIDField)))
            End Get
        End Property

        Public ReadOnly Property Table() As ITable Implements IRow.Table
            Get
                Return m_pTable
            End Get
        End Property

        ''' <summary>Adds a new row to its table (giving it the next OID) or updates the stored one.</summary>
        Public Sub Store() Implements IRow.Store
            If OID < 0 Then
                m_vValues(m_pTable.OIDField) = m_pTable.NewOID()
                m_pTable.Append(m_vValues)
            Else
                m_pTable.Update(m_vValues)
            End If
        End Sub
    End Class

    Public Class Feature
        Inherits Row
        Implements IFeature

        Friend Sub New(ByVal pTable As Table, ByVal vValues() As Object)
            MyBase.New(pTable, vValues)
        End Sub

        Public Property Shape() As IGeometry Implements IFeature.Shape
            Get
                Return TryCast(m_vValues(m_pTable.ShapeField), IGeometry)
            End Get
            Set(ByVal value As IGeometry)
                m_vValues(m_pTable.ShapeField) = value
            End Set
        End Property

        Public ReadOnly Property ShapeCopy() As IGeometry Implements IFeature.ShapeCopy
            Get
                Return If(Shape Is Nothing, Nothing, CType(CType(Shape, IClone).Clone(), IGeometry))
            End Get
        End Property
    End Class

    ''' <summary>A search cursor over a fixed list of rows, or an insert cursor of a table that
    ''' stores its rows at Flush (at once when not buffering).</summary>
    Friend Class Cursor
        Implements ICursor, IFeatureCursor

        Private ReadOnly m_pRows As IEnumerator(Of IRow)
        Private ReadOnly m_pTable As Table
        Private ReadOnly m_bBuffering As Boolean
        Private ReadOnly m_colQueue As New List(Of Object())

        Public Sub New(ByVal colRows As IEnumerable(Of IRow))
            m_pRows = colRows.ToList().GetEnumerator()
        End Sub

        Public Sub New(ByVal pTable As Table, ByVal bBuffering As Boolean)
            m_pTable = pTable
            m_bBuffering = bBuffering
        End Sub

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If m_pRows Is Nothing Then Throw New InvalidOperationException("An insert cursor has no rows to read.")
            Return If(m_pRows.MoveNext(), m_pRows.Current, Nothing)
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return CType(NextRow(), IFeature)
        End Function

        ''' <summary>Queues a copy of the buffer as a new row; gives its OID.</summary>
        Public Function InsertRow(ByVal buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            If m_pTable Is Nothing Then Throw New InvalidOperationException("A search cursor cannot insert rows.")
            Dim vValues() As Object = Enumerable.Range(0, m_pTable.Fields.FieldCount).Select(Function(i) buffer.Value(i)).ToArray()
            vValues(m_pTable.OIDField) = m_pTable.NewOID()
            m_colQueue.Add(vValues)
            ' With buffering on, queued rows reach the table only when Flush is called. An
            ' ArcObjects insert cursor also writes its buffered rows out when it is released.
            If Not m_bBuffering Then Flush()
            Return vValues(m_pTable.OIDField)
        End Function

        Public Sub Flush() Implements ICursor.Flush
            If m_pTable Is Nothing Then Return
            m_colQueue.ForEach(AddressOf m_pTable.Append)
            m_colQueue.Clear()
        End Sub
    End Class

    ''' <summary>A table in memory: rows in insertion order, OIDs from 1. An OID field "OBJECTID"
    ''' comes first when the fields given have none.</summary>
    Public Class Table
        Implements ITable, IDataset

        Private ReadOnly m_sName As String
        Private ReadOnly m_pFields As New Fields
        Private ReadOnly m_colRows As New List(Of Object())
        Private m_lLastOID As Integer
        Friend ReadOnly OIDField As Integer
        Friend ReadOnly ShapeField As Integer
        Friend Workspace As Workspace

        Public Sub New(ByVal name As String, ByVal fields As IFields)
            m_sName = name
            Dim colGiven As List(Of IField) = If(fields Is Nothing, New List(Of IField), Enumerable.Range(0, fields.FieldCount).Select(Function(i) fields.Field(i)).ToList())
            If Not colGiven.Any(Function(f) f.Type = esriFieldType.esriFieldTypeOID) Then
                m_pFields.AddField(New Field With {.Name = "OBJECTID", .Type = esriFieldType.esriFieldTypeOID})
            End If
            colGiven.ForEach(AddressOf m_pFields.AddField)
            OIDField = m_pFields.IndexOfType(esriFieldType.esriFieldTypeOID)
            ShapeField = m_pFields.IndexOfType(esriFieldType.esriFieldTypeGeometry)
        End Sub

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return m_sName
            End Get
        End Property

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields
            Get
                Return m_pFields
            End Get
        End Property

        Public Function FindField(ByVal Name As String) As Integer Implements ITable.FindField
            Return m_pFields.FindField(Name)
        End Function

        ''' <summary>A new row (a feature in a feature class) with null values, stored at Store.</summary>
        Public Function CreateRow() As IRow Implements ITable.CreateRow
            ' Here the new row has no OID (its OID gives -1) and is not in the table until Store
            ' assigns the next OID and appends it. ArcObjects CreateRow gives the row its OID as
            ' soon as it is created.
            Return NewRow(Enumerable.Repeat(CObj(DBNull.Value), m_pFields.FieldCount).ToArray())
        End Function

        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            Return CreateRow()
        End Function

        Public Function Insert(ByVal useBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New Cursor(Me, useBuffering)
        End Function

        ''' <summary>
        ''' Recycling is ignored here, so each NextRow gives a fresh copy. A recycling ArcObjects
        ''' cursor hands back one row object that is refilled on each call.
        ''' </summary>
        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return New Cursor([Select](QueryFilter))
        End Function

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim vValues() As Object = m_colRows.Find(Function(v) CInt(v(OIDField)) = OID)
            If vValues Is Nothing Then Throw New ArgumentException("No row with OID " & OID & " in " & m_sName)
            Return NewRow(Copy(vValues))
        End Function

        ''' <summary>Removes the table from its workspace and drops its rows.</summary>
        Public Sub Delete() Implements IDataset.Delete
            If Workspace IsNot Nothing Then Workspace.Remove(Me)
            m_colRows.Clear()
        End Sub

        ''' <summary>Copies of the stored rows that meet the where clause and any spatial filter.</summary>
        Friend Function [Select](ByVal pFilter As IQueryFilter) As IEnumerable(Of Row)
            Dim pWhere As New WhereClause(If(pFilter Is Nothing, "", pFilter.WhereClause), m_pFields)
            Dim pSpatial As ISpatialFilter = TryCast(pFilter, ISpatialFilter)
            If pSpatial IsNot Nothing AndAlso pSpatial.Geometry Is Nothing Then pSpatial = Nothing
            Dim lShape As Integer = If(pSpatial Is Nothing OrElse String.IsNullOrEmpty(pSpatial.GeometryField), ShapeField, FindField(pSpatial.GeometryField))
            ' SpatialRel is never read. Every spatial filter here tests intersection, whatever
            ' relation it names, while ArcObjects applies the relation set on the filter.
            Return m_colRows.Where(Function(v) pWhere.Matches(v) AndAlso (pSpatial Is Nothing OrElse Intersects(pSpatial.Geometry, TryCast(v(lShape), IGeometry)))) _
                .Select(Function(v) NewRow(Copy(v)))
        End Function

        ''' <summary>Whether the filter geometry g intersects the shape f (the one relation the
        ''' project asks for).</summary>
        Private Shared Function Intersects(ByVal g As IGeometry, ByVal f As IGeometry) As Boolean
            If f Is Nothing OrElse f.IsEmpty Then Return False
            Return Not CType(g, IRelationalOperator).Disjoint(f)
        End Function

        ''' <summary>Values as stored or read: geometries cloned, so rows never share them.</summary>
        Private Shared Function Copy(ByVal vValues() As Object) As Object()
            Return Array.ConvertAll(vValues, Function(v) If(TypeOf v Is IClone, CType(v, IClone).Clone(), v))
        End Function

        Protected Overridable Function NewRow(ByVal vValues() As Object) As Row
            Return New Row(Me, vValues)
        End Function

        Friend Function NewOID() As Integer
            m_lLastOID += 1
            Return m_lLastOID
        End Function

        Friend Sub Append(ByVal vValues() As Object)
            m_colRows.Add(Copy(vValues))
        End Sub

        Friend Sub Update(ByVal vValues() As Object)
            Dim i As Integer = m_colRows.FindIndex(Function(v) CInt(v(OIDField)) = CInt(vValues(OIDField)))
            If i < 0 Then Throw New InvalidOperationException("The row is no longer in " & m_sName)
            m_colRows(i) = Copy(vValues)
        End Sub
    End Class

    ''' <summary>A feature class in memory: a table with a geometry field ("Shape" added last when
    ''' the fields given have none).</summary>
    Public Class FeatureClass
        Inherits Table
        Implements IFeatureClass

        Public Sub New(ByVal name As String, ByVal fields As IFields)
            MyBase.New(name, WithShape(fields))
        End Sub

        Private Shared Function WithShape(ByVal pGiven As IFields) As IFields
            Dim pFields As New Fields
            For i As Integer = 0 To If(pGiven Is Nothing, 0, pGiven.FieldCount) - 1
                pFields.AddField(pGiven.Field(i))
            Next
            If pFields.IndexOfType(esriFieldType.esriFieldTypeGeometry) < 0 Then
                pFields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry})
            End If
            Return pFields
        End Function

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Return Fields.Field(ShapeField).Name
            End Get
        End Property

        Private ReadOnly Property IFeatureClass_Fields() As IFields Implements IFeatureClass.Fields
            Get
                Return Fields
            End Get
        End Property

        Private Function IFeatureClass_FindField(ByVal Name As String) As Integer Implements IFeatureClass.FindField
            Return FindField(Name)
        End Function

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return CType(CreateRow(), IFeature)
        End Function

        Private Function IFeatureClass_Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New Cursor([Select](filter))
        End Function

        Protected Overrides Function NewRow(ByVal vValues() As Object) As Row
            Return New Feature(Me, vValues)
        End Function
    End Class

    ''' <summary>Some features of a feature class, by OID.</summary>
    Public Class SelectionSet
        Implements ISelectionSet

        Private ReadOnly m_pFeatureClass As FeatureClass
        Private ReadOnly m_colOIDs As HashSet(Of Integer)

        Public Sub New(ByVal featureClass As IFeatureClass, ByVal oids As IEnumerable(Of Integer))
            m_pFeatureClass = CType(featureClass, FeatureClass)
            m_colOIDs = New HashSet(Of Integer)(oids)
        End Sub

        ''' <summary>Gives a (feature) cursor over the selected features that meet the filter.</summary>
        Public Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Cursor = New Cursor(m_pFeatureClass.Select(QueryFilter).Where(Function(r) m_colOIDs.Contains(r.OID)))
        End Sub
    End Class

    ''' <summary>Sorts a table's rows (stable) on comma-separated fields, each ascending and
    ''' case-insensitive unless set otherwise, through the callback when there is one.</summary>
    Public Class TableSort
        Implements ITableSort

        Private ReadOnly m_colAscending As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_colCaseSensitive As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private m_colSorted As List(Of IRow)

        Public Property Table() As ITable Implements ITableSort.Table
        Public Property Fields() As String = "" Implements ITableSort.Fields
        Public Property Compare() As ITableSortCallBack Implements ITableSort.Compare
        Public Property QueryFilter() As IQueryFilter Implements ITableSort.QueryFilter

        Public Property Ascending(ByVal Field As String) As Boolean Implements ITableSort.Ascending
            Get
                Return Not m_colAscending.ContainsKey(Field) OrElse m_colAscending(Field)
            End Get
            Set(ByVal value As Boolean)
                m_colAscending(Field) = value
            End Set
        End Property

        Public Property CaseSensitive(ByVal Field As String) As Boolean Implements ITableSort.CaseSensitive
            Get
                Return m_colCaseSensitive.ContainsKey(Field) AndAlso m_colCaseSensitive(Field)
            End Get
            Set(ByVal value As Boolean)
                m_colCaseSensitive(Field) = value
            End Set
        End Property

        Public Sub Sort(ByVal TrackCancel As Object) Implements ITableSort.Sort
            Dim sFields() As String = Fields.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToArray()
            Dim lIndexes() As Integer = sFields.Select(Function(s) Table.FindField(s)).ToArray()
            Dim sMissing As String = sFields.Where(Function(s, i) lIndexes(i) < 0).FirstOrDefault()
            If sMissing IsNot Nothing Then Throw New ArgumentException("Unknown sort field: " & sMissing)
            Dim colRows As New List(Of IRow)
            Dim pCursor As ICursor = Table.Search(QueryFilter, False)
            Dim pRow As IRow = pCursor.NextRow()
            Do Until pRow Is Nothing
                colRows.Add(pRow)
                pRow = pCursor.NextRow()
            Loop
            m_colSorted = colRows.OrderBy(Function(r) r, Comparer(Of IRow).Create(
                Function(r1, r2)
                    For i As Integer = 0 To sFields.Length - 1
                        Dim v1 As Object = r1.Value(lIndexes(i)), v2 As Object = r2.Value(lIndexes(i))
                        Dim lCmp As Integer = If(Compare IsNot Nothing, Compare.Compare(v1, v2, lIndexes(i), i), CompareValues(v1, v2, CaseSensitive(sFields(i))))
                        If lCmp <> 0 Then Return If(Ascending(sFields(i)), lCmp, -lCmp)
                    Next
                    Return 0
                End Function)).ToList()
        End Sub

        ''' <summary>The rows of the last Sort, in order.</summary>
        Public ReadOnly Property Rows() As ICursor Implements ITableSort.Rows
            Get
                If m_colSorted Is Nothing Then Throw New InvalidOperationException("Sort has not been called.")
                Return New Cursor(m_colSorted)
            End Get
        End Property

        ''' <summary>Nulls first, text as text, other values by their own order.</summary>
        Private Shared Function CompareValues(ByVal v1 As Object, ByVal v2 As Object, ByVal bCaseSensitive As Boolean) As Integer
            If IsDBNull(v1) Then v1 = Nothing
            If IsDBNull(v2) Then v2 = Nothing
            If TypeOf v1 Is String OrElse TypeOf v2 Is String Then Return String.Compare(CStr(v1), CStr(v2), Not bCaseSensitive)
            Return System.Collections.Comparer.Default.Compare(v1, v2)
        End Function
    End Class

    Public Class EnumDataset
        Implements IEnumDataset

        Private ReadOnly m_colDatasets As List(Of IDataset)
        Private m_lNext As Integer

        Friend Sub New(ByVal colDatasets As IEnumerable(Of IDataset))
            m_colDatasets = colDatasets.ToList()
        End Sub

        Public Function [Next]() As IDataset Implements IEnumDataset.Next
            If m_lNext >= m_colDatasets.Count Then Return Nothing
            m_lNext += 1
            Return m_colDatasets(m_lNext - 1)
        End Function

        Public Sub Reset() Implements IEnumDataset.Reset
            m_lNext = 0
        End Sub
    End Class

    ''' <summary>A workspace in memory holding tables.</summary>
    Public Class Workspace
        Implements IWorkspace, IFeatureWorkspace

        Private ReadOnly m_colTables As New List(Of Table)

        Public ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Get
                Return New EnumDataset(m_colTables.Where(Function(t) DatasetType = esriDatasetType.esriDTAny OrElse
                    (TypeOf t Is FeatureClass) = (DatasetType = esriDatasetType.esriDTFeatureClass)))
            End Get
        End Property

        ''' <summary>An empty table with the fields given; an error when the name is taken.</summary>
        Public Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As IUID, ByVal EXTCLSID As IUID, ByVal ConfigKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            ' CLSID, EXTCLSID and ConfigKeyword are ignored here. ArcObjects uses them for the
            ' table's class behavior, its class extension and its storage settings.
            If m_colTables.Any(Function(t) String.Equals(t.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("A table named " & Name & " already exists.")
            Dim pTable As New Table(Name, Fields) With {.Workspace = Me}
            m_colTables.Add(pTable)
            Return pTable
        End Function

        Friend Sub Remove(ByVal pTable As Table)
            m_colTables.Remove(pTable)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Interface IScratchWorkspaceFactory2
        ReadOnly Property DefaultScratchWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
    End Interface

    ''' <summary>Gives one in-memory workspace shared by the whole process.</summary>
    Public Class ScratchWorkspaceFactory
        Implements IScratchWorkspaceFactory2

        ''' <summary>
        ''' This is one in-memory workspace for the whole process, so tables created in it stay
        ''' until deleted. The ArcObjects default scratch workspace is a geodatabase on disk.
        ''' </summary>
        Private Shared ReadOnly s_pDefault As New ESRI.ArcGIS.Geodatabase.Workspace

        Public ReadOnly Property DefaultScratchWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace Implements IScratchWorkspaceFactory2.DefaultScratchWorkspace
            Get
                Return s_pDefault
            End Get
        End Property
    End Class

End Namespace
