' Stand-in for the host's ESRI.ArcGIS.Editor: the editor extension and its edit state.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Editor

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum

    Public Interface IEditor
        ReadOnly Property EditState As esriEditState
        Sub StartEditing(workspace As IWorkspace)
        Sub StopEditing(saveChanges As Boolean)
    End Interface

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer As IFeatureLayer
        Sub SetCurrentLayer(layer As IFeatureLayer, subtype As Integer)
    End Interface

    ''' <summary>The editor: not editing until StartEditing, editing until StopEditing; holds the current edit layer.</summary>
    Public Class Editor
        Implements IEditor, IEditLayers
        Private _state As esriEditState = esriEditState.esriStateNotEditing
        ''' <summary>The workspace being edited, or Nothing.</summary>
        Public Property EditWorkspace As IWorkspace

        Public ReadOnly Property EditState As esriEditState Implements IEditor.EditState
            Get
                Return _state
            End Get
        End Property
        Public Sub StartEditing(workspace As IWorkspace) Implements IEditor.StartEditing
            EditWorkspace = workspace
            _state = esriEditState.esriStateEditing
        End Sub
        Public Sub StopEditing(saveChanges As Boolean) Implements IEditor.StopEditing
            EditWorkspace = Nothing
            _state = esriEditState.esriStateNotEditing
        End Sub
        Private _layer As IFeatureLayer
        ''' <summary>The layer whose features new edits go to.</summary>
        Public ReadOnly Property CurrentLayer As IFeatureLayer Implements IEditLayers.CurrentLayer
            Get
                Return _layer
            End Get
        End Property
        Public Sub SetCurrentLayer(layer As IFeatureLayer, subtype As Integer) Implements IEditLayers.SetCurrentLayer
            _layer = layer
        End Sub
    End Class
    Public Class EditorClass : Inherits Editor
    End Class

End Namespace
