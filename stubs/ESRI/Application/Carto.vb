' Stand-in for the host's ESRI.ArcGIS.Carto: maps and page layout (views holding graphic elements), layers, selection and renderers.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Enum esriViewDrawPhase
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
    End Enum

    Public Enum esriSelectionResultEnum
        esriSelectionResultNew = 0
    End Enum

#Region "Views and graphics"
    Public Interface IActiveView
        Property Extent As IEnvelope
        ReadOnly Property ScreenDisplay As IScreenDisplay
        Sub Refresh()
        Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope)
    End Interface

    Public Interface IGraphicsContainer
        Sub AddElement(element As IElement, zorder As Integer)
        Sub DeleteElement(element As IElement)
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    Public Interface IGraphicsContainerSelect
        ReadOnly Property ElementSelectionCount As Integer
        ReadOnly Property SelectedElement(index As Integer) As IElement
        ReadOnly Property SelectionBounds(display As IDisplay) As IEnvelope
        Sub SelectElement(element As IElement)
        Sub UnselectElement(element As IElement)
        Sub UnselectAllElements()
    End Interface

    ''' <summary>A view holding graphic elements in drawing order and a selection of them. It draws nothing.</summary>
    Public MustInherit Class GraphicsView
        Implements IActiveView, IGraphicsContainer, IGraphicsContainerSelect

        Private ReadOnly _elements As New List(Of IElement)
        Private ReadOnly _selected As New List(Of IElement)
        Private ReadOnly _display As New ScreenDisplay
        Private _cursor As Integer
        Private _extent As IEnvelope

        ''' <summary>The extent as set, else that of the view's content.</summary>
        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                If _extent IsNot Nothing Then Return _extent
                Return ContentExtent()
            End Get
            Set(value As IEnvelope)
                _extent = value
            End Set
        End Property

        ''' <summary>The union of the elements' bounds.</summary>
        Protected Overridable Function ContentExtent() As IEnvelope
            Return UnionBounds(_elements)
        End Function

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return _display
            End Get
        End Property

        ''' <summary>Number of refreshes asked for (the stand-in has no window to redraw).</summary>
        Public Property RefreshCount As Integer

        Public Sub Refresh() Implements IActiveView.Refresh
            RefreshCount += 1
        End Sub
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
            ' Phase, data and envelope are ignored here, so a partial refresh counts the same as a
            ' full one; in ArcMap, PartialRefresh redraws only the given draw phase within the
            ' envelope, and Refresh redraws the whole view.
            RefreshCount += 1
        End Sub

        ''' <summary>Adds the element on top (the stand-in keeps drawing order only).</summary>
        Public Sub AddElement(element As IElement, zorder As Integer) Implements IGraphicsContainer.AddElement
            If element Is Nothing Then Throw New ArgumentNullException(NameOf(element))
            _elements.Add(element)
        End Sub

        ''' <summary>Removes the element and its selection; an enumeration under way goes on with the next element.</summary>
        Public Sub DeleteElement(element As IElement) Implements IGraphicsContainer.DeleteElement
            Dim i = _elements.IndexOf(element)
            If i < 0 Then Throw New ArgumentException("The element is not in the container.")
            _elements.RemoveAt(i)
            If i < _cursor Then _cursor -= 1
            _selected.Remove(element)
        End Sub

        Public Sub Reset() Implements IGraphicsContainer.Reset
            _cursor = 0
        End Sub

        ''' <summary>The next element, or Nothing at the end.</summary>
        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If _cursor >= _elements.Count Then Return Nothing
            _cursor += 1
            Return _elements(_cursor - 1)
        End Function

        Public ReadOnly Property ElementSelectionCount As Integer Implements IGraphicsContainerSelect.ElementSelectionCount
            Get
                Return _selected.Count
            End Get
        End Property

        Public ReadOnly Property SelectedElement(index As Integer) As IElement Implements IGraphicsContainerSelect.SelectedElement
            Get
                Return _selected(index)
            End Get
        End Property

        ''' <summary>The union of the selected elements' bounds.</summary>
        Public ReadOnly Property SelectionBounds(display As IDisplay) As IEnvelope Implements IGraphicsContainerSelect.SelectionBounds
            Get
                Return UnionBounds(_selected)
            End Get
        End Property

        Public Sub SelectElement(element As IElement) Implements IGraphicsContainerSelect.SelectElement
            If Not _elements.Contains(element) Then Throw New ArgumentException("The element is not in the container.")
            If Not _selected.Contains(element) Then _selected.Add(element)
        End Sub
        Public Sub UnselectElement(element As IElement) Implements IGraphicsContainerSelect.UnselectElement
            _selected.Remove(element)
        End Sub
        Public Sub UnselectAllElements() Implements IGraphicsContainerSelect.UnselectAllElements
            _selected.Clear()
        End Sub

        Friend Shared Function UnionBounds(elements As IEnumerable(Of IElement)) As IEnvelope
            Dim env As IEnvelope = New Envelope
            For Each e In elements
                Dim b As IEnvelope = New Envelope
                e.QueryBounds(Nothing, b)
                If Not b.IsEmpty Then env.Union(b)
            Next
            Return env
        End Function
    End Class

    Public Interface IPageLayout
    End Interface

    ''' <summary>The page layout: a view of its own for graphics.</summary>
    Public Class PageLayout
        Inherits GraphicsView
        Implements IPageLayout
    End Class
    Public Class PageLayoutClass : Inherits PageLayout
    End Class
#End Region

#Region "Map"
    Public Interface IMap
        Property Name As String
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(index As Integer) As ILayer
        ReadOnly Property Layers(uid As UID, recursive As Boolean) As IEnumLayer
        Property SpatialReference As ISpatialReference
        Sub AddLayer(layer As ILayer)
        Sub DeleteLayer(layer As ILayer)
        Sub ClearSelection()
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As ILayer
        Sub Reset()
    End Interface

    ''' <summary>A map: its layers (first = top), spatial reference, and the graphics drawn on it.</summary>
    Public Class Map
        Inherits GraphicsView
        Implements IMap

        Private ReadOnly _layers As New List(Of ILayer)
        Public Property Name As String = "Layers" Implements IMap.Name
        ''' <summary>As set, else taken from the first layer added that has one.</summary>
        Public Property SpatialReference As ISpatialReference Implements IMap.SpatialReference

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return _layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(index As Integer) As ILayer Implements IMap.Layer
            Get
                Return _layers(index)
            End Get
        End Property

        ''' <summary>The layers implementing the interface whose GUID is the UID's value; all layers when uid is Nothing.</summary>
        Public ReadOnly Property Layers(uid As UID, recursive As Boolean) As IEnumLayer Implements IMap.Layers
            Get
                If uid Is Nothing OrElse uid.Value Is Nothing Then Return New EnumLayer(_layers)
                Dim g As Guid
                If Not Guid.TryParse(CStr(uid.Value), g) Then Return New EnumLayer(New List(Of ILayer))
                Return New EnumLayer(_layers.Where(Function(l) l.GetType().GetInterfaces().Any(Function(t) t.GUID = g)).ToList())
            End Get
        End Property

        ''' <summary>Adds the layer on top; the first layer with a spatial reference gives the map its own when none is set.</summary>
        Public Sub AddLayer(layer As ILayer) Implements IMap.AddLayer
            _layers.Insert(0, layer)
            If SpatialReference Is Nothing AndAlso TypeOf layer Is IFeatureLayer Then
                Dim ds = TryCast(CType(layer, IFeatureLayer).FeatureClass, IGeoDataset)
                If ds IsNot Nothing Then SpatialReference = ds.SpatialReference
            End If
        End Sub

        Public Sub DeleteLayer(layer As ILayer) Implements IMap.DeleteLayer
            _layers.Remove(layer)
        End Sub

        ''' <summary>Clears the selection of every feature layer.</summary>
        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each l In _layers.OfType(Of IFeatureSelection)()
                l.Clear()
            Next
        End Sub

        ''' <summary>The union of the graphics' bounds and the layers' extents.</summary>
        Protected Overrides Function ContentExtent() As IEnvelope
            Dim env = MyBase.ContentExtent()
            For Each l In _layers.OfType(Of IFeatureLayer)()
                Dim ds = TryCast(l.FeatureClass, IGeoDataset)
                If ds IsNot Nothing AndAlso ds.Extent IsNot Nothing AndAlso Not ds.Extent.IsEmpty Then env.Union(ds.Extent)
            Next
            Return env
        End Function
    End Class
    Public Class MapClass : Inherits Map
    End Class

    Friend Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly _items As List(Of ILayer)
        Private _i As Integer
        Friend Sub New(items As List(Of ILayer))
            _items = New List(Of ILayer)(items)
        End Sub
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If _i >= _items.Count Then Return Nothing
            _i += 1
            Return _items(_i - 1)
        End Function
        Public Sub Reset() Implements IEnumLayer.Reset
            _i = 0
        End Sub
    End Class
#End Region

#Region "Layers"
    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
        ReadOnly Property Valid As Boolean
    End Interface

    <Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    <Guid("E156D7E5-22AF-11D3-9F99-00C04F6BC78E")>
    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer As IFeatureRenderer
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet As ISelectionSet
        Sub SelectFeatures(filter As IQueryFilter, method As esriSelectionResultEnum, justOne As Boolean)
        Sub SelectionChanged()
        Sub Clear()
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression As String
    End Interface

    ''' <summary>A layer over a feature class: name, visibility, renderer, definition expression, the selected features, and its class's extent and spatial reference.</summary>
    Public Class FeatureLayer
        Implements IGeoFeatureLayer, IFeatureSelection, IFeatureLayerDefinition, IGeoDataset

        Private _fc As IFeatureClass
        Private _selection As ISelectionSet
        Private _renderer As IFeatureRenderer

        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property DefinitionExpression As String = "" Implements IFeatureLayerDefinition.DefinitionExpression

        ''' <summary>Setting it names the layer after the class's alias when no name is set, and clears the selection.</summary>
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return _fc
            End Get
            Set(value As IFeatureClass)
                _fc = value
                _selection = Nothing
                If String.IsNullOrEmpty(Name) AndAlso value IsNot Nothing Then Name = value.AliasName
            End Set
        End Property

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return _fc IsNot Nothing
            End Get
        End Property

        ''' <summary>As set, else a simple renderer with the default symbol for the class's shape type.</summary>
        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
            Get
                If _renderer Is Nothing AndAlso _fc IsNot Nothing Then
                    Dim sym As ISymbol
                    Select Case _fc.ShapeType
                        Case esriGeometryType.esriGeometryPolygon : sym = New SimpleFillSymbol
                        Case esriGeometryType.esriGeometryPolyline : sym = New SimpleLineSymbol
                        Case Else : sym = New SimpleMarkerSymbol
                    End Select
                    _renderer = New SimpleRenderer With {.Symbol = sym}
                End If
                Return _renderer
            End Get
            Set(value As IFeatureRenderer)
                _renderer = value
            End Set
        End Property

        ''' <summary>The selected features; an empty set when nothing is selected.</summary>
        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                If _selection Is Nothing AndAlso _fc IsNot Nothing Then
                    _selection = _fc.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionEmpty, Nothing)
                End If
                Return _selection
            End Get
            Set(value As ISelectionSet)
                _selection = value
            End Set
        End Property

        ''' <summary>Replaces the selection with the features the filter finds (only the first with justOne).</summary>
        Public Sub SelectFeatures(filter As IQueryFilter, method As esriSelectionResultEnum, justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            If _fc Is Nothing Then Throw New InvalidOperationException("The layer has no feature class.")
            Dim opt = If(justOne, esriSelectionOption.esriSelectionOptionOnlyOne, esriSelectionOption.esriSelectionOptionNormal)
            ' The method argument is ignored, so every call replaces the selection; in ArcMap the
            ' esriSelectionResultEnum value decides how the new result combines with the current
            ' selection, such as adding to it, subtracting from it or intersecting it.
            _selection = _fc.Select(filter, esriSelectionType.esriSelectionTypeIDSet, opt, Nothing)
        End Sub

        ''' <summary>Tells that the selection changed; the stand-in has no listeners.</summary>
        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged
        End Sub

        Public Sub Clear() Implements IFeatureSelection.Clear
            _selection = Nothing
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(_fc, IGeoDataset).Extent
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(_fc, IGeoDataset).SpatialReference
            End Get
        End Property
    End Class
    Public Class FeatureLayerClass : Inherits FeatureLayer
    End Class

    Public Interface ITinLayer
        Inherits ILayer
        Property Dataset As ITin
    End Interface

    ''' <summary>A layer over a TIN dataset.</summary>
    Public Class TinLayer
        Implements ITinLayer
        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Dataset As ITin Implements ITinLayer.Dataset
        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return Dataset IsNot Nothing
            End Get
        End Property
    End Class
    Public Class TinLayerClass : Inherits TinLayer
    End Class
#End Region

#Region "Renderers"
    Public Interface IFeatureRenderer
    End Interface

    Public Interface ILegendInfo
    End Interface

    Public Interface ISimpleRenderer
        Property Symbol As ISymbol
    End Interface

    Public Interface IUniqueValueRenderer
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(index As Integer) As String
        ReadOnly Property DefaultLabel As String
        ReadOnly Property DefaultSymbol As ISymbol
        ReadOnly Property ValueCount As Integer
        ReadOnly Property Value(index As Integer) As String
        ReadOnly Property Symbol(uniqueValue As String) As ISymbol
    End Interface

    Public Interface IClassBreaksRenderer
        ReadOnly Property Field As String
        ReadOnly Property NormField As String
        ReadOnly Property MinimumBreak As Double
        ReadOnly Property SortClassesAscending As Boolean
        ReadOnly Property BreakCount As Integer
        ReadOnly Property Break(index As Integer) As Double
        ReadOnly Property Label(index As Integer) As String
        ReadOnly Property Symbol(index As Integer) As ISymbol
    End Interface

    ''' <summary>Draws every feature with one symbol.</summary>
    Public Class SimpleRenderer
        Implements IFeatureRenderer, ISimpleRenderer, ILegendInfo
        Public Property Symbol As ISymbol Implements ISimpleRenderer.Symbol
    End Class
    Public Class SimpleRendererClass : Inherits SimpleRenderer
    End Class
#End Region

End Namespace
