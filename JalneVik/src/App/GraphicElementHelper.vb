' Draws, names, groups, selects and deletes graphic elements in the host's ArcMap document, and
' checks whether the editor's current layer fits a kind of geometry. Each routine reaches the
' document through AppContext.MxApplication and works on the focus map's graphics container, or on
' the page layout when a bMap flag is False. Elements are tagged through IElementProperties.Name,
' and that name is the key that ETN_DeleteGraphicElements, ET_GroupGraphicsByName and
' ET_SelectGraphicsByName later use to find them again. The draw routines take their symbols from
' ET_GetDefaultSymbol, keyed by the mod11c symbol constants. Each routine wraps its main work in a
' Try block whose Catch shows the message in a dialog instead of rethrowing, and the functions
' then return False, 0 or Nothing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace App
Module GraphicElementHelper

  ''' <summary>
  ''' Adds pPl to the focus map as a line element drawn with the document's default line symbol and
  ''' named sName, so that the name-based routines in this module can later find, group or delete
  ''' it.
  ''' </summary>
  Public Sub ET_DrawPolylineGraphic(ByVal pPl As IPolyline, Optional ByVal sName As String = "")
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap = pMxDoc.FocusMap
    Dim pActview As IActiveView
    Dim pGraphCont As IGraphicsContainer
    Dim pEnv As IEnvelope
    Dim pSymbol As ILineSymbol

    Dim pDisplay As IScreenDisplay
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pLineEl As ILineElement

    Try
      ' The gs_EditSymbolLine key makes ET_GetDefaultSymbol return the document's default
      ' LineSymbol, which is why the cast to ILineSymbol holds.
      pSymbol = CType(ET_GetDefaultSymbol(mod11c.gs_EditSymbolLine), ILineSymbol)
      pEnv = pPl.Envelope
      pActview = CType(pMap, IActiveView)
      pGraphCont = CType(pMxDoc.FocusMap, IGraphicsContainer)
      If Not pPl Is Nothing Then
        pLineEl = New LineElement
        pLineEl.Symbol = pSymbol
        pElement = CType(pLineEl, IElement)
        pElement.Geometry = pPl
        pEProps = CType(pLineEl, IElementProperties)
        pEProps.Name = sName
        ' The element becomes part of the focus map's graphics container, and 0 is passed as the
        ' z-order argument.
        pGraphCont.AddElement(pElement, 0)
        ' Only the graphics phase inside the line's own envelope is redrawn, so the refresh covers
        ' just the area the new element occupies rather than the whole view.
        pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      End If
    Catch ex As Exception
      DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Draw polyline graphic", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pDisplay = Nothing
      pElement = Nothing
      pLineEl = Nothing
      pEProps = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Adds pPolygon to the focus map as a polygon element that uses the document's default fill
  ''' symbol and is named sName, following the same steps as the polyline routine.
  ''' </summary>
  Public Sub ET_DrawPolygonGraphic(ByVal pPolygon As IPolygon, Optional ByVal sName As String = "")
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap = pMxDoc.FocusMap
    Dim pActview As IActiveView
    Dim pGraphCont As IGraphicsContainer
    Dim pEnv As IEnvelope
    Dim pSymbol As IFillSymbol
    Dim pDisplay As IScreenDisplay
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pLineEl As IFillShapeElement

    Try
      pEnv = pPolygon.Envelope
      pSymbol = CType(ET_GetDefaultSymbol(mod11c.gs_EditSymbolArea), IFillSymbol)
      pActview = CType(pMap, IActiveView)
      pGraphCont = CType(pMxDoc.FocusMap, IGraphicsContainer)
      If Not pPolygon Is Nothing Then
        ' The PolygonElement is held through IFillShapeElement because that interface carries the
        ' fill Symbol property.
        pLineEl = New PolygonElement
        pLineEl.Symbol = pSymbol
        pElement = CType(pLineEl, IElement)
        pElement.Geometry = pPolygon
        pEProps = CType(pLineEl, IElementProperties)
        pEProps.Name = sName
        pGraphCont.AddElement(pElement, 0)
        pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      End If

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Draw polygon graphic", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pDisplay = Nothing
      pElement = Nothing
      pLineEl = Nothing
      pEProps = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Adds pPoint to the focus map as a marker element that uses the document's default marker
  ''' symbol and is named sName.
  ''' </summary>
  Public Sub ET_DrawPoint(ByVal pPoint As IPoint, Optional ByVal sName As String = "")
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pActview As IActiveView
    Dim pGraphCont As IGraphicsContainer
    Dim pEnv As IEnvelope
    Dim pMarker As IMarkerSymbol
    Dim pColor As IRgbColor
    Dim pDisplay As IScreenDisplay
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pPointElement As IMarkerElement

    Try
      pMarker = CType(ET_GetDefaultSymbol(mod11c.gs_EditSymbolMarker), IMarkerSymbol)
      pActview = CType(pMxDoc.FocusMap, IActiveView)
      pGraphCont = CType(pMxDoc.FocusMap, IGraphicsContainer)

      If Not pPoint Is Nothing Then
        ' A point's own envelope has no width or height, so the refresh here uses the view's
        ' current extent instead, which covers the marker at any symbol size.
        pEnv = pActview.Extent
        pPointElement = New MarkerElement
        pPointElement.Symbol = pMarker
        pElement = CType(pPointElement, IElement)
        pElement.Geometry = pPoint
        pEProps = CType(pPointElement, IElementProperties)
        pEProps.Name = sName
        pGraphCont.AddElement(pElement, 0)
        pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      End If

    Catch ex As Exception
      DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Draw point graphic", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActview = Nothing
      pDisplay = Nothing
      pColor = Nothing
      pGraphCont = Nothing
      pElement = Nothing
      pPointElement = Nothing
      pEnv = Nothing
      pEProps = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Deletes the elements whose Name equals sElName from the focus map, or from the page layout
  ''' when bMap is False. When bLast is True, only the first matching element in container order is
  ''' deleted and any later matches are kept. The bounds of every deleted element are collected so
  ''' that only that area is redrawn.
  ''' </summary>
  Public Sub ETN_DeleteGraphicElements(ByVal sElName As String, ByVal bMap As Boolean, Optional ByVal bLast As Boolean = False)
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pActiveView As IActiveView
    Dim pGraphicsContainer As IGraphicsContainer
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pEnv As IEnvelope
    Dim pEnv0 As IEnvelope
    Dim pDisp As IDisplay
    Dim nElCt As Long
    Dim bFirst As Boolean
    Try
      If bMap Then
        pActiveView = CType(pMxDoc.FocusMap, IActiveView)
        pGraphicsContainer = CType(pMxDoc.FocusMap, IGraphicsContainer)
      Else
        pActiveView = CType(pMxDoc.PageLayout, IActiveView)
        pGraphicsContainer = CType(pMxDoc.PageLayout, IGraphicsContainer)
      End If
      pDisp = pActiveView.ScreenDisplay
      ' Reset rewinds the container's enumerator so that Next starts from the first element; Next
      ' returns Nothing after the last one, which ends the loop.
      pGraphicsContainer.Reset()
      pElement = pGraphicsContainer.Next()
      pEnv = New Envelope
      nElCt = 0
      bFirst = False
      While Not (pElement Is Nothing)
        nElCt = nElCt + 1
        pEProps = CType(pElement, IElementProperties)
        If pEProps.Name = sElName Then
          If bLast Then
            If bFirst = False Then
              ' This branch unions the geometry's envelope, while the other branch asks
              ' QueryBounds for the bounds as drawn on pDisp, which include the symbol.
              pEnv.Union(pElement.Geometry.Envelope)
              pGraphicsContainer.DeleteElement(pElement)
              ' Once bFirst is True it stays True for the rest of the loop, so no further matching
              ' element is deleted in this mode.
              bFirst = True
            End If
          Else
            pEnv0 = New Envelope
            pElement.QueryBounds(pDisp, pEnv0)
            ' Each deleted element's bounds are merged, e.g. (0,0)-(10,10) and (20,5)-(30,15)
            ' union to (0,0)-(30,15), and that single area is refreshed after the loop.
            pEnv.Union(pEnv0)
            pGraphicsContainer.DeleteElement(pElement)
          End If
        End If
        pElement = pGraphicsContainer.Next()
      End While
      If sElName = gs_ETG_SelectionName Then
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      Else
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      End If

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Delete graphic elements", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActiveView = Nothing
      pGraphicsContainer = Nothing
      pElement = Nothing
      pEnv = Nothing
      pEProps = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Returns True when the feature class of the editor's current layer fits the geometry kind named
  ''' by sTyp; some keys also require the class to carry Z values, which is tested through
  ''' NativeMethods.HasZ. It returns False when there is no current layer or feature class, when the
  ''' shape type does not fit, or when sTyp matches none of the keys.
  ''' </summary>
  Public Function ET_IsSuitableAll(ByVal sTyp As String) As Boolean
    Dim UID As New ESRI.ArcGIS.esriSystem.UID
    Dim pEditor As IEditor
    Dim pEditLayers As IEditLayers
    Dim pApp As IApplication
    Dim pFc As IFeatureClass
    Dim pLay As IFeatureLayer
    ET_IsSuitableAll = False
    pApp = AppContext.MxApplication
    Try
      ' The editor extension is looked up by its ProgID, and its IEditLayers interface supplies
      ' the layer that editing currently targets.
      UID.Value = "esriEditor.Editor"
      pEditor = CType(pApp.FindExtensionByCLSID(UID), IEditor)
      pEditLayers = CType(pEditor, IEditLayers)
      pLay = pEditLayers.CurrentLayer
      If pLay Is Nothing Then
        Return False
      Else
        pFc = pLay.FeatureClass()
        If pFc Is Nothing Then
          Return False
        End If
        Select Case sTyp
          Case ResourceLoader.ane(80880)
            If pFc.ShapeType = esriGeometryType.esriGeometryPolyline Then
              ET_IsSuitableAll = True
              Exit Function
            End If
          Case ResourceLoader.ane(80885)
            If pFc.ShapeType = esriGeometryType.esriGeometryPolygon Then
              ET_IsSuitableAll = True
              Exit Function
            End If
          Case ResourceLoader.ane(80890)
            ' Under this key a polygon or polyline class gives True, while a point class leaves
            ' the result False.
            If pFc.ShapeType = esriGeometryType.esriGeometryPolygon Or pFc.ShapeType = esriGeometryType.esriGeometryPolyline Then
              ET_IsSuitableAll = True
              Exit Function
            End If
          Case ResourceLoader.ane(80899)
            If pFc.ShapeType = esriGeometryType.esriGeometryPoint Then
              ET_IsSuitableAll = True
              Exit Function
            End If
          Case ResourceLoader.ane(80906)
            ' This key accepts any shape type without further checks.
            ET_IsSuitableAll = True
            Exit Function
          Case ResourceLoader.ane(80913)
            If pFc.ShapeType = esriGeometryType.esriGeometryPolyline Then
              ' Z values are checked only after the shape type has passed, so both tests must hold
              ' for True.
              If NativeMethods.HasZ(pFc) Then
                ET_IsSuitableAll = True
                Exit Function
              End If
            End If
          Case ResourceLoader.ane(80920)
            If pFc.ShapeType = esriGeometryType.esriGeometryPolygon Then
              If NativeMethods.HasZ(pFc) Then
                ET_IsSuitableAll = True
                Exit Function
              End If
            End If
          Case ResourceLoader.ane(80927)
            If pFc.ShapeType = esriGeometryType.esriGeometryPolygon Or pFc.ShapeType = esriGeometryType.esriGeometryPolyline Then
              If NativeMethods.HasZ(pFc) Then
                ET_IsSuitableAll = True
                Exit Function
              End If
            End If
          Case ResourceLoader.ane(80938)
            If pFc.ShapeType = esriGeometryType.esriGeometryPoint Or pFc.ShapeType = esriGeometryType.esriGeometryPolyline Then
              If NativeMethods.HasZ(pFc) Then
                ET_IsSuitableAll = True
                Exit Function
              End If
            End If
          Case ResourceLoader.ane(80951)
            If pFc.ShapeType = esriGeometryType.esriGeometryPoint Then
              If NativeMethods.HasZ(pFc) Then
                ET_IsSuitableAll = True
                Exit Function
              End If
            End If
          ' This key checks only HasZ and does not check the shape type.
          Case ResourceLoader.ane(80960)
            If NativeMethods.HasZ(pFc) Then
              ET_IsSuitableAll = True
            End If

        End Select

      End If
    Catch ex As Exception
      DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Is suitable all?", False)
      ' Any failure, including a missing editor, is reported and counts as not suitable.
      ET_IsSuitableAll = False

    Finally
      pEditor = Nothing
      pLay = Nothing
      pFc = Nothing
      pEditLayers = Nothing

    End Try

  End Function
  ''' <summary>
  ''' Builds a text element at pPoint with the given symbol, text and name, and adds it to the
  ''' caller's pGroupEl rather than to a graphics container. The text appears only once the caller
  ''' adds that group to a container and refreshes the view.
  ''' </summary>
  Public Sub ET_DrawText1(ByVal pPoint As IPoint, ByVal sText As String, ByVal bMap As Boolean, ByVal sName As String, _
           ByVal pTextSymbol As ITextSymbol, ByVal pGroupEl As IGroupElement)
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pActview As IActiveView
    Dim pGraphCont As IGraphicsContainer
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pTextElement As ITextElement
    Try
      pTextElement = New TextElement
      pElement = CType(pTextElement, IElement)
      pElement.Geometry = pPoint
      pTextElement.Symbol = pTextSymbol
      pTextElement.Text = sText
      If bMap Then
        pActview = CType(pMxDoc.FocusMap, IActiveView)
        pGraphCont = CType(pMxDoc.FocusMap, IGraphicsContainer)
      Else
        pActview = CType(pMxDoc.PageLayout, IActiveView)
        pGraphCont = CType(pMxDoc.PageLayout, IGraphicsContainer)
      End If
      pEProps = CType(pTextElement, IElementProperties)
      pEProps.Name = sName
      ' A Nothing pGroupEl raises an exception here, which the Catch reports through the dialog.
      pGroupEl.AddElement(pElement)

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Draw text", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActview = Nothing
      pGraphCont = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Moves every element whose name is in grNames into one new group element named sElName followed
  ''' by ": group", e.g. "Parcel" becomes "Parcel: group". sElName itself is used only for the
  ''' group's name and not for matching.
  ''' </summary>
  Public Sub ET_GroupGraphicsByName(ByVal sElName As String, ByVal grNames As List(Of String), ByVal bMap As Boolean)
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pActiveView As IActiveView
    Dim pGraphicsContainer As IGraphicsContainer
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pEnv As IEnvelope
    Dim pClone As IClone
    Dim pGroupEl As IGroupElement
    Dim pNewEl As IElement
    Dim i As Integer
    Try
      If bMap Then
        pActiveView = CType(pMxDoc.FocusMap, IActiveView)
        pGraphicsContainer = CType(pMxDoc.FocusMap, IGraphicsContainer)
      Else
        pActiveView = CType(pMxDoc.PageLayout, IActiveView)
        pGraphicsContainer = CType(pMxDoc.PageLayout, IGraphicsContainer)
      End If
      pGraphicsContainer.Reset()
      pElement = pGraphicsContainer.Next()
      pEnv = New Envelope
      pGroupEl = New GroupElement
      i = 0
      While Not (pElement Is Nothing)
        i = i + 1
        pEProps = CType(pElement, IElementProperties)
        ' List.Contains compares names by exact string equality, so case and spacing must match.
        If grNames.Contains(pEProps.Name) Then
          ' A clone goes into the group because the original is about to be deleted from the
          ' container.
          pClone = CType(pElement, IClone)
          pNewEl = CType(pClone.Clone(), IElement)
          pGroupEl.AddElement(pNewEl)
          ' The region to redraw is built from the geometry envelopes of the grouped elements.
          pEnv.Union(pElement.Geometry.Envelope)
          pGraphicsContainer.DeleteElement(pElement)
        End If
        pElement = pGraphicsContainer.Next()
      End While
      pEProps = CType(pGroupEl, IElementProperties)
      pEProps.Name = sElName & ": group"
      ' The group is added back to the same container at z-order argument 0, and the merged region
      ' is redrawn.
      pGraphicsContainer.AddElement(CType(pGroupEl, IElement), 0)
      pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Group graphics by name", False)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActiveView = Nothing
      pGraphicsContainer = Nothing
      pElement = Nothing
      pEnv = Nothing
      pEProps = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Maps a mod11c symbol key to the document's default marker, line or fill symbol through
  ''' IBasicDocumentDefaultSymbols. Any other key returns Nothing, and so does an error. Callers
  ''' cast the result to the specific symbol interface they need.
  ''' </summary>
  Public Function ET_GetDefaultSymbol(ByVal sType As String) As ISymbol
    Dim pSym As ISymbol = Nothing
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Try
      Dim pDefaultSymbol As IBasicDocumentDefaultSymbols = CType(pMxDoc, IBasicDocumentDefaultSymbols)
      Select Case sType
        Case mod11c.gs_EditSymbolMarker
          pSym = CType(pDefaultSymbol.MarkerSymbol, ISymbol)
        Case mod11c.gs_EditSymbolLine
          pSym = CType(pDefaultSymbol.LineSymbol, ISymbol)
        Case mod11c.gs_EditSymbolArea
          pSym = CType(pDefaultSymbol.FillSymbol, ISymbol)
      End Select
      Return pSym
    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Default symbol", False)
      Return Nothing
    Finally
      ' The Finally runs after the return value has been taken, so releasing pMxDoc here does not
      ' affect the symbol returned.
      pMxDoc = Nothing
    End Try
  End Function
  ''' <summary>
  ''' Replaces all selected elements on the focus map with one new group holding clones of them. It
  ''' returns False without changes when nothing is selected, and True once the group has been
  ''' added.
  ''' </summary>
  Public Function ET_GroupSelectedGraphics() As Boolean
    'nelCt: number of selected graphics
    Dim nElCt, I As Long
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap
    Dim pActview As IActiveView
    Dim pDisp As IScreenDisplay
    Dim pGraphCont As IGraphicsContainer
    Dim pGraphContSel As IGraphicsContainerSelect
    Dim pElement, pNewElement As IElement
    Dim pEnv As IEnvelope
    Dim pGeom As IGeometry
    Dim pClone As IClone
    Dim pGroupEl As IGroupElement
    pMap = pMxDoc.FocusMap
    Try
      pActview = CType(pMap, IActiveView)
      pDisp = pActview.ScreenDisplay
      pGraphCont = CType(pMap, IGraphicsContainer)
      pGraphContSel = CType(pMap, IGraphicsContainerSelect)
      pGroupEl = New GroupElement
      nElCt = pGraphContSel.ElementSelectionCount
      If nElCt = 0 Then
        ET_GroupSelectedGraphics = False
        Exit Function
      End If
      ' The selection bounds must be read before the loop, because each deletion removes an
      ' element from the selection and the bounds would then no longer cover the deleted elements.
      pEnv = pGraphContSel.SelectionBounds(pDisp)
      For I = 0 To nElCt - 1
        ' Index 0 is read on each pass, relying on each deletion to drop that element from the
        ' selection so that the next selected element moves to the front; the count taken
        ' beforehand fixes how many passes run.
        pElement = pGraphContSel.SelectedElement(0)
        pClone = CType(pElement, IClone)
        pNewElement = CType(pClone.Clone(), IElement)
        pGroupEl.AddElement(pNewElement)
        pGraphCont.DeleteElement(pElement)
      Next
      ' No name is set on the new group here.
      pGraphCont.AddElement(CType(pGroupEl, IElement), 0)
      ' The graphics phase is redrawn over the bounds of the former selection.
      pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
      ET_GroupSelectedGraphics = True

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Group selected graphics", False)
      ET_GroupSelectedGraphics = False

    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActview = Nothing
      pDisp = Nothing
      pGraphContSel = Nothing
      pElement = Nothing
      pGeom = Nothing
      pEnv = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Deletes every selected element from the focus map and redraws the view. It returns False when
  ''' nothing is selected and True otherwise.
  ''' </summary>
  Public Function ET_DeleteSelectedGraphics() As Boolean
    'nelCt: number of selected graphics
    Dim nElCt, I As Long
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap
    Dim pActview As IActiveView
    Dim pDisp As IScreenDisplay
    Dim pGraphCont As IGraphicsContainer
    Dim pGraphContSel As IGraphicsContainerSelect
    Dim pElement As IElement
    Dim pEnv As IEnvelope
    Dim pGeom As IGeometry
    pMap = pMxDoc.FocusMap
    Try
      pActview = CType(pMap, IActiveView)
      pDisp = pActview.ScreenDisplay
      pGraphCont = CType(pMap, IGraphicsContainer)
      pGraphContSel = CType(pMap, IGraphicsContainerSelect)
      nElCt = pGraphContSel.ElementSelectionCount
      If nElCt = 0 Then
        ET_DeleteSelectedGraphics = False
        Exit Function
      End If
      pEnv = pGraphContSel.SelectionBounds(pDisp)
      For I = 0 To nElCt - 1
        ' As in the grouping routine, index 0 is read each time because every deletion shifts the
        ' remaining selected elements forward.
        pElement = pGraphContSel.SelectedElement(0)
        pGraphCont.DeleteElement(pElement)
      Next
      pGraphCont = CType(pMap, IGraphicsContainer)
      ' Refresh redraws the whole view in every phase, unlike the partial refreshes used elsewhere
      ' in this module.
      pActview.Refresh()
      ET_DeleteSelectedGraphics = True

    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Delete selected graphics", False)
      ET_DeleteSelectedGraphics = False

    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActview = Nothing
      pDisp = Nothing
      pGraphContSel = Nothing
      pElement = Nothing
      pGeom = Nothing
      pEnv = Nothing
    End Try

  End Function
  ''' <summary>
  ''' Selects or unselects the focus-map elements that pass a type test chosen by sType and, when
  ''' sElName is not blank, whose name equals sElName. It returns the size of the whole selection
  ''' afterwards, or 0 on error.
  ''' </summary>
  Public Function ET_SelectGraphicsByName(ByVal sElName As String, ByVal sType As String, ByVal sSelectOption As String) As Long
    'nall is used to enlarge the selection bounds
    Dim bOK As Boolean
    ' nelCt: number of selected graphics
    Dim nElCt, nAll As Long
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap
    Dim pActview As IActiveView
    Dim pDisp As IScreenDisplay
    Dim pGraphCont As IGraphicsContainer
    Dim pElement As IElement
    Dim pEProps As IElementProperties
    Dim pEnv, pEnv0 As IEnvelope
    Dim pGraphContSel As IGraphicsContainerSelect
    pMap = pMxDoc.FocusMap
    pEnv = New Envelope
    pEnv0 = New Envelope
    Try
      pActview = CType(pMap, IActiveView)
      pDisp = pActview.ScreenDisplay
      pGraphContSel = CType(pMap, IGraphicsContainerSelect)
      ' The previous selection's count and bounds are kept so that the final refresh also erases
      ' the highlights of elements that are no longer selected.
      nAll = pGraphContSel.ElementSelectionCount()
      If nAll > 0 Then
        pEnv0 = pGraphContSel.SelectionBounds(pDisp)
      End If
      ' With the gs_AddEdObNew option the old selection is cleared first; any other option acts on
      ' top of the existing selection.
      If sSelectOption = mod11c.gs_AddEdObNew Then
        pGraphContSel.UnselectAllElements()
      End If
      pGraphCont = CType(pMap, IGraphicsContainer)
      pGraphCont.Reset()
      pElement = pGraphCont.Next()

      While Not (pElement Is Nothing)
        bOK = False
        ' Each type key maps to an interface test on the element. A key that is not listed leaves
        ' bOK False, so no element is touched, while gs_En_AllGraphics accepts every element.
        Select Case sType
          Case mod11c.gs_DrImage
            If TypeOf pElement Is IPictureElement Then
              bOK = True
            End If
          Case mod11c.gs_DrOval
            If TypeOf pElement Is IEllipseElement Then
              bOK = True
            End If
          Case mod11c.gs_DrCircle
            If TypeOf pElement Is ICircleElement Then
              bOK = True
            End If
          Case mod11c.gs_DrGroup
            If TypeOf pElement Is IGroupElement Then
              bOK = True
            End If
          Case mod11c.gs_DrInk
            If TypeOf pElement Is IInkGraphic Then
              bOK = True
            End If
          Case mod11c.gs_DrLine
            If TypeOf pElement Is ILineElement Then
              bOK = True
            End If
          Case mod11c.gs_DrMarker
            If TypeOf pElement Is IMarkerElement Then
              bOK = True
            End If
          Case mod11c.gs_DrText
            If TypeOf pElement Is ITextElement Then
              bOK = True
            End If
          ' The gs_EditSymbolArea key, also used for the default fill symbol, selects polygon
          ' elements here.
          Case mod11c.gs_EditSymbolArea
            If TypeOf pElement Is IPolygonElement Then
              bOK = True
            End If

          Case mod11c.gs_DrRectangle
            If TypeOf pElement Is IRectangleElement Then
              bOK = True
            End If
          Case mod11c.gs_DrPlaceHolder
            If TypeOf pElement Is IFillShapeElement Then
              bOK = True
            End If
          Case mod11c.gs_En_AllGraphics
            bOK = True
        End Select
        If bOK Then

          ' A blank or whitespace-only sElName turns off the name filter, so every element that
          ' passes the type test is acted on; the option matching ResourceLoader key 81341
          ' unselects instead of selecting.
          If Len(Trim(sElName)) <> 0 Then
            pEProps = CType(pElement, IElementProperties)
            If pEProps.Name = sElName Then

              If sSelectOption = ResourceLoader.ane(81341) Then
                pGraphContSel.UnselectElement(pElement)
              Else
                pGraphContSel.SelectElement(pElement)
              End If
            End If
          Else
            If sSelectOption = ResourceLoader.ane(81341) Then
              pGraphContSel.UnselectElement(pElement)
            Else
              pGraphContSel.SelectElement(pElement)
            End If
          End If
        End If
        pElement = pGraphCont.Next()
      End While
      ' The count covers the whole selection, including elements kept from before when the
      ' selection was not cleared.
      nElCt = pGraphContSel.ElementSelectionCount()
      If nElCt > 0 Then
        pEnv = pGraphContSel.SelectionBounds(pDisp)
        If nAll > 0 Then
          If Not pEnv0.IsEmpty Then pEnv.Union(pEnv0)
        End If
        If Not pEnv.IsEmpty Then
          ' The expansion is a ratio, so a 100 by 40 envelope becomes 120 by 48 around the same
          ' center, leaving a margin around the selected elements in the redrawn area.
          pEnv.Expand(1.2, 1.2, True)
          pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphicSelection, Nothing, pEnv)
        End If
      Else
        ' When the pass leaves nothing selected, only the old selection's area has to be redrawn
        ' to clear its highlights.
        If nAll > 0 Then
          If Not pEnv0.IsEmpty Then
            pEnv = pEnv0
            pEnv.Expand(1.2, 1.2, True)
            pActview.PartialRefresh(esriViewDrawPhase.esriViewGraphicSelection, Nothing, pEnv)
          End If
        End If
      End If
      ET_SelectGraphicsByName = nElCt
    Catch ex As Exception
      Dim bRet As Boolean = DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Select graphics by name", False)
      ET_SelectGraphicsByName = 0

    Finally
      ' The document and map references are shared with the host and are left for it to manage.
      pActview = Nothing
      pDisp = Nothing
      pGraphCont = Nothing
      pElement = Nothing
      pEProps = Nothing
      pEnv = Nothing
      pEnv0 = Nothing
      pGraphContSel = Nothing
    End Try
  End Function
  ''' <summary>
  ''' Returns the number of selected graphic elements on the focus map, or 0 when reading the
  ''' selection fails.
  ''' </summary>
  Public Function ET_CountSelectedGraphics() As Long
    'nelCt: number of selected graphics
    Dim nElCt As Long
    Dim pApp As IApplication = AppContext.MxApplication
    Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
    Dim pMap As IMap
    pMap = pMxDoc.FocusMap
    Try
      Dim pGraphContSel As IGraphicsContainerSelect = CType(pMap, IGraphicsContainerSelect)
      nElCt = pGraphContSel.ElementSelectionCount
      ET_CountSelectedGraphics = nElCt

    Catch ex As Exception
      DialogHelper.ShowMessage(ex.Message & NativeMethods.GetNewLine(), "Count selected graphics", False)
      ET_CountSelectedGraphics = 0

    Finally
      ' The document and map references are shared with the host and are left for it to manage.
    End Try

  End Function
End Module

End Namespace
