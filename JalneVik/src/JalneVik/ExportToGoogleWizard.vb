' Exports the visible feature layers of the host's focus map to an XML document, which is zipped
' when the output name has a matching extension. The constructor calls getLayers, which fills
' LayerInformation (per-layer settings keyed by layer name) and one grid row per layer. The grid
' click handlers float OptionsList or SymbolListView over the clicked cell and write the chosen
' value back. On Finish, exportToGoogle makes three passes over the grid rows: styles (via
' styleDictionary), groups, then features. For each layer it picks the features, builds a plain or
' sorted cursor and hands it to exportLayermd, which groups features into class folders using
' getLabel.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NorlaTro
Imports App

Namespace JalneVik
''' <summary>
''' LayerInformation, keyed by layer name, links the two halves of the wizard: grid rows find their
''' settings through the name in column 0, and the export pass reads and rewrites the same entries.
''' </summary>
Public Class ExportToGoogleWizard
    '   Stores label information
    Private Structure LabelInfo
        Dim labelName As String
        Dim attDictionary As Dictionary(Of String, String)
        Dim labelCoords As String
    End Structure

    ' Dialog level variables

    Private layerCln As App.AppContext.WorkspaceInfo
    '   Collection of layer Information objects
    Private LayerInformation As New Collection
    '   Spatial reference of the output file is WGS84
    Private spGCS As ISpatialReference2

    ''' <summary>
    ''' Maps each of the twelve symbol names shown in SymbolListView to a second resource string,
    ''' and is passed whole to NativeMethods.KmlStyles. The constructor adds the keys in the same
    ''' order and from the same resource ids as the list items, so every list item text is a key.
    ''' Dictionary.Add throws on a repeated key, so those ids must resolve to distinct strings.
    ''' </summary>
    Private styleLookup As New Dictionary(Of String, String)

    ''' <summary>
    ''' Set by the grid CellClick handler and read later by hideDropDown, hideListSymbols and the
    ''' editing KeyPress filter. This is how a dropdown choice or a key filter knows which cell it
    ''' belongs to.
    ''' </summary>
    Private clickedColumn As Integer
    ''' <summary>
    ''' Row of the last grid click; a header click gives -1, and CellClick returns early before
    ''' using it.
    ''' </summary>
    Private clickedRow As Integer
    ''' <summary>
    ''' Handed to the progress dialog factory in exportToGoogle; exportLayermd polls its Continue
    ''' method once per feature to detect a cancel request.
    ''' </summary>
    Private pTrackCancel As ITrackCancel = New CancelTrackerClass
    ''' <summary>
    ''' Created inside exportToGoogle and cast to a step progressor in exportLayermd, so
    ''' exportLayermd can only run after exportToGoogle has built it.
    ''' </summary>
    Private pProgDialog As IProgressDialog2
    ''' <summary>
    ''' Holds the last answer from pTrackCancel.Continue. False ends the feature loop of the current
    ''' layer only, because the layer loop in exportToGoogle does not read it.
    ''' </summary>
    Private bContinue As Boolean = True
    ''' <summary>
    ''' Set once from KeyTable.ff in the constructor. When False, exportLayermd stops each layer
    ''' after a fixed number of features.
    ''' </summary>
    Private bIsRegistered As Boolean
    ''' <summary>
    ''' Becomes True after the feature-limit message has been shown, so later layers that hit the
    ''' same limit stop without showing it again.
    ''' </summary>
    Private bSuppressMSGs As Boolean = False
    Private labelProgressCount As Integer = 0

#Region "Constructor"

    ''' <summary>
    ''' Builds the fixed output coordinate system, loads the layer list and fills the symbol list
    ''' and grid sizes. When getLayers yields no layers, the constructor shows a message, closes the
    ''' form and skips all the remaining setup.
    ''' </summary>
    Public Sub New()
        ' DoEvents lets pending window messages of the host be processed before the form's
        ' controls are created.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim pGeoLayerCln As Collection
        Dim pGCS As IGeographicCoordinateSystem

        ' Create the coordinate system we will always export to.
        Dim pSpatialRefEnv As SpatialReferenceEnvironment = New SpatialReferenceEnvironment
        ' the Coordinate system is WGS84 in Degrees
        pGCS = CType(pSpatialRefEnv, ISpatialReferenceFactory).CreateGeographicCoordinateSystem(CInt(esriSRGeoCSType.esriSRGeoCS_WGS1984))
        ' The WGS84 geographic system is kept in spGCS for the whole dialog. getLayers compares
        ' each layer's factory code with it, and NativeMethods.Placemark receives it for every
        ' feature.
        spGCS = CType(pGCS, ISpatialReference2)
        ' The false origin -180, -90 with 1,000,000 units per degree covers the whole globe and
        ' stores coordinates at a resolution of 0.000001 degree.
        spGCS.SetFalseOriginAndUnits(-180, -90, 1000000)

        pGeoLayerCln = New Collection
        ' The empty collection made on the previous line is replaced at once. getLayers returns
        ' Nothing for an empty map, an invalid layer or any exception. It returns a possibly empty
        ' collection when it finishes, or when it meets a layer with no usable spatial reference.
        pGeoLayerCln = Me.getLayers(ResourceLoader.ane(111004))

        ' Nothing and an empty collection lead to the same message; either way the form closes and
        ' Exit Sub leaves styleLookup, the symbol list and the grid widths unset.
        If pGeoLayerCln Is Nothing Then
            Dim userResp As MsgBoxResult = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        ElseIf pGeoLayerCln.Count = 0 Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        ' Each key is a symbol name offered in SymbolListView and written into the grid; getLayers
        ' uses two of these keys as default symbols (points and other shapes).
        styleLookup.Add(ResourceLoader.ane(76191), ResourceLoader.ane(76208))
        styleLookup.Add(ResourceLoader.ane(76335), ResourceLoader.ane(76352))
        styleLookup.Add(ResourceLoader.ane(76479), ResourceLoader.ane(76494))
        styleLookup.Add(ResourceLoader.ane(76613), ResourceLoader.ane(76624))
        styleLookup.Add(ResourceLoader.ane(60890), ResourceLoader.ane(76729))
        styleLookup.Add(ResourceLoader.ane(9171), ResourceLoader.ane(76836))
        styleLookup.Add(ResourceLoader.ane(60903), ResourceLoader.ane(76945))
        styleLookup.Add(ResourceLoader.ane(77056), ResourceLoader.ane(77065))
        styleLookup.Add(ResourceLoader.ane(77168), ResourceLoader.ane(77181))
        styleLookup.Add(ResourceLoader.ane(77294), ResourceLoader.ane(77303))
        styleLookup.Add(ResourceLoader.ane(77410), ResourceLoader.ane(77417))
        styleLookup.Add(ResourceLoader.ane(77532), ResourceLoader.ane(77547))

        ' Item t1 uses image 0, t2 image 1 and so on, so the image order in SymbolImageList must
        ' match the order of the items below.
        SymbolListView.SmallImageList = Me.SymbolImageList

        Dim t1 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(76191), 0)
        Dim t2 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(76335), 1)
        Dim t3 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(76479), 2)
        Dim t4 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(76613), 3)
        Dim t5 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(60890), 4)
        Dim t6 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(9171), 5)
        Dim t7 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(60903), 6)
        Dim t8 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(77056), 7)
        Dim t9 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(77168), 8)
        Dim t10 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(77294), 9)
        Dim t11 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(77410), 10)
        Dim t12 As New System.Windows.Forms.ListViewItem(ResourceLoader.ane(77532), 11)
        ' A width of -2 makes the ListView size the column to its header text.
        SymbolListView.Columns.Add(ResourceLoader.ane(242695), -2, HorizontalAlignment.Left)

        SymbolListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {t1, t2, t3, t4, t5, t6, t7, t8, t9, t10, t11, t12})

        ' scale the grid columns to the display
        OptionsGrid.Columns(0).Width = CInt(85.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(1).Width = CInt(85.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(2).Width = CInt(40.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(3).Width = CInt(40.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(4).Width = CInt(85.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(5).Width = CInt(40.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(6).Width = CInt(40.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(7).Width = CInt(30.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(8).Width = CInt(30.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(9).Width = CInt(85.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Columns(10).Width = CInt(40.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.RowTemplate.Height = CInt(18.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.ColumnHeadersHeight = CInt(20.0F * SharedDefinitions.DisplayScale)
        OptionsGrid.Refresh()

        ' Read once here and kept for the dialog's life; exportLayermd checks it for every
        ' feature.
        Me.bIsRegistered = KeyTable.ff()

        Me.FirstPage.HelpText = ResourceLoader.ane(242718)
        Me.HelpLabel.Text = ResourceLoader.ane(237940)
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's own help button.
    ''' </summary>
    Private Sub ExportToGoogleWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(236921))
        End Select
    End Sub

#End Region

    '******************************************************************************
    '   Dialog Behavior                                                     *
    '******************************************************************************

#Region "Wizard dialog behavior"

    '   When the wizard is loaded it will be resized
    Private Sub Wizard1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainWizard.Load

        ' These sizes are fixed pixel values and, unlike the grid columns, are not multiplied by
        ' the display scale.
        Me.MainWizard.Width = 680
        Me.MainWizard.pnlHelp.Width = 380
        Me.MainWizard.labTitle.Width = 360
        Me.MainWizard.labDescription.Width = 360

    End Sub


    Private Sub Wizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(236921))
    End Sub

    '   An event handler that allows the user to exit the dialog gracefully
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick

        Dim userResp As MsgBoxResult

        ' Closing happens only on Yes; No leaves every page and grid entry as it was.
        userResp = MsgBox(ResourceLoader.ane(203355), CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), ResourceLoader.ane(203440))

        If userResp = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    '   When the next button is clicked a check is done to see if the new page
    '       is the second page. If it is then the finish button is enabled
    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' The page passed with the event is compared by reference with SecondPage. FinishEnabled
        ' is then set on whatever page is current when the event fires.
        If sender Is Me.SecondPage Then

            enableFinish()

            'Making the wizard area look pretty.
            MainWizard.pnlHelp.Height = 50
            ' The help panel shrinks to 50 here and OnMoveBack restores it to 250, so the two
            ' heights have to be changed together.
            SecondPage.HelpText = ""
            SecondPage.Width = 670
            Me.OptionsGrid.Top = 10
            Me.OptionsGrid.Visible = True

        End If

    End Sub

    '   When the back button is clicked the help panel is restored
    Private Sub Wizard1_OnMoveBack(ByVal sender As WizardPage) Handles MainWizard.OnMoveBack

        ' Restores the help panel height that OnMoveNext reduced for the options grid.
        MainWizard.pnlHelp.Height = 250

    End Sub


    '   When the Finish button is clicked the export is executed
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Try
            'These variables obtain the initial values from the wizard.

            Dim dlgText As String = Me.Text
            Dim depName, depDesc, outFileName As String
            depName = Me.NameBox.Text
            depDesc = Me.DescriptionBox.Text
            outFileName = Me.txtResult.Text
            Dim outputRep As String = String.Empty
            ' Exactly one of four resource strings is passed as whichFeatures. exportToGoogle
            ' tests only three of them, so the AllOption value, or an empty string when no option
            ' is checked, both export every feature.
            If Me.AllOption.Checked Then
                outputRep = ResourceLoader.ane(80906)
            ElseIf Me.DefaultOption.Checked Then
                outputRep = ResourceLoader.ane(236952)
            ElseIf Me.SelectedOption.Checked Then
                outputRep = ResourceLoader.ane(236959)
            ElseIf Me.VisibleOption.Checked Then
                outputRep = ResourceLoader.ane(236966)
            End If

            ' Next is enabled only when this box is non-empty. Text that still fails CInt throws,
            ' and the Catch below shows a message and leaves the wizard open.
            Dim localVarPrec As Integer = CInt(Me.PrecisionBox.Text)

            Dim dlgResults As DialogResult
            Dim summaryMessage As String = String.Empty
            Dim opDlg As New ResultLogoForm
            Dim logged As Boolean
            opDlg.Text = dlgText

            ' The status messages go through DialogHelper.ShowMessage before and after the export;
            ' the third argument differs between the two kinds of call.
            logged = DialogHelper.ShowMessage(ResourceLoader.ane(155480), dlgText, True)

            ' LayerInformation goes in by reference and is updated in place with the settings read
            ' from the grid. A False result follows either exportToGoogle's own error message or
            ' its early exit on an invalid layer.
            Dim opSuccess As Boolean = Me.exportToGoogle(depName, depDesc, outFileName, outputRep, localVarPrec, Me.LayersTable, Me.LayerInformation)

            If opSuccess Then
                opDlg.ResultLabel.Text = ResourceLoader.ane(137087)
                logged = DialogHelper.ShowMessage(ResourceLoader.ane(54127), dlgText, True)
                logged = DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Else
                opDlg.ResultLabel.Text = ResourceLoader.ane(203690)
                DialogHelper.ShowMessage(ResourceLoader.ane(54021), dlgText, True)
                logged = DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If
            ' The result form opens at the wizard's top-left corner and shares the wizard's owner.
            ' The wizard is closed only after that modal form is dismissed, on success and on
            ' failure alike.
            opDlg.StartPosition = FormStartPosition.Manual
            opDlg.Left = Me.Left
            opDlg.Top = Me.Top
            opDlg.Owner = Me.Owner

            dlgResults = opDlg.ShowDialog()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any failure shows a message and leaves the wizard open. The Finally block still runs.
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            DialogHelper.ShowMessage(ResourceLoader.ane(62936) & ex.Message & NativeMethods.GetNewLine(), Me.Text, False)
            Exit Sub
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    '   These routines enable the Next button
    '   when all entries on the first page are completed.
    Private Sub NameBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameBox.TextChanged
        ' Each edit of a required box re-runs the Next check, so Next follows the fields as they
        ' are typed.
        enableOrDisableWizard()
    End Sub

    Private Sub DescriptionBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionBox.TextChanged
        enableOrDisableWizard()
    End Sub


    ''' <summary>
    ''' The chosen path goes into txtResult. OK with an empty file name clears it, and the following
    ''' check then disables Next.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Me.FileSaveDialog.Filter = ResourceLoader.ane(236973)
        Me.FileSaveDialog.Title = ResourceLoader.ane(237092)
        If Me.FileSaveDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Not Me.FileSaveDialog.FileName = String.Empty Then
                txtResult.Text = Me.FileSaveDialog.FileName
            Else
                txtResult.Text = String.Empty
            End If
        End If

        enableOrDisableWizard()

    End Sub


    '************************************************
    '   These routines restrict user input to acceptable values.
    Private Sub textCorrectPrec_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PrecisionBox.KeyPress
        Dim tempTextbox As TextBox = CType(sender, TextBox)
        ' A True result from NativeMethods.FilterIntegerKey marks the key as handled, so the
        ' character never reaches the precision box.
        e.Handled = NativeMethods.FilterIntegerKey(tempTextbox, e.KeyChar)
    End Sub


    Private Sub txtPrec_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrecisionBox.TextChanged
        enableOrDisableWizard()
    End Sub

#End Region

    ''' <summary>
    ''' Checks the four required boxes in a fixed order, and the first empty one disables Next. Only
    ''' emptiness is tested; whether the text is a valid number or path is left to the export. The
    ''' result is written to whichever page is current.
    ''' </summary>
    Private Sub enableOrDisableWizard()

        'The purpose of this routine is to disable Next if text entry is incomplete and renable it if
        '   it is complete.
        If Me.NameBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        ElseIf Me.DescriptionBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        ElseIf Me.PrecisionBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If


    End Sub

    Private Sub enableFinish()
        ' Once enabled, Finish stays enabled; nothing in the wizard turns it off again.
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Walks the map's feature layers and adds every visible one that is not yet in
    ''' LayerInformation. For each it builds a LayerSettings, a grid row and an entry in the
    ''' returned collection.
    ''' </summary>
    Private Function getLayers(ByVal filterType As String) As Collection

        Dim transDirection As Integer
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)

        Dim eFeatureLayerCln As ESRI.ArcGIS.Carto.IEnumLayer

        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, IMxDocument)

        pMap = pDoc.FocusMap

        Dim pNewColn As New Collection

        Try
            'no layers!
            If pMap.LayerCount = 0 Then
                ' An empty map returns Nothing rather than an empty collection; the constructor
                ' treats the two the same way.
                Return Nothing
            End If

            ' Find all the feature layers in the map...
            Dim uid As New ESRI.ArcGIS.esriSystem.UID
            uid.Value = ResourceLoader.ane(127241)
            ' The second argument makes the enumeration descend into group layers as well as
            ' top-level layers.
            eFeatureLayerCln = pMap.Layers(uid, True)
            eFeatureLayerCln.Reset()

            'Loop through the collection of feature layers and add each visible layer
            pFeatureLayer = CType(eFeatureLayerCln.Next, IFeatureLayer)
            Dim userResp As MsgBoxResult
            Dim layerInfo As NativeMethods.LayerSettings
            While Not pFeatureLayer Is Nothing
                ' Make sure the layer continues to be valid - it could have been removed...
                If Not pFeatureLayer.Valid() Then
                    ' One invalid layer aborts the whole scan with Nothing, discarding the
                    ' collection built so far; rows and settings already added stay in place.
                    userResp = MsgBox(ResourceLoader.ane(129546) & pFeatureLayer.Name & ResourceLoader.ane(129631), MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
                    Return Nothing
                End If


                If TypeOf pFeatureLayer Is IFeatureLayer Then
                    ' Check to see if the layer is usable and add it to the collection
                    If pFeatureLayer.Visible Then

                        'Creating a layer information object
                        layerInfo = New NativeMethods.LayerSettings
                        layerInfo.layerName = pFeatureLayer.Name

                        ' Only the four shape types listed get a layerType. Any other type leaves
                        ' it unset, and styleDictionary then adds no symbol entries for that
                        ' layer.
                        Select Case pFeatureLayer.FeatureClass.ShapeType
                            Case esriGeometryType.esriGeometryPolygon
                                layerInfo.layerType = ResourceLoader.ane(9171)
                            Case esriGeometryType.esriGeometryPolyline
                                layerInfo.layerType = ResourceLoader.ane(9338)
                            Case esriGeometryType.esriGeometryPoint
                                layerInfo.layerType = ResourceLoader.ane(16459)
                            Case esriGeometryType.esriGeometryMultipoint
                                layerInfo.layerType = ResourceLoader.ane(54208)
                        End Select

                        'The following block of code sets the transformation after the layer type has been obtained.
                        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
                        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
                        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference2

                        pFC = pFeatureLayer.FeatureClass
                        pGeoDataset = CType(pFC, IGeoDataset)
                        pSpatRef = CType(pGeoDataset.SpatialReference, ISpatialReference2)
                        layerInfo.spatialReference = pSpatRef

                        'A layer without a known spatial reference ends the layer scan
                        If pSpatRef Is Nothing Then
                            ' The rows and settings added for earlier layers stay in
                            ' LayerInformation and the grid. The constructor treats a non-empty
                            ' returned collection as success.
                            Return pNewColn
                        ElseIf TypeOf pSpatRef Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Then
                            Return pNewColn
                        ElseIf pSpatRef.FactoryCode = spGCS.FactoryCode Then
                            'the layer is already in GCS WGS84
                            layerInfo.transParam = Nothing
                            layerInfo.projectionType = ResourceLoader.ane(75630)
                        ElseIf NativeMethods.CanProject(pSpatRef, spGCS) = False Then
                            'try a direct conversion to WGS84
                            layerInfo.transParam = NativeMethods.TransformationAttributes(pSpatRef, spGCS, transDirection)
                            ' transDirection is copied into the settings right after
                            ' TransformationAttributes fills it, and Placemark receives the whole
                            ' settings object later.
                            layerInfo.projectionType = ResourceLoader.ane(75694)
                            layerInfo.transDirection = transDirection
                        Else
                            'no need for a conversion of the features to WGS1984
                            layerInfo.transParam = Nothing
                            layerInfo.projectionType = ResourceLoader.ane(75404)
                        End If

                        'Populating the datasets.

                        Dim dr As DataRow = Me.LayerDataset.Tables(0).NewRow

                        ' Columns are addressed by resource names that must match the LayerDataset
                        ' schema; exportToGoogle reads the same names back from the grid table.
                        dr(ResourceLoader.ane(234858)) = pFeatureLayer.Name
                        dr(ResourceLoader.ane(234869)) = getTitleField(pFC)
                        dr(ResourceLoader.ane(234880)) = 0

                        Dim pShapeFieldName As String
                        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
                        Dim pFieldID As Integer
                        Dim pField As ESRI.ArcGIS.Geodatabase.IField
                        Dim pGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
                        pShapeFieldName = pFC.ShapeFieldName
                        pFields = pFC.Fields
                        pFieldID = pFields.FindField(pShapeFieldName)
                        pField = pFields.Field(pFieldID)

                        ' Get the field's geometryDef object
                        pGeometryDef = pField.GeometryDef
                        ' A layer with Z values gets the same resource string as its z source and
                        ' z value. Without Z, all three height cells get the resource string that
                        ' the grid and the export treat as the no-height setting.
                        If pGeometryDef.HasZ Then
                            layerInfo.hasZ = True
                            dr(ResourceLoader.ane(234904)) = ResourceLoader.ane(55207)
                            dr(ResourceLoader.ane(234915)) = ResourceLoader.ane(55207)
                            dr(ResourceLoader.ane(234941)) = ResourceLoader.ane(170660)
                            dr(ResourceLoader.ane(234958)) = False
                        Else
                            layerInfo.hasZ = False
                            dr(ResourceLoader.ane(234904)) = ResourceLoader.ane(130108)
                            dr(ResourceLoader.ane(234915)) = ResourceLoader.ane(130108)
                            dr(ResourceLoader.ane(234941)) = ResourceLoader.ane(130108)
                            dr(ResourceLoader.ane(234958)) = False
                        End If


                        'Populating the field lists
                        layerInfo.layerFields = New List(Of String)
                        layerInfo.numFields = New List(Of String)
                        ' Blob and geometry fields are never offered. A field also counts as
                        ' numeric when its type value is below esriFieldTypeString: small integer,
                        ' integer, single and double.
                        For fNamePoint As Integer = 0 To pFields.FieldCount - 1
                            pField = pFields.Field(fNamePoint)
                            If Not pField.Type = esriFieldType.esriFieldTypeBlob And Not pField.Type = esriFieldType.esriFieldTypeGeometry Then
                                layerInfo.layerFields.Add(pField.Name)
                                If pField.Type < esriFieldType.esriFieldTypeString Then
                                    layerInfo.numFields.Add(pField.Name)
                                End If
                            End If
                        Next
                        dr(ResourceLoader.ane(234928)) = ResourceLoader.ane(55435)
                        ' 0.8 is the default scale, the same value CellClick restores when the
                        ' cell is blank or not numeric.
                        dr(ResourceLoader.ane(234986)) = 0.8
                        ' Points and other shapes get different default symbols, both keys of
                        ' styleLookup. The label flag starts True for every layer.
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                            dr(ResourceLoader.ane(234973)) = ResourceLoader.ane(76191)
                            dr(ResourceLoader.ane(9147)) = True
                        Else
                            dr(ResourceLoader.ane(234973)) = ResourceLoader.ane(77294)
                            dr(ResourceLoader.ane(9147)) = True
                        End If

                        ' Names are the keys, so when two visible layers share a name only the
                        ' first gets a row and settings; the later ones are skipped without a
                        ' message.
                        If Me.LayerInformation.Contains(pFeatureLayer.Name) = False Then
                            pNewColn.Add(pFeatureLayer.Name, pFeatureLayer.Name)
                            Me.LayerDataset.Tables(0).Rows.Add(dr)
                            'Adding to global class variable
                            LayerInformation.Add(layerInfo, layerInfo.layerName)

                        End If
                    End If
                End If
                pFeatureLayer = CType(eFeatureLayerCln.Next, IFeatureLayer)
            End While
            Return pNewColn
        Catch
            Return Nothing
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Function

    ''' <summary>
    ''' Writes the whole export and returns True on success. It shows its own message and returns
    ''' False on any exception, and it also returns False silently through Exit Function when a
    ''' layer is invalid. ByRef LayerInfoColn is the same collection as LayerInformation at the only
    ''' call site.
    ''' </summary>
    Private Function exportToGoogle(ByVal vtName As String _
                                       , ByVal vtDescription As String _
                                       , ByVal outFileName As String _
                                       , ByVal whichFeatures As String _
                                       , ByVal localPrecision As Integer _
                                       , ByRef vtTable As DataTable _
                                       , ByRef LayerInfoColn As Collection) As Boolean

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim outputFile As String
        Dim tempFolder As String
        Dim fWriter As System.Xml.XmlTextWriter = Nothing

        ' Start time for the elapsed-seconds line printed to the debug output at the end.
        Dim t As Double = DateAndTime.Timer
        tempFolder = String.Empty
        Try
            ' The upper-cased last three characters decide the mode. When they equal resource
            ' 171895, the XML goes to a fresh temporary folder and is zipped into outFileName;
            ' otherwise it is written to outFileName directly.
            Dim locExt As String = UCase(Strings.Right(outFileName, 3))
            If locExt = ResourceLoader.ane(171895) Then
                Dim tempRoot As String = TempPathResolver.GetTempPath()

                Dim fInfo As System.IO.FileInfo = AppServices.ComputerInstance.FileSystem.GetFileInfo(outFileName)
                ' Len - 4 drops a dot and a three-character extension, so a file named roads.xyz
                ' gives a folder named roads under the temp root.
                tempFolder = tempRoot & ResourceLoader.ane(66599) & Strings.Left(fInfo.Name, Len(fInfo.Name) - 4)

                ' make sure the temporary folder doesn't already exist with that name
                Dim cnt As Integer = 1
                ' When roads already exists the loop tries roads1, roads2 and so on, and creates
                ' the first name that is free. The folder therefore never holds leftovers from an
                ' earlier export.
                If AppServices.ComputerInstance.FileSystem.DirectoryExists(tempFolder) Then
                    Dim tFile As String = tempFolder & cnt.ToString

                    While AppServices.ComputerInstance.FileSystem.DirectoryExists(tFile)
                        cnt = cnt + 1
                        tFile = tempFolder & cnt.ToString
                    End While

                    AppServices.ComputerInstance.FileSystem.CreateDirectory(tFile)
                    tempFolder = tFile
                Else
                    AppServices.ComputerInstance.FileSystem.CreateDirectory(tempFolder)
                End If

                ' The XML file inside the temporary folder has a fixed name taken from the
                ' resources.
                outputFile = tempFolder & ResourceLoader.ane(171902)
            Else
                outputFile = outFileName
            End If

            'Create the progress panel
            pTrackCancel.CheckTime = 10
            Dim pOperationProgressFactory As IProgressDialogFactory = New ProgressDialogFactoryClass
            ' Passing 0 as the window handle creates the progress dialog without a parent window.
            pProgDialog = CType(pOperationProgressFactory.Create(pTrackCancel, 0), IProgressDialog2)

            'set some properties of the progress dialog
            Dim strtitle As String = ResourceLoader.ane(237131)
            With pProgDialog
                .CancelEnabled = True
                .Title = strtitle
                .Description = ResourceLoader.ane(237206)
                .Animation = ESRI.ArcGIS.Framework.esriProgressAnimationTypes.esriProgressSpiral
            End With

            ' Opening the writer creates or overwrites outputFile. A failure here goes to the
            ' Catch, and Finally still removes the temporary folder.
            fWriter = New System.Xml.XmlTextWriter(outputFile, System.Text.Encoding.UTF8)
            fWriter.Formatting = System.Xml.Formatting.Indented

            fWriter.WriteStartDocument()
            ' Two elements are opened here and closed by the two WriteEndElement calls after the
            ' feature pass. Every element opened in between must be closed by then, or the
            ' document nests wrongly.
            fWriter.WriteStartElement(ResourceLoader.ane(172000))
            fWriter.WriteAttributeString(ResourceLoader.ane(172007), ResourceLoader.ane(172018))
            fWriter.WriteStartElement(ResourceLoader.ane(172079))

            fWriter.WriteElementString(ResourceLoader.ane(75621), vtName)
            fWriter.WriteElementString(ResourceLoader.ane(172123), ResourceLoader.ane(53375))

            fWriter.WriteElementString(ResourceLoader.ane(172132), vtDescription & ResourceLoader.ane(237239))
            pProgDialog.Description = ResourceLoader.ane(237296)

            Dim pLayerInformation As NativeMethods.LayerSettings

            ' The first of three passes over the grid rows, in grid order. The style dictionary
            ' computed here is stored back into the collection, and the later two passes read it
            ' from there.
            For Each rw As System.Data.DataRow In vtTable.Rows

                Dim vLName As String = rw(ResourceLoader.ane(234858)).ToString
                pFLayer = LayerLookup.GrabLayer(vLName)

                ' Each row's cells are converted with CInt, CStr, CDbl and CBool; a cell that
                ' cannot be converted throws and ends the export with False.
                pLayerInformation = CType(LayerInfoColn(vLName), NativeMethods.LayerSettings)
                pLayerInformation.layerFC = pFLayer.FeatureClass
                pLayerInformation.layerNameField = CStr(rw(ResourceLoader.ane(234869)))
                pLayerInformation.layerTransparency = CInt(rw(ResourceLoader.ane(234880)))
                pLayerInformation.layerZFrom = CStr(rw(ResourceLoader.ane(234904)))
                pLayerInformation.layerZValue = CStr(rw(ResourceLoader.ane(234915)))
                pLayerInformation.layerZUnits = CStr(rw(ResourceLoader.ane(234928)))
                pLayerInformation.settingAltitude = CStr(rw(ResourceLoader.ane(234941)))
                pLayerInformation.bExtrude = CBool(rw(ResourceLoader.ane(234958)))
                pLayerInformation.bLabel = CBool(rw(ResourceLoader.ane(9147)))
                pLayerInformation.labelSymbol = CStr(rw(ResourceLoader.ane(234973)))
                pLayerInformation.labelScale = CDbl(rw(ResourceLoader.ane(234986)))

                ' Exit Function returns the default False without any message; Finally still hides
                ' the progress dialog, closes the writer and removes the temporary folder.
                If Not pFLayer.Valid() Then
                    Dim userResp As MsgBoxResult = MsgBox(ResourceLoader.ane(129546) & pFLayer.Name & ResourceLoader.ane(129631), MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
                    Exit Function
                End If

                If TypeOf pFLayer Is IFeatureLayer Then
                    ' Check to see if the layer is usable

                    pLayerInformation.styleDictionary = styleDictionary(pFLayer, _
                                                                              pLayerInformation.layerType, _
                                                                              pLayerInformation.layerTransparency)

                    ' Writes this layer's style elements, mapping symbol names through
                    ' styleLookup.
                    NativeMethods.KmlStyles(pLayerInformation, fWriter, Me.styleLookup)

                End If

                ' Removing and re-adding under the same key writes the updated settings back, so
                ' passes two and three see the style dictionary and the grid values. Lookups are
                ' by key, so the changed order of the collection does not matter.
                LayerInfoColn.Remove(vLName)
                Me.LayerInformation.Add(pLayerInformation, vLName)
            Next

            pProgDialog.Description = ResourceLoader.ane(237335)

            ' The second pass writes group elements for every layer, after all styles and before
            ' any feature.
            For Each rw As System.Data.DataRow In vtTable.Rows

                Dim vLName As String = rw(ResourceLoader.ane(234858)).ToString
                pFLayer = LayerLookup.GrabLayer(vLName)
                pLayerInformation = CType(LayerInfoColn(vLName), NativeMethods.LayerSettings)

                'create the style settings of the kml file
                NativeMethods.KmlGroups(pLayerInformation, fWriter)

            Next

            'Progress dialog showing current layer name being exported.
            For Each rw As System.Data.DataRow In vtTable.Rows
                Dim vLName As String = rw(ResourceLoader.ane(234858)).ToString
                pFLayer = LayerLookup.GrabLayer(vLName)

                pLayerInformation = CType(LayerInfoColn(vLName), NativeMethods.LayerSettings)
                pProgDialog.Description = ResourceLoader.ane(237390) & vLName

                Dim pQryFilter As IQueryFilter = Nothing
                Dim selSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
                Dim lngFeatCnt As Integer

                ' The DefinitionOption value applies the layer's definition query as the where
                ' clause and counts through the feature class. The SelectedOption value uses the
                ' current selection. The VisibleOption value selects what intersects the map's
                ' current extent. Any other value counts every feature.
                If whichFeatures = ResourceLoader.ane(236952) Then
                    Dim defQuery As String
                    Dim pFeatDef As IFeatureLayerDefinition
                    pFeatDef = CType(pFLayer, IFeatureLayerDefinition)
                    defQuery = pFeatDef.DefinitionExpression
                    pQryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                    pQryFilter.WhereClause = defQuery

                    selSet = Nothing
                    lngFeatCnt = pLayerInformation.layerFC.FeatureCount(pQryFilter)
                ElseIf whichFeatures = ResourceLoader.ane(236959) Then
                    Dim pFeatSelect As ESRI.ArcGIS.Carto.IFeatureSelection

                    pFeatSelect = CType(pFLayer, IFeatureSelection)
                    selSet = pFeatSelect.SelectionSet
                    lngFeatCnt = selSet.Count
                ElseIf whichFeatures = ResourceLoader.ane(236966) Then
                    Dim pFeatSelect As ESRI.ArcGIS.Carto.IFeatureSelection
                    Dim pActView As ESRI.ArcGIS.Carto.IActiveView
                    Dim windowExt As IEnvelope
                    Dim pSpatFil As ISpatialFilter

                    pFeatSelect = CType(pFLayer, IFeatureSelection)
                    pActView = CType(pMap, IActiveView)
                    windowExt = pActView.Extent
                    pSpatFil = New SpatialFilter
                    pSpatFil.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                    pSpatFil.Geometry = CType(windowExt, IGeometry)
                    ' The new selection replaces the layer's existing one in the map and remains
                    ' after the export.
                    pFeatSelect.SelectFeatures(CType(pSpatFil, IQueryFilter), esriSelectionResultEnum.esriSelectionResultNew, False)

                    pFeatSelect.SelectionChanged()
                    selSet = pFeatSelect.SelectionSet
                    lngFeatCnt = selSet.Count
                Else
                    pQryFilter = Nothing
                    selSet = Nothing
                    lngFeatCnt = pLayerInformation.layerFC.FeatureCount(Nothing)
                End If

                ' A layer with no features shows a message and gets no folder at all in the
                ' document.
                If lngFeatCnt = 0 Then
                    Dim msg As String = ResourceLoader.ane(237423)
                    Dim Info As String = ResourceLoader.ane(237490)
                    DialogHelper.ShowMessage(msg, Info, False)
                Else
                    'Depending on the renderer type, a plain or a sorted cursor is used.
                    Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
                    ' The header entry is split on the separator, and part 0 names the renderer
                    ' kind. If the dictionary has no header, as after a unique-value renderer with
                    ' several fields or an unsupported renderer, the lookup throws and the export
                    ' returns False.
                    Dim sType As String = Split(pLayerInformation.styleDictionary(ResourceLoader.ane(75361)), ResourceLoader.ane(63065), -1, CompareMethod.Binary)(0)
                    If sType = ResourceLoader.ane(75404) Then

                        If whichFeatures = ResourceLoader.ane(236959) Or whichFeatures = ResourceLoader.ane(236966) Then

                            'Getting the selected records
                            Dim selCursor As ESRI.ArcGIS.Geodatabase.ICursor = Nothing
                            ' pQryFilter is Nothing in both selection modes, so the cursor returns
                            ' the whole selection set.
                            selSet.Search(pQryFilter, False, selCursor)
                            pFCursor = CType(selCursor, ESRI.ArcGIS.Geodatabase.IFeatureCursor)

                        Else
                            'Obtaining a Search Cursor
                            pFCursor = pLayerInformation.layerFC.Search(pQryFilter, False)

                        End If

                    Else
                        ' Part 1 of the header is the sort field. A unique-value header always
                        ' sorts ascending; any other header uses part 3 as the direction, where 1
                        ' is ascending. A class-break header written with sort order 0 therefore
                        ' sorts descending.
                        Dim sortField As String = Split(pLayerInformation.styleDictionary(ResourceLoader.ane(75361)), ResourceLoader.ane(63065), -1, CompareMethod.Binary)(1)
                        Dim sortOrder As Integer
                        Select Case sType
                            Case ResourceLoader.ane(75380)
                                sortOrder = 1
                            Case Else
                                sortOrder = CInt(Split(pLayerInformation.styleDictionary(ResourceLoader.ane(75361)), ResourceLoader.ane(63065), -1, CompareMethod.Binary)(3))
                        End Select
                        pFCursor = makeSortedCursor(pLayerInformation.layerFC, sortField, sortOrder, whichFeatures, selSet, pQryFilter)
                    End If

                    ' Worked case: z source 237521 with z value 25, altitude 170677 and extrusion
                    ' on gives zOffset 25, the altitude string 172227, altZMode 53375 and altMode
                    ' left at 74199.
                    Dim zOffset As Double = 0
                    Dim altitude As String = String.Empty
                    Dim altZMode As String = ResourceLoader.ane(74199)
                    Dim altMode As String = ResourceLoader.ane(74199)
                    ' Only the typed-value z source uses column 4 as a number; CDbl throws on
                    ' text, which ends the export with False.
                    If pLayerInformation.layerZFrom = ResourceLoader.ane(237521) Then
                        zOffset = CDbl(pLayerInformation.layerZValue)
                    End If
                    ' Any real z source picks one of two altitude strings, and extrusion changes
                    ' only altZMode. An unrecognised altitude setting, or no z source at all,
                    ' falls back to 172260 with altMode 53375.
                    If Not pLayerInformation.layerZFrom = ResourceLoader.ane(130108) Then
                        If pLayerInformation.settingAltitude = ResourceLoader.ane(170660) Then
                            altitude = ResourceLoader.ane(172210)
                            If pLayerInformation.bExtrude = True Then
                                altZMode = ResourceLoader.ane(53375)
                            End If
                        ElseIf pLayerInformation.settingAltitude = ResourceLoader.ane(170677) Then
                            altitude = ResourceLoader.ane(172227)
                            If pLayerInformation.bExtrude = True Then
                                altZMode = ResourceLoader.ane(53375)
                            End If
                        Else
                            altitude = ResourceLoader.ane(172260)
                            altMode = ResourceLoader.ane(53375)
                        End If
                    Else
                        altitude = ResourceLoader.ane(172260)
                        altMode = ResourceLoader.ane(53375)
                    End If


                    Dim dictLabels As New Collection
                    exportLayermd(pLayerInformation, pFCursor, lngFeatCnt, fWriter, localPrecision _
                                  , zOffset, altitude, altZMode, altMode, dictLabels)

                End If

            Next
            ' The dialog is hidden here and again in Finally; the second call also covers the
            ' error paths.
            pProgDialog.HideDialog()

            Dim s1 As Double = DateAndTime.Timer
            Debug.Print(ResourceLoader.ane(237532))
            Debug.Print(ResourceLoader.ane(237561) & (s1 - t).ToString)

            ' These close the two elements opened right after WriteStartDocument.
            fWriter.WriteEndElement()
            fWriter.WriteEndElement()

            fWriter.Flush()
            fWriter.Close()

            If locExt = ResourceLoader.ane(171895) Then
                Dim zArchiver As IZipArchive
                zArchiver = New ZipArchive
                ' The archive holds the single XML file. The temporary folder is then deleted
                ' here, and Finally deletes it too if an exception stopped the export first.
                zArchiver.CreateArchive(outFileName)
                zArchiver.AddFile(outputFile)
                zArchiver.CloseArchive()

                'Now remove temp folder
                AppServices.ComputerInstance.FileSystem.DeleteDirectory(tempFolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

            End If

            Return True

        Catch ex As Exception
            ' Me.Name is saved and restored around the message, so the form keeps its name.
            Dim zipStatus As String = ResourceLoader.ane(54021) & ex.Message
            Dim locName As String = Me.Name
            DialogHelper.ShowMessage(zipStatus, locName, True)
            Me.Name = locName
            Return False
        Finally
            ' Finally runs after Return True, Return False and Exit Function, so the writer is
            ' closed and the temporary folder removed on every path.
            If pProgDialog IsNot Nothing Then pProgDialog.HideDialog()
            If fWriter IsNot Nothing Then fWriter.Close()
            If tempFolder <> String.Empty AndAlso AppServices.ComputerInstance.FileSystem.DirectoryExists(tempFolder) Then
                AppServices.ComputerInstance.FileSystem.DeleteDirectory(tempFolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Returns a dictionary keyed by class label with a symbol string per key. The header entry
    ''' names the renderer kind and, for unique-value and class-break renderers, the field. Symbol
    ''' strings join a fill colour, an outline colour and a size or width with the separator;
    ''' class-break values also carry sort order, minimum and maximum.
    ''' </summary>
    Private Function styleDictionary(ByVal pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer, _
                                 ByVal sType As String, _
                                 ByVal transp As Double) As Dictionary(Of String, String)

        Dim pDictionary As New Dictionary(Of String, String)
        Dim judgementDictionary As New Dictionary(Of String, String)

        Try
            Dim pGeoFeatureLayer As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            pGeoFeatureLayer = CType(pFeatureLayer, IGeoFeatureLayer)
            Dim pFRenderer As ESRI.ArcGIS.Carto.IFeatureRenderer
            pFRenderer = pGeoFeatureLayer.Renderer
            Dim pLegendInfo As ESRI.ArcGIS.Carto.ILegendInfo
            pLegendInfo = CType(pFRenderer, ILegendInfo)

            If TypeOf pFRenderer Is ESRI.ArcGIS.Carto.IUniqueValueRenderer Then

                Dim pUniqRenderer As ESRI.ArcGIS.Carto.IUniqueValueRenderer
                Dim pSym As ESRI.ArcGIS.Display.ISymbol
                pUniqRenderer = CType(pFRenderer, IUniqueValueRenderer)
                ' With more than one field only a message is shown, and the empty dictionary is
                ' returned without a header entry.
                If pUniqRenderer.FieldCount > 1 Then
                    'set error message and cancel
                    pUniqRenderer = Nothing
                    Dim msg As String = ResourceLoader.ane(237594)
                    Dim Info As String = ResourceLoader.ane(237665)
                    Dim logged As Boolean = DialogHelper.ShowMessage(msg, Info, False)
                Else
                    'create the label
                    '   first the attribute
                    Dim labelName As String

                    labelName = pUniqRenderer.Field(0)
                    pDictionary.Add(ResourceLoader.ane(75361), ResourceLoader.ane(237708) & labelName)

                    Dim pLabelName As String

                    pLabelName = pUniqRenderer.DefaultLabel
                    pSym = pUniqRenderer.DefaultSymbol

                    ' The default symbol is filed under a fixed resource key rather than its own
                    ' label; getLabel falls back to that same key when a value matches none of the
                    ' entries.
                    pLabelName = ResourceLoader.ane(237723)

                    If sType = ResourceLoader.ane(16459) Then

                        Dim pMarkerSym As ESRI.ArcGIS.Display.IMarkerSymbol
                        Dim pColor As String
                        Dim pSize As String
                        pMarkerSym = CType(pSym, ESRI.ArcGIS.Display.IMarkerSymbol)
                        pColor = NativeMethods.ColorToHex(pMarkerSym.Color, transp)
                        ' Marker size is divided by 12 and turned into text with the current
                        ' culture. A size of 18 gives 1.5, written with the culture's decimal
                        ' sign.
                        pSize = CStr(pMarkerSym.Size / 12)
                        pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & pSize)
                    ElseIf sType = ResourceLoader.ane(9338) Then
                        'lineSymbol
                        Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                        Dim pColor As String
                        Dim lineWidth As String
                        pLineSym = CType(pSym, ESRI.ArcGIS.Display.ILineSymbol)
                        pColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                        lineWidth = pLineSym.Width.ToString
                        pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & lineWidth)
                    ElseIf sType = ResourceLoader.ane(9171) Then
                        'polygon
                        Dim pFillSym As ESRI.ArcGIS.Display.IFillSymbol
                        Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                        Dim pColor As String
                        Dim plColor As String
                        Dim plWidth As String

                        pFillSym = CType(pSym, ESRI.ArcGIS.Display.IFillSymbol)

                        pColor = NativeMethods.ColorToHex(pFillSym.Color, transp)
                        pLineSym = pFillSym.Outline
                        plColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                        plWidth = pLineSym.Width.ToString
                        pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & plColor & ResourceLoader.ane(63065) & plWidth)

                    End If

                    Dim intVCt As Integer
                    ' One entry per renderer value, keyed by the value text. A value equal to an
                    ' existing key, such as the header key or the default key, makes Add throw;
                    ' the Catch then shows a message and returns Nothing.
                    For intVCt = 0 To pUniqRenderer.ValueCount - 1
                        pLabelName = pUniqRenderer.Value(intVCt)
                        pSym = pUniqRenderer.Symbol(pLabelName)
                        If sType = ResourceLoader.ane(16459) Then
                            Dim pMarkerSym As ESRI.ArcGIS.Display.IMarkerSymbol
                            Dim pColor As String
                            Dim pSize As String
                            pMarkerSym = CType(pSym, ESRI.ArcGIS.Display.IMarkerSymbol)
                            pColor = NativeMethods.ColorToHex(pMarkerSym.Color, transp)
                            pSize = CStr(pMarkerSym.Size / 12)
                            pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & pSize)

                        ElseIf sType = ResourceLoader.ane(9338) Then
                            'lineSymbol
                            Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                            Dim pColor As String
                            Dim lineWidth As String
                            pLineSym = CType(pSym, ESRI.ArcGIS.Display.ILineSymbol)
                            pColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                            lineWidth = pLineSym.Width.ToString
                            pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & lineWidth)

                        ElseIf sType = ResourceLoader.ane(9171) Then
                            Dim pFillSym As ESRI.ArcGIS.Display.IFillSymbol
                            Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                            Dim pColor As String
                            Dim plColor As String
                            Dim plWidth As String
                            pFillSym = CType(pSym, ESRI.ArcGIS.Display.IFillSymbol)

                            pColor = NativeMethods.ColorToHex(pFillSym.Color, transp)
                            pLineSym = pFillSym.Outline
                            plColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                            plWidth = pLineSym.Width.ToString

                            pDictionary.Add(pLabelName, pColor & ResourceLoader.ane(63065) & plColor & ResourceLoader.ane(63065) & plWidth)

                        End If
                    Next
                End If

            ElseIf TypeOf pFRenderer Is ESRI.ArcGIS.Carto.IClassBreaksRenderer Then
                Dim pClassRenderer As ESRI.ArcGIS.Carto.IClassBreaksRenderer
                Dim pSym As ESRI.ArcGIS.Display.ISymbol
                Dim labelName As String
                pClassRenderer = CType(pFRenderer, IClassBreaksRenderer)
                ' A blank normalization field is replaced by resource 237756, which getLabel reads
                ' as no normalization.
                labelName = pClassRenderer.NormField
                If Len(Trim(labelName)) = 0 Then
                    labelName = ResourceLoader.ane(237756)
                End If

                Dim fieldName As String = pClassRenderer.Field
                Dim maximum As Double
                ' Each break's upper value becomes the next class's minimum. With a minimum of 0
                ' and breaks at 10 and 20, the classes span 0 to 10 and 10 to 20.
                Dim minimum As Double = pClassRenderer.MinimumBreak
                Dim Sort As Boolean = pClassRenderer.SortClassesAscending
                Dim sortOrder As Integer

                If Sort = True Then
                    sortOrder = 1
                Else
                    sortOrder = 0
                End If
                pDictionary.Add(ResourceLoader.ane(75361), ResourceLoader.ane(237771) & fieldName & ResourceLoader.ane(63065) & labelName & ResourceLoader.ane(63065) & sortOrder)


                Dim breakI As Integer
                Dim labelNoSpaces As String

                For breakI = 0 To pClassRenderer.BreakCount - 1
                    maximum = pClassRenderer.Break(breakI)
                    ' The label with the separator removed becomes the key. A later break whose
                    ' stripped label repeats is skipped without moving the minimum, so labels A,
                    ' A, B at breaks 10, 20, 30 give A from 0 to 10 and B from 10 to 30.
                    labelNoSpaces = Replace(pClassRenderer.Label(breakI), ResourceLoader.ane(63065), "")
                    If Not judgementDictionary.ContainsKey(labelNoSpaces) Then
                        judgementDictionary.Add(labelNoSpaces, ResourceLoader.ane(53375))
                        ' After the three symbol parts are put in front, part 3 is the sort order,
                        ' part 4 the minimum and part 5 the maximum. Those are the indexes
                        ' getLabel reads back with CDbl, in the same culture.
                        Dim pTempString As String = sortOrder & ResourceLoader.ane(63065) & minimum & ResourceLoader.ane(63065) & maximum
                        pSym = pClassRenderer.Symbol(breakI)
                        If sType = ResourceLoader.ane(16459) Then
                            Dim pMarkerSym As ESRI.ArcGIS.Display.IMarkerSymbol
                            Dim pColor As String
                            Dim pSize As String
                            pMarkerSym = CType(pSym, ESRI.ArcGIS.Display.IMarkerSymbol)
                            pColor = NativeMethods.ColorToHex(pMarkerSym.Color, transp)
                            pSize = CStr(pMarkerSym.Size / 12)
                            pTempString = pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & pSize & ResourceLoader.ane(63065) & pTempString
                        ElseIf sType = ResourceLoader.ane(9338) Then
                            Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                            Dim pColor As String
                            Dim lineWidth As String
                            pLineSym = CType(pSym, ESRI.ArcGIS.Display.ILineSymbol)
                            pColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                            lineWidth = pLineSym.Width.ToString

                            pTempString = pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & lineWidth & ResourceLoader.ane(63065) & pTempString
                        ElseIf sType = ResourceLoader.ane(9171) Then
                            Dim pFillSym As ESRI.ArcGIS.Display.IFillSymbol
                            Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                            Dim pColor As String
                            Dim plColor As String
                            Dim plWidth As String

                            pFillSym = CType(pSym, ESRI.ArcGIS.Display.IFillSymbol)

                            pColor = NativeMethods.ColorToHex(pFillSym.Color, transp)
                            pLineSym = pFillSym.Outline
                            plColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                            plWidth = pLineSym.Width.ToString
                            pTempString = pColor & ResourceLoader.ane(63065) & plColor & ResourceLoader.ane(63065) & plWidth & ResourceLoader.ane(63065) & pTempString
                        End If
                        pDictionary.Add(labelNoSpaces, pTempString)
                        minimum = maximum
                    End If
                Next

            ElseIf TypeOf pFRenderer Is ESRI.ArcGIS.Carto.ISimpleRenderer Then
                Dim pSimpRenderer As ESRI.ArcGIS.Carto.ISimpleRenderer
                Dim pSym As ESRI.ArcGIS.Display.ISymbol
                pSimpRenderer = CType(pFRenderer, ISimpleRenderer)
                pSym = pSimpRenderer.Symbol
                ' For a simple renderer the header and the single symbol entry share key 75404,
                ' and that kind is what exportToGoogle and exportLayermd test for the unsorted,
                ' unclassed path.
                pDictionary.Add(ResourceLoader.ane(75361), ResourceLoader.ane(75404))
                If sType = ResourceLoader.ane(16459) Then
                    Dim pMarkerSym As ESRI.ArcGIS.Display.IMarkerSymbol
                    Dim pColor As String
                    Dim pSize As String
                    pMarkerSym = CType(pSym, ESRI.ArcGIS.Display.IMarkerSymbol)
                    pColor = NativeMethods.ColorToHex(pMarkerSym.Color, transp)
                    pSize = CStr(pMarkerSym.Size / 12)
                    pDictionary.Add(ResourceLoader.ane(75404), pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & pSize)
                ElseIf sType = ResourceLoader.ane(9338) Then
                    Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                    Dim pColor As String
                    Dim lineWidth As String
                    pLineSym = CType(pSym, ESRI.ArcGIS.Display.ILineSymbol)
                    pColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                    lineWidth = pLineSym.Width.ToString
                    pDictionary.Add(ResourceLoader.ane(75404), pColor & ResourceLoader.ane(63065) & pColor & ResourceLoader.ane(63065) & lineWidth)

                ElseIf sType = ResourceLoader.ane(9171) Then
                    'polygon
                    Dim pFillSym As ESRI.ArcGIS.Display.IFillSymbol
                    Dim pLineSym As ESRI.ArcGIS.Display.ILineSymbol
                    Dim pColor As String
                    Dim plColor As String
                    Dim plWidth As String
                    pFillSym = CType(pSym, ESRI.ArcGIS.Display.IFillSymbol)
                    pColor = NativeMethods.ColorToHex(pFillSym.Color, transp)
                    pLineSym = pFillSym.Outline
                    plColor = NativeMethods.ColorToHex(pLineSym.Color, transp)
                    plWidth = pLineSym.Width.ToString

                    pDictionary.Add(ResourceLoader.ane(75404), pColor & ResourceLoader.ane(63065) & plColor & ResourceLoader.ane(63065) & plWidth)
                End If
            Else
                ' Other renderer types return an empty dictionary without a header, so the later
                ' header lookup in exportToGoogle fails.
                pFRenderer = Nothing
            End If

            'Return the dictionary for use by other procedures.
            Return pDictionary
        Catch ex As Exception
            ' Any exception shows a message and returns Nothing instead of a partial dictionary.
            Dim Msg As String = ResourceLoader.ane(62936) & Err.Description & NativeMethods.GetNewLine()
            Dim Info As String = ResourceLoader.ane(237784)
            Dim logged As Boolean = DialogHelper.ShowMessage(Msg, Info, False)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Returns the layer name, the separator 66599 and the key of the feature's class. It returns
    ''' an empty string when the field is missing, a value is null, a normalizer is zero, the kind
    ''' is unknown or an error occurs. exportLayermd takes the part after the separator as the class
    ''' folder name.
    ''' </summary>
    Private Function getLabel(ByVal pFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                               ByVal pLabelField As String, _
                               ByVal styleDictionary As Dictionary(Of String, String)) As String
        Dim normIndex As Integer
        Dim key As String = String.Empty
        Dim locName As String = String.Empty
        Try
            Dim styleHeader As String = styleDictionary(ResourceLoader.ane(75361))
            Dim styleKind As String = Split(styleHeader, ResourceLoader.ane(63065), -1, CompareMethod.Binary)(0)
            Dim FN As String = Split(styleHeader, ResourceLoader.ane(63065), -1, CompareMethod.Binary)(1)
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
            pFields = pFeature.Fields
            Dim intCount As Integer = pFields.FindField(FN)
            ' Part 1 of the header names the classifying field; a feature class without it gives
            ' an empty result for every feature.
            If intCount = -1 Then
                Return String.Empty
            End If

            If styleKind = ResourceLoader.ane(75380) Then
                ' ToString on a DBNull value gives an empty string, so a null value matches only
                ' an empty key and otherwise falls to the default key.
                Dim strFieldValue As Object = pFeature.Value(intCount).ToString
                Dim contDictionary As Boolean
                contDictionary = False
                For Each keyElement As String In styleDictionary.Keys
                    If Not keyElement = ResourceLoader.ane(75361) Then
                        If CStr(strFieldValue) = keyElement Then
                            contDictionary = True
                            key = keyElement
                            Exit For
                        End If
                    End If
                Next
                ' Values not listed by the renderer use the default-symbol key that
                ' styleDictionary added.
                If contDictionary = False Then
                    key = ResourceLoader.ane(237723)
                End If
                locName = pLabelField & ResourceLoader.ane(66599) & key
            ElseIf styleKind = ResourceLoader.ane(75393) Then
                'First test to determine if field has missing values
                If pFeature.Value(intCount) Is Nothing OrElse IsDBNull(pFeature.Value(intCount)) Then
                    Return String.Empty
                End If
                Dim dblFieldValue As Double
                dblFieldValue = CDbl(pFeature.Value(intCount))
                Dim st As String = Split(styleHeader, ResourceLoader.ane(63065), -1, CompareMethod.Binary)(2)
                Dim useNorm As Boolean
                'test to see if a normalization field is used
                If st = ResourceLoader.ane(237756) Then
                    useNorm = False
                Else
                    normIndex = pFields.FindField(st)
                    If normIndex = -1 Then
                        useNorm = False
                    Else
                        useNorm = True
                    End If
                End If
                ' cntV counts every key visited, the header included. With the header added first
                ' in styleDictionary, cntV 1 is the first class and Count - 1 the last.
                Dim cntV As Long = 0
                For Each keyElement As String In styleDictionary.Keys
                    If Not keyElement = ResourceLoader.ane(75361) Then
                        styleHeader = styleDictionary(keyElement)
                        Dim minimum As Double = CDbl(Split(styleHeader, ResourceLoader.ane(63065), -1, CompareMethod.Binary)(4))
                        Dim maximum As Double = CDbl(Split(styleHeader, ResourceLoader.ane(63065), -1, CompareMethod.Binary)(5))
                        If useNorm Then
                            If pFeature.Value(normIndex) Is Nothing OrElse IsDBNull(pFeature.Value(normIndex)) Then
                                Return String.Empty
                            End If
                            Dim normValue As Double = CDbl(pFeature.Value(normIndex))
                            ' A zero normalizer returns an empty result instead of dividing, which
                            ' for Double would give infinity rather than an error.
                            If normValue = 0 Then
                                Return String.Empty
                            End If
                            Dim pVal As Double = dblFieldValue / normValue

                            ' When normalized, the first class also takes every ratio below its
                            ' maximum and the last class every ratio above its minimum. With
                            ' classes 0 to 10 and 10 to 20, a ratio of -5 lands in the first class
                            ' and 25 in the last.
                            If cntV = 1 Then
                                If pVal <= maximum Then
                                    key = keyElement
                                    locName = pLabelField & ResourceLoader.ane(66599) & key
                                    Exit For
                                End If
                            ElseIf cntV = styleDictionary.Count - 1 Then
                                If pVal >= minimum Then
                                    key = keyElement
                                    locName = pLabelField & ResourceLoader.ane(66599) & key
                                    Exit For
                                End If
                            Else
                                If pVal >= minimum And pVal <= maximum Then
                                    key = keyElement
                                    locName = pLabelField & ResourceLoader.ane(66599) & key
                                    Exit For
                                End If
                            End If
                        Else
                            ' Without normalization only inclusive ranges match, and the loop
                            ' stops at the first one. A value of exactly 10 goes to the 0 to 10
                            ' class, and a value outside every range returns an empty string.
                            If dblFieldValue >= minimum And dblFieldValue <= maximum Then
                                key = keyElement
                                locName = pLabelField & ResourceLoader.ane(66599) & key
                                Exit For
                            End If
                        End If
                    End If
                    cntV += 1
                Next
            Else
                Return String.Empty
            End If
            Return locName

        Catch ex As Exception
            Dim Msg As String = ResourceLoader.ane(62936) & Err.Description & NativeMethods.GetNewLine()

            Dim Info As String = ResourceLoader.ane(237829)
            Dim logged As Boolean = DialogHelper.ShowMessage(Msg, Info, False)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Picks the default title field for a layer row. It prefers field 168918, then field 9147,
    ''' then the first field whose type is below esriFieldTypeDate (small integer, integer, single,
    ''' double or string). It returns an empty string when none qualifies or on error.
    ''' </summary>
    Private Function getTitleField(ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As String
        Dim retVal As String = String.Empty
        Try
            If Not pFC.FindField(ResourceLoader.ane(168918)) = -1 Then
                Return ResourceLoader.ane(168918)
            ElseIf Not pFC.FindField(ResourceLoader.ane(9147)) = -1 Then
                Return ResourceLoader.ane(9147)
            Else
                Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
                pFields = pFC.Fields
                Dim pField As ESRI.ArcGIS.Geodatabase.IField
                For i As Integer = 0 To pFields.FieldCount - 1
                    pField = pFields.Field(i)
                    If pField.Type < esriFieldType.esriFieldTypeDate Then
                        retVal = pField.Name
                        Exit For
                    End If
                Next
                Return retVal
            End If
        Catch
            Dim msg As String = ResourceLoader.ane(62936) & Err.Description & NativeMethods.GetNewLine()
            Dim Info As String = ResourceLoader.ane(237864)
            Dim logged As Boolean = DialogHelper.ShowMessage(msg, Info, False)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a cursor sorted on one field. fieldType carries the direction, 1 for ascending and
    ''' anything else for descending, as passed from exportToGoogle. On error it shows a message and
    ''' returns Nothing.
    ''' </summary>
    Private Function makeSortedCursor(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                   ByVal sortField As String, _
                                   ByVal fieldType As Integer, _
                                   ByVal whichFeatures As String, _
                                   ByVal selSet As ESRI.ArcGIS.Geodatabase.ISelectionSet, _
                                   ByVal queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter) As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        Try

            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            pTable = CType(pInFC, ITable)
            Dim pTableSort As ESRI.ArcGIS.Geodatabase.ITableSort
            pTableSort = New ESRI.ArcGIS.Geodatabase.TableSort
            With pTableSort
                ' The selected-features and visible-features options sort the selection set. Every
                ' other option sorts the whole table with the query filter.
                If whichFeatures = ResourceLoader.ane(236959) Or whichFeatures = ResourceLoader.ane(236966) Then
                    .SelectionSet = selSet
                Else
                    .Table = pTable
                End If
                ' In the definition-query mode the filter carries the layer's where clause; in the
                ' other modes it is Nothing.
                .QueryFilter = queryFilter
                If fieldType = 1 Then
                    .Ascending(sortField) = True
                Else
                    .Ascending(sortField) = False
                End If
                .Fields = sortField
            End With
            ' The sort runs at once with no cancel tracker, and Rows then yields the sorted
            ' features as a feature cursor.
            pTableSort.Sort(Nothing)
            Dim sortedCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = CType(pTableSort.Rows, ESRI.ArcGIS.Geodatabase.IFeatureCursor)
            Return sortedCursor

        Catch
            Dim msg As String = ResourceLoader.ane(62936) & Err.Description & NativeMethods.GetNewLine()
            Dim Info As String = ResourceLoader.ane(237907)
            DialogHelper.ShowMessage(msg, Info, False)
            Return Nothing
        End Try

    End Function

#Region "Grid Entries"

    Private Sub pFlexGrid_CellMouseUp(ByVal eventSender As Object, ByVal eventArgs As DataGridViewCellMouseEventArgs) Handles OptionsGrid.CellMouseUp
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles OptionsGrid.CellContentClick
    End Sub

    Private Sub pFlexGrid_CellLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles OptionsGrid.CellLeave
    End Sub

    'SINGLE CLICK
    Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OptionsGrid.CellClick
        ' Errors anywhere in the handler, such as a cell whose Value is Nothing or a layer name
        ' missing from LayerInformation, are swallowed and leave both lists hidden.
        Try
            clickedColumn = e.ColumnIndex
            clickedRow = e.RowIndex
            'reset blank or non-numeric transparency, z value and scale cells to defaults
            For i As Integer = 0 To OptionsGrid.RowCount - 1
                If Not OptionsGrid.Rows(i).Cells(2).Value Is Nothing Then
                    ' The clean-up runs over every row on every click, not only the clicked row.
                    If Not IsNumeric(OptionsGrid.Rows(i).Cells(2).Value) Then OptionsGrid.Rows(i).Cells(2).Value = 0
                Else
                    OptionsGrid.Rows(i).Cells(2).Value = 0
                End If
                If Not OptionsGrid.Rows(i).Cells(4).Value Is Nothing Then
                    If Not IsNumeric(OptionsGrid.Rows(i).Cells(4).Value) Then OptionsGrid.Rows(i).Cells(4).Value = 0
                Else
                    OptionsGrid.Rows(i).Cells(4).Value = 0

                End If
                If Not OptionsGrid.Rows(i).Cells(10).Value Is Nothing Then
                    If Not IsNumeric(OptionsGrid.Rows(i).Cells(10).Value) Then OptionsGrid.Rows(i).Cells(10).Value = 0.8
                Else
                    OptionsGrid.Rows(i).Cells(10).Value = 0.8
                End If
            Next

            If clickedRow < 0 Then
                'hide dropdown
                Me.OptionsList.Visible = False
                Exit Sub
            End If

            ' The cell's current text is used to preselect the matching entry in the list that
            ' opens.
            Dim strValue As String = OptionsGrid.Item(clickedColumn, clickedRow).Value.ToString
            'set visibility False
            Me.OptionsList.Visible = False
            Me.SymbolListView.Visible = False

            Dim cellRect As System.Drawing.Rectangle = OptionsGrid.GetCellDisplayRectangle(clickedColumn, clickedRow, True)

            Dim stName As String = OptionsGrid.Item(0, clickedRow).Value.ToString

            ' The wizard, page, grid and cell offsets are added up so the list's top-left corner
            ' lands on the clicked cell.
            Dim locLeft As Integer = MainWizard.Left + SecondPage.Left + OptionsGrid.Left + cellRect.Left
            Dim locTop As Integer = MainWizard.Top + SecondPage.Top + OptionsGrid.Top + cellRect.Top

            Dim startWidth As Integer = OptionsGrid.Item(clickedColumn, clickedRow).Size.Width
            Dim listHeight As Integer

            Dim styleOptions As String() = New String() {ResourceLoader.ane(55207), ResourceLoader.ane(75831), ResourceLoader.ane(237521), ResourceLoader.ane(130108)}
            Dim nullOptions As String() = New String() {ResourceLoader.ane(75831), ResourceLoader.ane(237521), ResourceLoader.ane(130108)}
            ' A new list is built on every click, so removing an option for one layer never
            ' affects another layer.
            Dim styleOptionsList As New List(Of String)
            styleOptionsList.Add(ResourceLoader.ane(55207))
            styleOptionsList.Add(ResourceLoader.ane(75831))
            styleOptionsList.Add(ResourceLoader.ane(237521))
            styleOptionsList.Add(ResourceLoader.ane(130108))
            Dim texture As String() = New String() {ResourceLoader.ane(55435), ResourceLoader.ane(53796)}
            Dim altitudeMode As String() = New String() {ResourceLoader.ane(170660), ResourceLoader.ane(170677)}
            Dim cLayer As NativeMethods.LayerSettings = CType(LayerInformation.Item(stName), NativeMethods.LayerSettings)
            'The behavior depends on the column that was clicked.
            If clickedColumn = 1 Then
                ' Column 1 offers every non-blob, non-geometry field of the layer. Up to five
                ' items get 15 units each, more get 80; at a scale of 1.25, three fields give 45 ×
                ' 1.25 = 56 pixels.
                Me.OptionsList.DataSource = cLayer.layerFields
                If OptionsList.Items.Count > 5 Then
                    listHeight = 80
                Else
                    listHeight = OptionsList.Items.Count * 15
                End If
                Me.OptionsList.Location = New System.Drawing.Point(locLeft, locTop)
                Me.OptionsList.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                Me.OptionsList.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                Me.OptionsList.SelectedItem = strValue
                Me.OptionsList.Visible = True
                Me.OptionsList.BringToFront()

            ElseIf clickedColumn = 3 Then
                ' Layers without Z values cannot choose the option that reads heights from the
                ' geometry.
                If cLayer.hasZ = False Then
                    Dim locBool As Boolean = styleOptionsList.Remove(ResourceLoader.ane(55207))
                End If
                If cLayer.numFields.Count < 1 Then
                    styleOptionsList.Remove(ResourceLoader.ane(9511))
                End If
                Me.OptionsList.DataSource = styleOptionsList
                If OptionsList.Items.Count > 5 Then
                    listHeight = 80
                Else
                    listHeight = OptionsList.Items.Count * 15
                End If
                Me.OptionsList.Location = New System.Drawing.Point(locLeft, locTop)
                Me.OptionsList.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                Me.OptionsList.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                Me.OptionsList.SelectedItem = strValue
                Me.OptionsList.Visible = True
                Me.OptionsList.BringToFront()
            ElseIf clickedColumn = 4 Then
                ' Column 4 follows the z source in column 3. The geometry source fixes it
                ' read-only, the field source opens the numeric field list, the typed-value source
                ' makes the cell editable, and no source fixes it read-only.
                Dim cmpVal As String = OptionsGrid.Item(3, clickedRow).Value.ToString
                If cmpVal = ResourceLoader.ane(55207) Then
                    OptionsGrid.Item(clickedColumn, clickedRow).Value = ResourceLoader.ane(55207)
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = True
                ElseIf cmpVal = ResourceLoader.ane(75831) Then
                    OptionsList.DataSource = cLayer.numFields
                    If OptionsList.Items.Count > 5 Then
                        listHeight = 80
                    ElseIf OptionsList.Items.Count > 1 Then
                        listHeight = OptionsList.Items.Count * 15
                    Else
                        listHeight = 30
                    End If
                    Me.OptionsList.Location = New System.Drawing.Point(locLeft, locTop)
                    Me.OptionsList.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                    Me.OptionsList.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                    If OptionsList.Items.Contains(strValue) Then
                        Me.OptionsList.SelectedItem = strValue
                    End If

                    Me.OptionsList.Visible = True
                    Me.OptionsList.BringToFront()
                ElseIf cmpVal = ResourceLoader.ane(237521) Then
                    OptionsGrid.Item(clickedColumn, clickedRow).Selected = True
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = False
                ElseIf cmpVal = ResourceLoader.ane(130108) Then
                    OptionsGrid.Item(clickedColumn, clickedRow).Value = ResourceLoader.ane(130108)
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = True
                End If
            ElseIf clickedColumn = 5 Then
                ' Column 5 offers two fixed choices.
                OptionsList.DataSource = texture
                If OptionsList.Items.Count > 5 Then
                    listHeight = CInt(80.0F * SharedDefinitions.DisplayScale)
                Else
                    listHeight = OptionsList.Items.Count * 15
                End If
                Me.OptionsList.Location = New System.Drawing.Point(locLeft, locTop)
                Me.OptionsList.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                Me.OptionsList.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                Me.OptionsList.SelectedItem = strValue
                Me.OptionsList.Visible = True
                Me.OptionsList.BringToFront()
            ElseIf clickedColumn = 6 Then
                ' The altitude list opens only when column 3 holds a real z source; otherwise the
                ' cell is forced to the no-height value.
                Dim cmpVal As String = OptionsGrid.Item(3, clickedRow).Value.ToString
                If cmpVal = ResourceLoader.ane(55207) _
                    Or cmpVal = ResourceLoader.ane(75831) _
                    Or cmpVal = ResourceLoader.ane(237521) Then
                    OptionsList.DataSource = altitudeMode
                    If OptionsList.Items.Count > 5 Then
                        listHeight = 80
                    Else
                        listHeight = OptionsList.Items.Count * 15
                    End If
                    Me.OptionsList.Location = New System.Drawing.Point(locLeft, locTop)
                    Me.OptionsList.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                    Me.OptionsList.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                    Me.OptionsList.SelectedItem = strValue
                    Me.OptionsList.Visible = True
                    Me.OptionsList.BringToFront()
                Else
                    OptionsGrid.Item(clickedColumn, clickedRow).Value = ResourceLoader.ane(130108)
                End If
            ElseIf clickedColumn = 7 Then
                'Extrusion is read only when no z values are used
                Dim cmpVal As String = OptionsGrid.Item(3, clickedRow).Value.ToString
                If cmpVal = ResourceLoader.ane(130108) Then
                    OptionsGrid.Item(clickedColumn, clickedRow).Value = False
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = True
                Else
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = False
                End If
            ElseIf clickedColumn = 8 Then
                ' Point layers are always labelled and cannot be changed. For other layers the
                ' label box's edited state sets column 9 to the no-symbol value or to the default
                ' line symbol.
                If cLayer.layerType = ResourceLoader.ane(16459) Then
                    OptionsGrid.Item(clickedColumn, clickedRow).Value = True
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = True
                Else
                    OptionsGrid.Item(clickedColumn, clickedRow).ReadOnly = False
                    Dim cmpBool As Boolean = CBool(OptionsGrid.Item(clickedColumn, clickedRow).EditedFormattedValue)
                    If cmpBool Then
                        OptionsGrid.Item(9, clickedRow).Value = ResourceLoader.ane(130108)
                    Else
                        OptionsGrid.Item(9, clickedRow).Value = ResourceLoader.ane(77294)
                    End If
                End If

            ElseIf clickedColumn = 9 Then
                'the symbol list is only offered for points or labelled layers
                Dim boolValue As Boolean = CBool(OptionsGrid.Item(8, clickedRow).Value)
                If Not cLayer.layerType = ResourceLoader.ane(16459) And boolValue = False Then
                    Exit Sub

                End If
                SymbolListView.Location = New System.Drawing.Point(locLeft, locTop)
                SymbolListView.Width = startWidth + CInt(40.0F * SharedDefinitions.DisplayScale)
                SymbolListView.Height = CInt(80.0F * SharedDefinitions.DisplayScale)

                SymbolListView.Visible = True
                SymbolListView.BringToFront()
            End If
        Catch

        End Try


    End Sub


    ''' <summary>
    ''' Writes the chosen list text into the last clicked cell. A new z source also resets the
    ''' dependent cells: the geometry source sets column 4, a non-numeric field is cleared, a
    ''' non-numeric typed value gets a placeholder, and no source clears columns 4 and 6 and unticks
    ''' column 7.
    ''' </summary>
    Private Sub hideDropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionsList.Click
        Try
            OptionsGrid.Item(clickedColumn, clickedRow).Value = OptionsList.Text
            OptionsList.Visible = False
            Dim stName As String = OptionsGrid.Item(0, clickedRow).Value.ToString
            Dim cLayer As NativeMethods.LayerSettings = CType(LayerInformation.Item(stName), NativeMethods.LayerSettings)

            'Adjusting the z value and altitude cells to the selected z source
            If clickedColumn = 3 Then

                If OptionsList.Text = ResourceLoader.ane(55207) Then
                    OptionsGrid.Item(4, clickedRow).Value = ResourceLoader.ane(55207)
                    ' Any real z source needs an altitude mode, so a column 6 still holding the
                    ' no-height value is given the first mode.
                    If OptionsGrid.Item(6, clickedRow).Value.ToString = ResourceLoader.ane(130108) Then
                        OptionsGrid.Item(6, clickedRow).Value = ResourceLoader.ane(170660)
                    End If
                ElseIf OptionsList.Text = ResourceLoader.ane(75831) Then
                    Dim FValue As String = OptionsGrid.Item(4, clickedRow).Value.ToString
                    If Not cLayer.numFields.Contains(FValue) Then
                        OptionsGrid.Item(4, clickedRow).Value = String.Empty
                    End If
                    If OptionsGrid.Item(6, clickedRow).Value.ToString = ResourceLoader.ane(130108) Then
                        OptionsGrid.Item(6, clickedRow).Value = ResourceLoader.ane(170660)
                    End If
                ElseIf OptionsList.Text = ResourceLoader.ane(237521) Then
                    If Not IsNumeric(OptionsGrid.Item(4, clickedRow).Value) Then
                        OptionsGrid.Item(4, clickedRow).Value = ResourceLoader.ane(74199)
                    End If
                    If OptionsGrid.Item(6, clickedRow).Value.ToString = ResourceLoader.ane(130108) Then
                        OptionsGrid.Item(6, clickedRow).Value = ResourceLoader.ane(170660)
                    End If
                ElseIf OptionsList.Text = ResourceLoader.ane(130108) Then
                    OptionsGrid.Item(4, clickedRow).Value = ResourceLoader.ane(130108)
                    OptionsGrid.Item(6, clickedRow).Value = ResourceLoader.ane(130108)
                    OptionsGrid.Item(7, clickedRow).Value = False
                End If

            End If

        Catch

        End Try


    End Sub

    Private Sub hideListSymbols(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SymbolListView.Click
        ' The item text is a styleLookup key and goes into the last clicked cell, column 9 in
        ' practice.
        Dim oItem As ListViewItem = SymbolListView.SelectedItems(0)
        OptionsGrid.Item(clickedColumn, clickedRow).Value = oItem.Text
        SymbolListView.Visible = False
    End Sub

    ''' <summary>
    ''' Shows a help text per column 0 to 10; any other column index clears the label.
    ''' </summary>
    Private Sub Grid_Header_Set_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles OptionsGrid.CellMouseEnter
        'in order to get the help to appear when someone hovers over a different column.

        Select Case eventArgs.ColumnIndex
            Case 0
                HelpLabel.Text = ResourceLoader.ane(237940)
            Case 1
                HelpLabel.Text = ResourceLoader.ane(238250)
            Case 2
                HelpLabel.Text = ResourceLoader.ane(238482)
            Case 3
                HelpLabel.Text = ResourceLoader.ane(238762)
            Case 4
                HelpLabel.Text = ResourceLoader.ane(239408)
            Case 5
                HelpLabel.Text = ResourceLoader.ane(239912)
            Case 6
                HelpLabel.Text = ResourceLoader.ane(240278)
            Case 7
                HelpLabel.Text = ResourceLoader.ane(240838)
            Case 8
                HelpLabel.Text = ResourceLoader.ane(241100)
            Case 9
                HelpLabel.Text = ResourceLoader.ane(241434)
            Case 10
                HelpLabel.Text = ResourceLoader.ane(241834)
            Case Else
                HelpLabel.Text = String.Empty
        End Select


    End Sub

    Private Sub Grid_Header_Set_MouseLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles OptionsGrid.CellMouseLeave
        ' Leaving a cell restores the column 0 help text, which is also the text set in the
        ' constructor.
        HelpLabel.Text = ResourceLoader.ane(237940)
    End Sub


    Private Sub resetBackground(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionsGrid.Click
        ' A plain click on the grid hides both floating lists.
        Me.OptionsList.Visible = False
        Me.SymbolListView.Visible = False

    End Sub

#End Region

    Private Sub FlexGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles OptionsGrid.EditingControlShowing
        If TypeOf e.Control Is TextBox Then
            ' The grid reuses its editing TextBox, so the handler is removed before it is added;
            ' this keeps exactly one KeyPress handler attached however often editing starts.
            RemoveHandler CType(e.Control, TextBox).KeyPress, AddressOf FlexGrid_EditingControlShowing_KeyPress
            AddHandler CType(e.Control, TextBox).KeyPress, AddressOf FlexGrid_EditingControlShowing_KeyPress
        End If


    End Sub

    Private Sub FlexGrid_EditingControlShowing_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtValue As TextBox = CType(sender, TextBox)
        ' Column 2 accepts only digits and refuses a key that would push the value above 100. With
        ' 10 in the cell, typing 9 tests 109 and is rejected. The test appends the key at the end
        ' regardless of caret position.
        If clickedColumn = 2 Then
            e.Handled = NativeMethods.FilterIntegerKey(txtValue, e.KeyChar)
            If IsNumeric(txtValue.Text & e.KeyChar) Then
                If CInt(txtValue.Text & e.KeyChar) > 100 Then
                    e.Handled = True
                End If
            End If
        ElseIf clickedColumn = 4 Or clickedColumn = 10 Then
            ' Columns 4 and 10 accept numeric keys; every other column is left unfiltered.
            e.Handled = NativeMethods.FilterNumericKey(txtValue, e.KeyChar, False)
        End If

    End Sub

#Region "Export to KML/KMZ Internal Functions"

    '   this routine writes the features of a layer to the kml file.
    Private Sub exportLayermd(ByRef pLayerInformation As NativeMethods.LayerSettings, _
                            ByRef pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor, _
                            ByVal iFeatextcnt As Integer, _
                            ByRef pFileStr As System.Xml.XmlTextWriter, _
                            ByVal localPrecision As Integer, _
                            ByVal zOffset As Double, _
                            ByVal altitude As String, _
                            ByVal altZMode As String, _
                            ByVal altMode As String, _
                            ByRef outLabels As Collection)


        ' Writes one folder per layer, named after the layer. For renderers other than the simple
        ' kind, a nested folder is opened for each run of features with the same class label. Any
        ' exception is passed on to exportToGoogle, which ends the export with False.
        Try
            ' readLbl is the name of the open class folder; an empty value means no class folder
            ' has been opened yet.
            Dim readLbl As String
            Dim labelCount As Integer = 0

            ' The layer folder opened here is closed by the last WriteEndElement of this routine.
            pFileStr.WriteStartElement(ResourceLoader.ane(127645))
            pFileStr.WriteElementString(ResourceLoader.ane(75621), pLayerInformation.layerName)
            pFileStr.WriteElementString(ResourceLoader.ane(172123), ResourceLoader.ane(74199))

            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
            Dim pStepPro As ESRI.ArcGIS.esriSystem.IStepProgressor
            pStepPro = CType(pProgDialog, IStepProgressor)

            With pStepPro
                .MinRange = 0
                ' The progressor runs from 0 to the feature count given by exportToGoogle, one
                ' step per feature read.
                .MaxRange = iFeatextcnt
                .StepValue = 1
            End With

            pFeature = pCursor.NextFeature

            ' The same header split as in exportToGoogle decides between the simple path, with one
            ' folder, and the classed path, with nested folders.
            Dim sType As String = Split(pLayerInformation.styleDictionary(ResourceLoader.ane(75361)), ResourceLoader.ane(63065), -1, CompareMethod.Binary)(0)
            readLbl = String.Empty

            While Not pFeature Is Nothing
                ' Shows the features written so far against the total, before the cancel check.
                pStepPro.Message = CStr(labelCount) & ResourceLoader.ane(64918) & CStr(iFeatextcnt) & ResourceLoader.ane(172287)
                bContinue = pTrackCancel.Continue()
                pStepPro.Step()
                'look for cancel right when entering the loop
                If bContinue = False Then
                    Exit While
                End If
                Dim calledNote As String = String.Empty

                If sType = ResourceLoader.ane(75404) Then
                    calledNote = pLayerInformation.layerName
                Else
                    calledNote = getLabel(pFeature, pLayerInformation.layerName, pLayerInformation.styleDictionary)
                    ' getLabel returns the layer name and the class key joined by a separator, and
                    ' this takes the part after the first separator. A layer name that itself
                    ' contains the separator shifts that part. An empty result from getLabel (a
                    ' missing value) has no second part, so the feature is written without a class
                    ' folder name.
                    Dim parts() As String = Split(calledNote, ResourceLoader.ane(66599), -1, CompareMethod.Binary)
                    Dim lbl As String = If(parts.Length > 1, parts(1), String.Empty)

                    ' The sorted cursor keeps features of one class together, so each class
                    ' normally gets one folder. For example, classes A, A, B give folder A with
                    ' two placemarks, then folder B with one.
                    If Not lbl = readLbl Then
                        If Not readLbl = String.Empty Then   'End any folder left from a previous class
                            pFileStr.WriteEndElement()
                        End If
                        readLbl = lbl
                        pFileStr.WriteStartElement(ResourceLoader.ane(127645))
                        pFileStr.WriteElementString(ResourceLoader.ane(75621), readLbl)
                        pFileStr.WriteElementString(ResourceLoader.ane(172123), ResourceLoader.ane(74199))

                    End If
                End If

                ' Each feature becomes one placemark, drawn with the class key in calledNote and
                ' reprojected to spGCS when the settings ask for it.
                NativeMethods.Placemark(pFeature, pLayerInformation, pFileStr, localPrecision, zOffset, altitude, altZMode, altMode, calledNote, spGCS)

                labelCount = labelCount + 1
                ' The count grows before the test, so an unregistered run writes 101 placemarks
                ' per layer before leaving the loop.
                If bIsRegistered = False Then
                    'Exit the export if the number of objects has been reached
                    If labelCount > 100 Then
                        If bSuppressMSGs = False Then
                            Dim locMsg As String = ResourceLoader.ane(242350)
                            Dim locInfo As String = ResourceLoader.ane(242662)
                            Dim locUserResp As Boolean = DialogHelper.ShowMessage(locMsg, locInfo, False)
                            bSuppressMSGs = True
                        End If
                        Exit While
                    End If
                End If

                pFeature = pCursor.NextFeature

            End While

            pStepPro.Hide()

            ' The classed path closes the class folder opened last; both paths then close the
            ' layer folder.
            If Not (sType = ResourceLoader.ane(75404)) Then
                pFileStr.WriteEndElement()
            End If
            pFileStr.WriteEndElement()

        Catch
            Throw
        End Try


    End Sub


#End Region

End Class


End Namespace
