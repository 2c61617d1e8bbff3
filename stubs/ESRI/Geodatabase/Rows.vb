' Stand-in for the host's rows, feature buffers, cursors, selection sets and table sort (ESRI.ArcGIS.Geodatabase IFeature, IFeatureBuffer, IFeatureCursor, ICursor, ISelectionSet, TableSort).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A feature (a copy of a stored row) or a feature buffer (id -1) of a shapefile feature class.</summary>
    Friend Class ShapefileRow
        Implements IFeature, IFeatureBuffer
        Private ReadOnly _fc As ShapefileFeatureClass
        Private _oid As Integer
        Private _values As Object()
        Private _nts As Nts.Geometry
        Private _shape As IGeometry
        Private ReadOnly _cursor As ShapefileCursor

        Friend Sub New(fc As ShapefileFeatureClass, oid As Integer, values As Object(), geometry As Nts.Geometry, cursor As ShapefileCursor)
            _fc = fc : _oid = oid : _values = values : _nts = geometry : _cursor = cursor
        End Sub

        ''' <summary>The shape to store: the one read unless it was asked for or set.</summary>
        Friend Function GeometryForStore() As Nts.Geometry
            If _shape Is Nothing Then Return _nts
            Return If(_shape.IsEmpty, Nothing, NtsBridge.ToNts(_shape))
        End Function

        Public Property Value(index As Integer) As Object Implements IRowBuffer.Value
            Get
                If index = 0 Then Return If(_oid < 0, CObj(DBNull.Value), _oid)
                If index = ShapefileFeatureClass.ShapeIndex Then Return Shape
                ' An index past the stored values gives DBNull here, where ArcObjects raises an
                ' error for a bad field index. A set on index 0 is dropped without an error.
                Return If(index < _values.Length, _values(index), DBNull.Value)
            End Get
            Set(v As Object)
                If index = ShapefileFeatureClass.ShapeIndex Then Shape = CType(v, IGeometry) : Return
                If index = 0 Then Return
                If index >= _values.Length Then ReDim Preserve _values(index)
                _values(index) = ShapefileFeatureClass.Coerce(_fc.Fields.Field(index).Type, v)
            End Set
        End Property
        Public ReadOnly Property Fields As IFields Implements IRowBuffer.Fields
            Get
                Return _fc.Fields
            End Get
        End Property
        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return _oid
            End Get
        End Property
        ''' <summary>Writes the row back; to disk at once unless a cursor it came from is still running.</summary>
        Public Sub Store() Implements IRow.Store
            _oid = _fc.StoreRow(Me, _oid, _cursor IsNot Nothing AndAlso Not _cursor.Finished)
        End Sub
        Public Sub Delete() Implements IRow.Delete
            _fc.DeleteRow(_oid, _cursor IsNot Nothing AndAlso Not _cursor.Finished)
        End Sub

        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                If _shape Is Nothing AndAlso _nts IsNot Nothing Then _shape = StoredShape()
                Return _shape
            End Get
            Set(value As IGeometry)
                _shape = value : _nts = Nothing
            End Set
        End Property
        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                If _shape Is Nothing Then Return If(_nts Is Nothing, Nothing, StoredShape())
                Return CType(CType(_shape, IClone).Clone(), IGeometry)
            End Get
        End Property
        ''' <summary>The stored shape, in the class's spatial reference as the host hands it out.</summary>
        Private Function StoredShape() As IGeometry
            Dim g = NtsBridge.FromNts(_nts, _fc.HasZ, _fc.HasM, _fc.ShapeType)
            g.SpatialReference = _fc.SpatialReference
            Return g
        End Function
        Public ReadOnly Property Extent As IEnvelope Implements IFeature.Extent
            Get
                Return Shape?.Envelope
            End Get
        End Property
    End Class

    ''' <summary>A search, update or insert cursor over a list of row ids; saves the class when it runs out.</summary>
    Friend Class ShapefileCursor
        Implements IFeatureCursor, ICursor
        Private ReadOnly _fc As ShapefileFeatureClass
        Private ReadOnly _ids As List(Of Integer)
        Private _pos As Integer
        Private _current As ShapefileRow
        Friend Finished As Boolean

        Friend Sub New(fc As ShapefileFeatureClass, ids As List(Of Integer))
            _fc = fc : _ids = ids
        End Sub

        Public ReadOnly Property Fields As IFields Implements IFeatureCursor.Fields
            Get
                Return _fc.Fields
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IFeatureCursor.FindField
            Return _fc.FindField(name)
        End Function
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Do While _pos < _ids.Count
                Dim oid = _ids(_pos)
                _pos += 1
                If _fc.Records.ContainsKey(oid) Then
                    _current = _fc.MakeRow(oid, Me)
                    Return _current
                End If
            Loop
            _current = Nothing
            If Not Finished Then
                Finished = True
                ' In this stub, edits made through the cursor reach the disk only when the cursor
                ' runs out or Flush is called. ArcObjects has no such save at the end of a search.
                If _fc.Dirty Then _fc.Save()
            End If
            Return Nothing
        End Function
        Public Function InsertFeature(buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return _fc.StoreRow(buffer, -1, True)
        End Function
        Public Sub UpdateFeature(feature As IFeature) Implements IFeatureCursor.UpdateFeature
            _fc.StoreRow(feature, feature.OID, True)
        End Sub
        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            If _current IsNot Nothing Then _fc.DeleteRow(_current.OID, True)
        End Sub
        Public Sub Flush() Implements IFeatureCursor.Flush
            If _fc.Dirty Then _fc.Save()
        End Sub
    End Class

    ''' <summary>A set of row ids of one feature class.</summary>
    Friend Class ShapefileSelectionSet
        Implements ISelectionSet
        Private ReadOnly _fc As ShapefileFeatureClass
        Private ReadOnly _ids As SortedSet(Of Integer)

        Friend Sub New(fc As ShapefileFeatureClass, ids As IEnumerable(Of Integer))
            _fc = fc : _ids = New SortedSet(Of Integer)(ids)
        End Sub
        Friend ReadOnly Property FeatureClass As ShapefileFeatureClass
            Get
                Return _fc
            End Get
        End Property
        ''' <summary>The ids in the set that still name a row and that a filter keeps.</summary>
        Friend Function Ids(filter As IQueryFilter) As List(Of Integer)
            Dim kept = If(filter Is Nothing, Nothing, New HashSet(Of Integer)(_fc.Query(filter)))
            Return _ids.Where(Function(i) _fc.Records.ContainsKey(i) AndAlso (kept Is Nothing OrElse kept.Contains(i))).ToList()
        End Function
        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return Ids(Nothing).Count
            End Get
        End Property
        Public Sub Search(queryFilter As IQueryFilter, recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet.Search
            ' The recycling argument is ignored, so each fetch gives its own row object, unlike a
            ' recycling ArcObjects cursor, which reuses one row object.
            cursor = _fc.NewCursor(Ids(queryFilter))
        End Sub
        Public Sub Add(OID As Integer) Implements ISelectionSet.Add
            _ids.Add(OID)
        End Sub
    End Class

    ''' <summary>Sorts the rows of a table (or of a selection set of it) by one or more fields.</summary>
    Public Class TableSort
        Implements ITableSort
        Private ReadOnly _ascending As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private _sorted As List(Of Integer)

        Public Property Table As ITable Implements ITableSort.Table
        Public Property SelectionSet As ISelectionSet Implements ITableSort.SelectionSet
        Public Property QueryFilter As IQueryFilter Implements ITableSort.QueryFilter
        ''' <summary>The sort fields, separated by commas.</summary>
        Public Property Fields As String = "" Implements ITableSort.Fields
        Public Property Ascending(field As String) As Boolean Implements ITableSort.Ascending
            Get
                Return Not _ascending.ContainsKey(field) OrElse _ascending(field)
            End Get
            Set(value As Boolean)
                _ascending(field) = value
            End Set
        End Property
        Private Function Target() As ShapefileFeatureClass
            Return If(CType(Table, ShapefileFeatureClass), CType(SelectionSet, ShapefileSelectionSet)?.FeatureClass)
        End Function

        Public Sub Sort(trackCancel As ITrackCancel) Implements ITableSort.Sort
            ' trackCancel is never consulted, so this sort cannot be cancelled the way the
            ' ArcObjects TableSort can.
            Dim fc = Target()
            Dim ids = If(SelectionSet IsNot Nothing, CType(SelectionSet, ShapefileSelectionSet).Ids(QueryFilter), fc.Query(QueryFilter))
            Dim keys = Fields.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
            Dim idx = keys.Select(Function(k) fc.FindField(k)).ToList()
            Dim compare As Comparison(Of Integer) =
                Function(a, b)
                    For k = 0 To keys.Count - 1
                        Dim va = If(idx(k) = 0, a, fc.Records(a).Values(idx(k))), vb = If(idx(k) = 0, b, fc.Records(b).Values(idx(k)))
                        Dim c = WhereClause.Compare(va, vb)
                        ' Nulls sort first.
                        If c = Integer.MinValue Then c = If(TypeOf va Is DBNull, If(TypeOf vb Is DBNull, 0, -1), 1)
                        If c <> 0 Then Return If(Ascending(keys(k)), c, -c)
                    Next
                    Return a.CompareTo(b)
                End Function
            ids.Sort(compare)
            _sorted = ids
        End Sub

        Public ReadOnly Property Rows As ICursor Implements ITableSort.Rows
            Get
                Return Target().NewCursor(New List(Of Integer)(_sorted))
            End Get
        End Property
    End Class
    Public Class TableSortClass : Inherits TableSort
    End Class

End Namespace
