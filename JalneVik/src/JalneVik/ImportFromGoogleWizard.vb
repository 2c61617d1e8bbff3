' Converts placemark XML files, given directly or packed in a zip archive, into Z-enabled feature
' classes in a workspace the user picks, and can add them to the focus map as layers. The wizard
' collects an input path and an output workspace, and Finish passes them to ImportFileAndLayers.
' ImportFileAndLayers unpacks archives into a fresh temp folder, loads each file and hands the
' root's first child to TraverseNodes. TraverseNodes walks child elements recursively: it records
' schema definitions, reads geometry and attribute values for each placemark, and routes each
' record to a cached feature class. It creates that class through CreateOutputFC on first use and
' writes the row through InsertPlacemark. The schema, feature class and record-count fields on the
' class are shared by every file and every nested call of one import, so definitions met earlier
' are visible to later containers.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Wizard form that drives the import. Its dictionaries and counters are filled during one Finish
''' run and read across recursive traversal calls, so their contents depend on the order in which
''' elements appear in the files.
''' </summary>
Public Class ImportFromGoogleWizard

#Region "Class Wide Data Structures"
    ''' <summary>
    ''' Filled by AppContext.SelectGeodatabaseName. wsName becomes the output path, wsCategory
    ''' chooses the workspace factory in CreateOutputFC, and wsValid gates the Finish button.
    ''' </summary>
    Private m_SelectedFileType As AppContext.WorkspaceInfo
    ''' <summary>
    ''' Namespace URI of the current document's root element. Every XPath query binds the
    ''' resource-named prefix to it, so it must be set for a file before TraverseNodes or any
    ''' geometry reader runs on it.
    ''' </summary>
    Private m_defaultNS As String
    ''' <summary>
    ''' Name table of the reader for the last loaded file. Every namespace manager built during
    ''' traversal and geometry reading is created on it.
    ''' </summary>
    Private m_xmlTable As XmlNameTable
    ''' <summary>
    ''' Keyed by the resource prefix plus a schema's name or id. Values start as field name to
    ''' declared type, and CreateOutputFC replaces them with field name to
    ''' "type&lt;separator&gt;outputName" once a feature class is built for that schema.
    ''' </summary>
    Private m_StyleNodes As Dictionary(Of String, Dictionary(Of String, String)) 'Field definitions for each schema name
    ''' <summary>
    ''' Keyed by "folderName&lt;separator&gt;index" for placemarks whose attributes come from plain
    ''' data elements. Values start as data name to the default string type and are rewritten by
    ''' CreateOutputFC in the same way as m_StyleNodes.
    ''' </summary>
    Private m_StyleMapNodes As Dictionary(Of String, Dictionary(Of String, String)) 'Field definitions built from extended data
    ''' <summary>
    ''' Feature classes keyed by "folder&lt;separator&gt;geometryType&lt;separator&gt;styleKey". A
    ''' value can be Nothing when creation failed, and it is then kept so creation is not retried
    ''' for that key.
    ''' </summary>
    Private m_Placemarks As Dictionary(Of String, IFeatureClass)
    ''' <summary>
    ''' Holds the raw id values (without the prefix) of schemas that carry a particular attribute.
    ''' Child elements whose element name matches an id are handled as placemarks with their own
    ''' schema.
    ''' </summary>
    Private m_GeometryNames As List(Of String) 'Element names that are handled as placemarks
    ''' <summary>
    ''' Set from KeyTable.IsRegistered. When it is False, the traversal stops writing once m_Records
    ''' passes 100 and skips further nested containers.
    ''' </summary>
    Private m_RecordsLimited As Boolean
    ''' <summary>
    ''' Running record counter across all files and nesting levels. TraverseNodes adds one per
    ''' handled placemark, and InsertPlacemark adds one per inserted row.
    ''' </summary>
    Private m_Records As Integer
    ''' <summary>
    ''' Makes sure the record-cap message is logged only once per import, even though every
    ''' container level checks the cap.
    ''' </summary>
    Private m_FirstLimit As Boolean
    Private m_KMLDoc As XmlDocument
    ''' <summary>
    ''' Sum in seconds of the time InsertPlacemark spends building geometries. It is only
    ''' accumulated here.
    ''' </summary>
    Private m_TimeDifference As Double
#End Region

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub KeyPresshandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelpTopic(Me.Handle.ToInt32, ResourceLoader.GetResString(245902))
        End Select
    End Sub

#Region "Initialization"
    ''' <summary>
    ''' All collections are created before InitializeComponent, so designer-triggered events never
    ''' see Nothing fields.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        m_StyleNodes = New Dictionary(Of String, Dictionary(Of String, String))
        m_StyleMapNodes = New Dictionary(Of String, Dictionary(Of String, String))
        m_Placemarks = New Dictionary(Of String, IFeatureClass)
        m_GeometryNames = New List(Of String)
        m_Records = 0
        m_FirstLimit = False
        m_KMLDoc = New XmlDocument()
        m_TimeDifference = 0
        ' Pumps pending window messages before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        ' Read once per wizard instance, so the record cap applies to the whole import run.
        m_RecordsLimited = KeyTable.IsRegistered()

        ' Help text for the first page comes from resources, like every user-visible string here.
        WizardPage1.HelpText = ResourceLoader.GetResString(247606)
    End Sub
#End Region

    Private Sub HelpClickHandler() Handles Wizard1.HelpClick
        HelpNative.ShowHelpTopic(Me.Handle.ToInt32, ResourceLoader.GetResString(245902))
    End Sub

    ''' <summary>
    ''' Closes only after the user confirms. Answering No leaves the wizard and its inputs
    ''' unchanged.
    ''' </summary>
    Private Sub CancelClickHandler() Handles Wizard1.CancelClick
        If MsgBox(ResourceLoader.GetResString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetResString(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub MoveNextHandler(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    ' When the user clicks Finish, this routine fires
    Private Sub FinishClickHandler() Handles Wizard1.FinishClick
        ' The map is the focus map of the host document at the moment Finish is clicked, and any
        ' layers are added to it.
        Dim app As IApplication = AppContext.MxApplication
        Dim map As IMap
        Dim myDoc As IMxDocument = app.Document
        map = myDoc.FocusMap
        Dim addToMap As Boolean
        Dim success As Boolean
        Dim form As ResultLogoForm
        Dim title As String
        Dim inFile As String
        Dim inCat As String
        Try
            title = Me.Text
            inFile = txtIn.Text
            inCat = String.Empty
            If m_SelectedFileType.wsCategory = ResourceLoader.GetResString(127658) Then
                inCat = ResourceLoader.GetResString(62112)
            ElseIf m_SelectedFileType.wsCategory = ResourceLoader.GetResString(127691) Then
                inCat = ResourceLoader.GetResString(66182)
            ElseIf m_SelectedFileType.wsCategory = ResourceLoader.GetResString(127645) Then
                inCat = ResourceLoader.GetResString(68643)
            Else
                inCat = ResourceLoader.GetResString(68619)
            End If
            ' The check box decides whether each created feature class is added to the map as a
            ' layer.
            addToMap = ChkLoad.Checked
            form = New ResultLogoForm()
            form.Text = title
            ' Opens a log block with the wizard title. Each outcome branch closes it with the same
            ' resource entry.
            DialogHelper.WriteLog(ResourceLoader.GetResString(155480), title, True)
            ' The import runs synchronously on the UI thread. Its own progress dialogs are the
            ' only feedback until it returns.
            success = ImportFileAndLayers(inFile, m_SelectedFileType.wsName, m_SelectedFileType.wsCategory, addToMap, map)
            ' True only when no exception stopped the import or any container traversal.
            ' Individual failed placemarks do not turn it False.
            If success Then
                form.ResultLabel.Text = ResourceLoader.GetResString(137087)
                DialogHelper.WriteLog(ResourceLoader.GetResString(54127), title, True)
                DialogHelper.WriteLog(ResourceLoader.GetResString(54036), "", False)
            Else
                form.ResultLabel.Text = ResourceLoader.GetResString(203690)
                DialogHelper.WriteLog(ResourceLoader.GetResString(54021), title, True)
                DialogHelper.WriteLog(ResourceLoader.GetResString(54036), "", False)
            End If
            ' Places the result form exactly over the wizard with the same owner, so it appears
            ' where the wizard was.
            form.StartPosition = FormStartPosition.Manual
            form.Left = Me.Left
            form.Top = Me.Top
            form.Owner = Me.Owner
            Dim result As DialogResult
            ' Modal. The wizard closes only after the user dismisses the result form.
            result = form.ShowDialog()
            form.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception here, for example from reading the host document, closes the log block
            ' and shows the message. The wizard stays open so the user can retry.
            DialogHelper.WriteLog(ResourceLoader.GetResString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    Private Sub Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click

        ' The file filter comes from resources. Output controls stay hidden until an input file
        ' has been chosen once.
        FileOpenDialog.Filter = ResourceLoader.GetResString(245953)
        If FileOpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then ' User clicked OK
            txtIn.Text = FileOpenDialog.FileName
            'activate the output controls
            labS2.Visible = True
            txtResult.Visible = True
            cmdResultShape.Visible = True
            ChkLoad.Visible = True
        End If
        ' Re-evaluated even when the dialog is cancelled, so Finish reflects the current text
        ' boxes.
        UpdateNextFinishState()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'get output workspace

        If txtIn.Text = String.Empty Then
            ' An output workspace can be chosen only after an input file is set, which keeps the
            ' page state consistent with UpdateNextFinishState.
            MsgBox(ResourceLoader.GetResString(246042), MsgBoxStyle.OkOnly, ResourceLoader.GetResString(148))
            Exit Sub
        End If

        ' The picker writes its choice into m_SelectedFileType. Only the display text is cleared
        ' when it returns False.
        If AppContext.SelectGeodatabaseName(ResourceLoader.GetResString(160156), m_SelectedFileType, Me) Then
            txtResult.Text = m_SelectedFileType.wsName
        Else
            txtResult.Text = String.Empty
        End If
        UpdateNextFinishState()

    End Sub

    ''' <summary>
    ''' Finish is enabled only when an input path is present and the selected workspace is marked
    ''' valid. Both pickers call this after every change.
    ''' </summary>
    Private Sub UpdateNextFinishState()
        If txtIn.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
        Else
            If m_SelectedFileType.wsValid = False Then
                Wizard1.CurrentPage.FinishEnabled = False
            Else
                Wizard1.CurrentPage.FinishEnabled = True
            End If
        End If
    End Sub

#Region "Main Import Function"
    ''' <summary>
    ''' Returns False for an unsupported extension, an exception, or any container traversal that
    ''' failed. Feature classes written before a failure stay in the output workspace.
    ''' </summary>
    Friend Function ImportFileAndLayers(ByVal inFile As String, ByVal outputPath As String, ByVal fileType As String, ByVal addToMap As Boolean, ByVal currentMap As IMap) As Boolean
        Dim xmlFilename As String
        Dim xmlFilenamesList As List(Of String)
        Dim strType As String
        Dim xmlDoc As XmlDocument

        ' Whitespace and comments are not loaded as nodes, so every ChildNodes entry the traversal
        ' and the polygon reader see is an element. The polygon reader casts each child to
        ' XmlElement and would throw on text or comment nodes. CloseInput releases each file when
        ' its reader is disposed.
        Dim xmlLocNST As XmlReaderSettings = New XmlReaderSettings()
        xmlLocNST.CheckCharacters = True
        xmlLocNST.IgnoreWhitespace = True
        xmlLocNST.IgnoreComments = True
        xmlLocNST.CloseInput = True
        ' One XmlDocument is reused. Each Load replaces the previous file's content.
        xmlDoc = New XmlDocument()

        xmlFilename = String.Empty
        xmlFilenamesList = New List(Of String)()
        Try
            Dim importEndTime As Double
            Dim importStartTime As Double
            Dim files As IEnumBSTR
            Dim folderIndex As Integer
            Dim inputFileInfo As System.IO.FileInfo
            Dim entryName As String
            Dim newFolder As String
            Dim tempDirectory As String
            Dim zip As IZipArchive
            Dim candidateFolder As String
            Dim root As XmlElement
            Dim rootNode As XmlNode
            Dim nsManager As XmlNamespaceManager
            Dim encode As System.Text.Encoding
            Dim layerKey As String
            Dim pAV As IActiveView
            Dim pPlacemarksFeatureClass As IFeatureClass
            Dim pFLyr As IFeatureLayer
            Dim traversed As Boolean = True

            ' The type comes from the last three characters, upper-cased. For example, "data.xyz"
            ' gives "XYZ".
            strType = UCase(Strings.Right(inFile, 3))
            ' Any other extension is logged and rejected before anything is created on disk.
            If strType <> ResourceLoader.GetResString(171895) And strType <> ResourceLoader.GetResString(172433) Then
                DialogHelper.WriteLog(ResourceLoader.GetResString(246111), ResourceLoader.GetResString(246156), False)
                Return False
            End If

            ' Archive branch: entries are extracted into a new folder under the temp path, and
            ' each extracted file is queued for loading.
            If strType = ResourceLoader.GetResString(171895) Then
                tempDirectory = TempPathResolver.TempFolder()
                inputFileInfo = AppServices.ComputerInstance.FileSystem.GetFileInfo(inFile)
                ' The folder name is the input file name minus its last four characters, the dot
                ' and a three-letter extension. For example, "Sites.abc" gives a folder named
                ' "Sites".
                newFolder = tempDirectory & ResourceLoader.GetResString(246195) & Strings.Left(inputFileInfo.Name, Len(inputFileInfo.Name) - 4)
                ' When the base folder already exists, digits are appended until a free name is
                ' found. If "Sites" and "Sites1" exist, "Sites2" is created and used.
                folderIndex = 1
                If AppServices.ComputerInstance.FileSystem.DirectoryExists(newFolder) Then
                    candidateFolder = newFolder & folderIndex.ToString()
                    Do While AppServices.ComputerInstance.FileSystem.DirectoryExists(candidateFolder)
                        folderIndex = folderIndex + 1
                        candidateFolder = newFolder & folderIndex.ToString()
                    Loop
                    AppServices.ComputerInstance.FileSystem.CreateDirectory(candidateFolder)
                    newFolder = candidateFolder
                Else
                    AppServices.ComputerInstance.FileSystem.CreateDirectory(newFolder)
                End If
                zip = New ZipArchive
                zip.OpenArchive(inFile)
                files = zip.GetFileNames()
                entryName = files.Next()
                ' Enumeration ends when the archive returns Nothing or an empty name.
                Do While entryName IsNot Nothing And entryName <> String.Empty
                    ' Only entries ending in the resource-defined four-character suffix are
                    ' extracted, and all other entries are ignored.
                    If Strings.Right(entryName, 4) = ResourceLoader.GetResString(246198) Then
                        xmlFilename = newFolder & ResourceLoader.GetResString(66599) & entryName
                        ' Entries whose resolved path falls outside the new folder, for example
                        ' names with ".." segments, are neither extracted nor queued.
                        If IsInsideFolder(newFolder, xmlFilename) Then
                            zip.ExtractFile(entryName, newFolder)
                            xmlFilenamesList.Add(xmlFilename)
                        End If
                    End If
                    entryName = files.Next()
                Loop
                ' Extracted files stay in the temp folder after the archive is closed.
                zip.CloseArchive()
            Else
                'just load the kml file
                xmlFilenamesList.Add(inFile)
            End If
            ' Timing covers loading, traversal and layer creation, and is printed only to the
            ' debug output.
            importStartTime = DateAndTime.Timer
            For Each xmlFilename In xmlFilenamesList
                ' An empty entry name stops processing of the remaining files, and files already
                ' traversed keep their output.
                If xmlFilename = String.Empty Then
                    DialogHelper.WriteLog(ResourceLoader.GetResString(246207), ResourceLoader.GetResString(246156), False)
                    Exit For
                End If
                Using reader As XmlReader = XmlReader.Create(xmlFilename, xmlLocNST)
                    If reader IsNot Nothing Then
                        encode = System.Text.Encoding.Default
                        xmlDoc.Load(reader)
                    End If
                    ' The name table and namespace are captured per file, so each file's XPath
                    ' queries use its own names.
                    m_xmlTable = reader.NameTable
                    nsManager = New XmlNamespaceManager(m_xmlTable)
                    m_defaultNS = xmlDoc.NamespaceURI
                    nsManager.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
                End Using
                root = xmlDoc.DocumentElement
                ' The document node itself has no namespace, so the root element's namespace URI
                ' replaces the value set while loading. This is the value every later XPath query
                ' binds to.
                m_defaultNS = root.NamespaceURI
                ' Only the root's first child is handed to the traversal. Its children are walked,
                ' and any later siblings of that first child are not visited.
                rootNode = root.FirstChild
                ' A failed traversal of one file does not stop later files. It only makes the
                ' final result False.
                If Not TraverseNodes(rootNode, outputPath, fileType) Then traversed = False
            Next

            If addToMap Then
                ' Every cached feature class from every file becomes its own layer, named after
                ' the class alias. Entries whose creation failed are Nothing and are skipped.
                For Each layerKey In m_Placemarks.Keys
                    pPlacemarksFeatureClass = m_Placemarks(layerKey)
                    If pPlacemarksFeatureClass Is Nothing Then Continue For
                    'add to the map
                    pAV = currentMap
                    pFLyr = New FeatureLayer
                    pFLyr.FeatureClass = pPlacemarksFeatureClass
                    pFLyr.Name = pFLyr.FeatureClass.AliasName
                    currentMap.AddLayer(pFLyr)
                    ' The view is refreshed after each layer is added.
                    pAV.Refresh()
                Next
            End If
            importEndTime = DateAndTime.Timer
            Debug.Print(ResourceLoader.GetResString(237532))
            Debug.Print(ResourceLoader.GetResString(237561) & (importEndTime - importStartTime).ToString)
            ' True means the import and the traversal of every container ran without an
            ' exception. Failed placemarks are only logged per container.
            Return traversed
        Catch ex As Exception
            ' An exception is logged with its message under the form name, and the import reports
            ' failure.
            DialogHelper.WriteLog(ResourceLoader.GetResString(54021) & ex.Message, Me.Name, True)
            Return False
        Finally

        End Try

    End Function

    'True when the given path resolves to a location below the folder
    Private Function IsInsideFolder(ByVal folder As String, ByVal entryPath As String) As Boolean
        Try
            ' A trailing separator is appended so that a sibling such as "C:\t\Sites2\a" does not
            ' pass the prefix test for "C:\t\Sites".
            Dim basePath As String = System.IO.Path.GetFullPath(folder)
            If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                basePath = basePath & System.IO.Path.DirectorySeparatorChar
            End If
            ' GetFullPath resolves ".." segments. For example, "C:\t\Sites\..\x.y" becomes
            ' "C:\t\x.y" and fails the test.
            Dim fullPath As String = System.IO.Path.GetFullPath(entryPath)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path GetFullPath cannot resolve is treated as outside the folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks the child elements of node in document order and recurses into container elements.
    ''' Schema elements must come before the placemarks that use them, because lookups happen as
    ''' each child is met. A placemark met before the container's name element gets an empty folder
    ''' name. Returns False if this level or any nested level raised an exception.
    ''' </summary>
    Private Function TraverseNodes(ByRef node As XmlNode, ByVal outputPath As String, ByVal fileType As String) As Boolean
        ' Each call builds its own namespace manager on the shared name table and namespace of the
        ' current file.
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(m_xmlTable)
        nsmgr.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
        Dim folderName As String = String.Empty
        Dim featureClass As IFeatureClass = Nothing
        Dim result As Boolean = True
        Dim childNode As XmlNode
        Dim featureClassKey As String = String.Empty
        Dim styleKey As String = String.Empty
        Dim styleName As String = String.Empty
        Dim styleSource As String = String.Empty
        Dim failedCount As Integer = 0
        Dim unsupportedCount As Integer = 0
        Dim placemarkCount As Integer = 0
        Dim continueFlag As Boolean
        Dim total As Integer
        Dim placemarks As XmlNodeList
        Dim progressDlg As IProgressDialog2 = Nothing
        Dim dlgFactory As IProgressDialogFactory
        Dim stepProgressor As IStepProgressor
        Dim trackCancel As ITrackCancel
        Dim progressTitle As String
        Dim schemaFields As Dictionary(Of String, String)
        Dim fieldName As String
        Dim fieldType As String
        Dim fieldValues As Dictionary(Of String, String)
        Dim fieldTypes As Dictionary(Of String, String)
        Dim styleFields As Dictionary(Of String, String)
        Dim existingTypes As Dictionary(Of String, String)
        Dim selected As XmlNode
        Dim geometries As Dictionary(Of IGeometryCollection, String)
        Dim placemarkGeometry As IGeometryCollection
        Dim placemarkName As String
        Dim description As String
        Dim geometryType As String
        Dim part As XmlNode
        Dim childType As String
        Dim partIndex As Integer
        Dim dataNodes As XmlNodeList
        Dim schemaData As XmlNode
        Dim matched As Boolean
        Dim keyParts() As String
        Dim mapIndex As Integer
        Dim partType As String

        Try
            ' The count from the resource XPath only sizes the progress bar and appears in its
            ' message. The loop itself walks all direct children.
            placemarks = node.SelectNodes(ResourceLoader.GetResString(246282), nsmgr)
            total = placemarks.Count
            'show progressbar
            trackCancel = New CancelTracker
            continueFlag = True
            trackCancel.CheckTime = 10
            dlgFactory = New ProgressDialogFactory
            progressDlg = dlgFactory.Create(trackCancel, 0)
            progressTitle = ResourceLoader.GetResString(246309)
            With progressDlg
                .CancelEnabled = True
                .Title = progressTitle
                .Description = ResourceLoader.GetResString(246394)
                .Animation = esriProgressAnimationTypes.esriProgressSpiral
            End With
            continueFlag = True
            'show the stepper
            stepProgressor = progressDlg
            With stepProgressor
                ' The step range runs from 1 to the counted placemarks, and each handled placemark
                ' advances it by one.
                .MinRange = 1
                .MaxRange = total
                .StepValue = 1
            End With
            For index As Integer = 0 To node.ChildNodes.Count - 1
                If Not continueFlag Then Exit For
                childNode = node.ChildNodes(index)

                ' A name element sets folderName to its text with the resource pattern replaced.
                ' That name becomes part of every feature class key and the base of the feature
                ' class name.
                If childNode.Name = ResourceLoader.GetResString(75621) Then
                    folderName = Regex.Replace(childNode.InnerText, ResourceLoader.GetResString(246415), ResourceLoader.GetResString(67122))
                ElseIf childNode.Name = ResourceLoader.GetResString(75608) Then
                    styleKey = String.Empty
                    If childNode.Attributes.GetNamedItem(ResourceLoader.GetResString(75621)) IsNot Nothing Then
                        styleKey = childNode.Attributes(ResourceLoader.GetResString(75621)).Value
                    End If
                    styleName = String.Empty
                    If childNode.Attributes.GetNamedItem(ResourceLoader.GetResString(75428)) IsNot Nothing Then
                        styleName = childNode.Attributes(ResourceLoader.GetResString(75428)).Value
                    End If
                    ' The raw id, without the prefix, is recorded so that later child elements
                    ' with that element name are handled as placemarks further down.
                    If childNode.Attributes.GetNamedItem(ResourceLoader.GetResString(246434)) IsNot Nothing Then
                        m_GeometryNames.Add(styleKey)
                    End If
                    schemaFields = New Dictionary(Of String, String)
                    ' Each field child adds name to type. A field without either attribute throws
                    ' on .Value, and the whole level is abandoned through the Catch.
                    For Each fieldNode As XmlNode In childNode.ChildNodes
                        If fieldNode.Name = ResourceLoader.GetResString(75639) Then
                            fieldName = fieldNode.Attributes(ResourceLoader.GetResString(75621)).Value
                            fieldType = fieldNode.Attributes(ResourceLoader.GetResString(75662)).Value
                            schemaFields.Add(fieldName, fieldType)
                        End If
                    Next
                    If styleName = String.Empty Then
                        styleKey = ResourceLoader.GetResString(70833) & styleKey
                        m_StyleNodes.Add(styleKey, schemaFields)
                    Else
                        styleName = ResourceLoader.GetResString(70833) & styleName
                        m_StyleNodes.Add(styleName, schemaFields)
                    End If
                ElseIf childNode.Name = ResourceLoader.GetResString(127645) Then
                    ' Nested containers are entered only while the record cap allows. For example,
                    ' with m_Records at 101 and no registration, they are skipped entirely.
                    If m_RecordsLimited Or m_Records <= 100 Then
                        If Not TraverseNodes(childNode, outputPath, fileType) Then result = False
                    End If
                ElseIf childNode.Name = ResourceLoader.GetResString(75709) Or m_GeometryNames.Contains(childNode.Name) Then
                    stepProgressor.Message = ResourceLoader.GetResString(246447) & folderName & ResourceLoader.GetResString(74656) & placemarkCount.ToString & ResourceLoader.GetResString(64918) & total.ToString & ResourceLoader.GetResString(246464)
                    ' Polls the cancel tracker. The current placemark is still written, and the
                    ' loop exits at the next child.
                    continueFlag = trackCancel.Continue()
                    stepProgressor.Step()
                    placemarkCount = placemarkCount + 1
                    featureClassKey = String.Empty
                    styleKey = String.Empty
                    placemarkName = String.Empty
                    description = String.Empty
                    geometryType = String.Empty
                    ' Per-placemark state is reset, so values from the previous placemark never
                    ' leak into this one.
                    fieldValues = New Dictionary(Of String, String)
                    fieldTypes = New Dictionary(Of String, String)
                    styleFields = New Dictionary(Of String, String)
                    placemarkGeometry = Nothing
                    geometries = New Dictionary(Of IGeometryCollection, String)

                    ' The name and description are trimmed, and a missing element leaves an empty
                    ' string.
                    selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246503), nsmgr)
                    If selected IsNot Nothing Then
                        placemarkName = Trim(selected.InnerText)
                    Else
                        placemarkName = String.Empty
                    End If
                    selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246520), nsmgr)
                    If selected IsNot Nothing Then
                        description = Trim(selected.InnerText)
                    End If

                    'find the geometry element
                    selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246551), nsmgr)
                    ' Geometry is chosen in a fixed order of point, line, polygon, then
                    ' multi-geometry, and the first match wins. A parse failure is counted but the
                    ' type stays set, so a write is still attempted and InsertPlacemark logs the
                    ' failure.
                    If selected IsNot Nothing Then
                        geometryType = ResourceLoader.GetResString(16459)
                        placemarkGeometry = ReadGeometryAsPoint(selected)
                        If placemarkGeometry Is Nothing Then
                            failedCount = failedCount + 1
                        End If
                    Else
                        selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246570), nsmgr)
                        If selected IsNot Nothing Then
                            geometryType = ResourceLoader.GetResString(9338)
                            placemarkGeometry = ReadGeometryAsPolyline(selected)
                            If placemarkGeometry Is Nothing Then
                                failedCount = failedCount + 1
                            End If
                        Else
                            selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246599), nsmgr)
                            If selected IsNot Nothing Then
                                geometryType = ResourceLoader.GetResString(9171)
                                placemarkGeometry = ReadGeometryAsPolygon(selected)
                                If placemarkGeometry Is Nothing Then
                                    failedCount = failedCount + 1
                                End If
                            Else
                                selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246622), nsmgr)
                                If selected IsNot Nothing Then
                                    ' Multi-geometry: each supported part is read separately and
                                    ' stored with its own type. Unknown part names are ignored,
                                    ' and failed parts are counted and left out.
                                    geometryType = ResourceLoader.GetResString(75908)
                                    childType = String.Empty
                                    For partIndex = 0 To selected.ChildNodes.Count - 1
                                        part = selected.ChildNodes(partIndex)
                                        If part.Name = ResourceLoader.GetResString(16459) Then
                                            childType = ResourceLoader.GetResString(16459)
                                            placemarkGeometry = ReadGeometryAsPoint(part)
                                            If placemarkGeometry Is Nothing Then
                                                failedCount = failedCount + 1
                                            Else
                                                geometries.Add(placemarkGeometry, childType)
                                            End If
                                        ElseIf part.Name = ResourceLoader.GetResString(75935) Then
                                            childType = ResourceLoader.GetResString(9338)
                                            placemarkGeometry = ReadGeometryAsPolyline(part)
                                            If placemarkGeometry Is Nothing Then
                                                failedCount = failedCount + 1
                                            Else
                                                geometries.Add(placemarkGeometry, childType)
                                            End If
                                        ElseIf part.Name = ResourceLoader.GetResString(9171) Then
                                            childType = ResourceLoader.GetResString(9171)
                                            placemarkGeometry = ReadGeometryAsPolygon(part)
                                            If placemarkGeometry Is Nothing Then
                                                failedCount = failedCount + 1
                                            Else
                                                geometries.Add(placemarkGeometry, childType)
                                            End If
                                        End If
                                    Next
                                Else
                                    ' No supported geometry: the placemark is counted as
                                    ' unsupported and no row is written, because geometryType
                                    ' stays empty.
                                    unsupportedCount = unsupportedCount + 1
                                End If
                            End If
                        End If
                    End If

                    'attributes of the placemark
                    If childNode.Name = ResourceLoader.GetResString(75709) Then
                        selected = childNode.SelectSingleNode(ResourceLoader.GetResString(246657), nsmgr)
                        If selected IsNot Nothing Then
                            ' With schema data present, the attribute value is looked up as-is in
                            ' m_StyleNodes, whose keys carry the resource prefix. An unknown key
                            ' clears styleKey, so the placemark is written without schema fields.
                            schemaData = selected.SelectSingleNode(ResourceLoader.GetResString(246690), nsmgr)
                            If schemaData IsNot Nothing Then
                                styleKey = schemaData.Attributes(ResourceLoader.GetResString(75791)).Value
                                styleSource = ResourceLoader.GetResString(246719)
                                If m_StyleNodes.ContainsKey(styleKey) Then
                                    dataNodes = schemaData.SelectNodes(ResourceLoader.GetResString(246730), nsmgr)
                                    If dataNodes.Count > 0 Then
                                        fieldValues = ReadSimpleData(dataNodes)
                                    End If
                                Else
                                    styleKey = String.Empty
                                End If
                            Else
                                ' Without schema data, plain data elements are read, and every
                                ' name is typed as the default string type for the schema that
                                ' will be built for them.
                                dataNodes = selected.SelectNodes(ResourceLoader.GetResString(246759), nsmgr)
                                If dataNodes.Count > 0 Then
                                    fieldValues = ReadDataValues(dataNodes)
                                    If fieldValues.Count > 0 Then
                                        matched = False
                                        mapIndex = 1
                                        For Each valueKey As String In fieldValues.Keys
                                            fieldTypes.Add(valueKey, ResourceLoader.GetResString(76178))
                                        Next
                                        ' The candidate key is "folder<separator>1" unless an
                                        ' existing entry for the same folder is reused or a higher
                                        ' index is taken.
                                        styleKey = folderName & ResourceLoader.GetResString(63065) & mapIndex.ToString()
                                        styleSource = ResourceLoader.GetResString(246776)
                                        If m_StyleMapNodes.Count > 0 Then
                                            ' Reuses an entry of the same folder whose names all
                                            ' occur in this placemark. Example: with
                                            ' "Roads<separator>1" holding {a,b}, a placemark with
                                            ' {a,b,c} reuses it and c is not written. A placemark
                                            ' with only {a} does not match, takes index 2, and
                                            ' "Roads<separator>2" is added.
                                            For Each mapKey As String In m_StyleMapNodes.Keys
                                                keyParts = Split(mapKey, ResourceLoader.GetResString(63065))
                                                If keyParts(0) = folderName Then
                                                    existingTypes = m_StyleMapNodes(mapKey)
                                                    matched = SameKeys(existingTypes, fieldTypes)
                                                    If matched Then
                                                        styleKey = mapKey
                                                        Exit For
                                                    End If
                                                    mapIndex = CInt(keyParts(1)) + 1
                                                    styleKey = folderName & ResourceLoader.GetResString(63065) & mapIndex.ToString()
                                                End If
                                            Next
                                            If Not matched Then
                                                m_StyleMapNodes.Add(styleKey, fieldTypes)
                                            End If
                                        Else
                                            m_StyleMapNodes.Add(styleKey, fieldTypes)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Placemarks with their own schema use the prefix plus their element name
                        ' as key, and every schema field is read from their children.
                        styleKey = ResourceLoader.GetResString(70833) & childNode.Name
                        styleSource = ResourceLoader.GetResString(246719)
                        fieldValues = ReadFieldValues(childNode)
                    End If

                    'write the record(s)
                    If geometryType = ResourceLoader.GetResString(75908) Then
                        ' A multi-geometry writes one row per part, each into the feature class
                        ' for that part's type. For example, a point part and a polygon part land
                        ' in two different classes.
                        For Each partGeometry As IGeometryCollection In geometries.Keys
                            partType = geometries(partGeometry)
                            ' Example key with folder "Roads", a part type T and no schema:
                            ' "Roads<separator>T<separator>".
                            featureClassKey = folderName & ResourceLoader.GetResString(63065) & partType & ResourceLoader.GetResString(63065) & styleKey
                            If m_Placemarks.ContainsKey(featureClassKey) Then
                                featureClass = m_Placemarks(featureClassKey)
                            Else
                                ' The created class is cached even when it is Nothing. Later
                                ' placemarks with the same key then fail inside InsertPlacemark
                                ' and are logged there.
                                featureClass = CreateOutputFC(outputPath, fileType, folderName, partType, styleKey, styleSource)
                                m_Placemarks.Add(featureClassKey, featureClass)
                            End If
                            ' Field specs come from whichever dictionary registered the key. After
                            ' CreateOutputFC they hold "type<separator>outputName" values, which
                            ' InsertPlacemark needs.
                            If styleKey <> String.Empty Then
                                If styleSource = ResourceLoader.GetResString(246719) Then
                                    styleFields = m_StyleNodes(styleKey)
                                ElseIf styleSource = ResourceLoader.GetResString(246776) Then
                                    styleFields = m_StyleMapNodes(styleKey)
                                Else
                                    styleFields = Nothing
                                End If
                            Else
                                styleFields = Nothing
                            End If
                            InsertPlacemark(featureClass, partType, placemarkName, description, partGeometry, fieldValues, styleFields)
                        Next
                    ElseIf geometryType <> String.Empty Then
                        ' Single-geometry placemarks use the same key scheme and cache as
                        ' multi-geometry parts.
                        featureClassKey = folderName & ResourceLoader.GetResString(63065) & geometryType & ResourceLoader.GetResString(63065) & styleKey
                        If m_Placemarks.ContainsKey(featureClassKey) Then
                            featureClass = m_Placemarks(featureClassKey)
                        Else
                            featureClass = CreateOutputFC(outputPath, fileType, folderName, geometryType, styleKey, styleSource)
                            m_Placemarks.Add(featureClassKey, featureClass)
                        End If
                        If styleKey <> String.Empty Then
                            If styleSource = ResourceLoader.GetResString(246719) Then
                                styleFields = m_StyleNodes(styleKey)
                            ElseIf styleSource = ResourceLoader.GetResString(246776) Then
                                styleFields = m_StyleMapNodes(styleKey)
                            Else
                                styleFields = Nothing
                            End If
                        Else
                            styleFields = Nothing
                        End If
                        InsertPlacemark(featureClass, geometryType, placemarkName, description, placemarkGeometry, fieldValues, styleFields)
                    End If

                    ' The cap check runs after the write. InsertPlacemark also adds one per
                    ' inserted row, so with one row per placemark the counter exceeds 100 after
                    ' the 51st placemark.
                    m_Records = m_Records + 1
                    If Not m_RecordsLimited Then
                        If m_Records > 100 Then
                            If Not m_FirstLimit Then
                                DialogHelper.WriteLog(ResourceLoader.GetResString(246791), ResourceLoader.GetResString(247103), False)
                                m_FirstLimit = True
                            End If
                            ' Leaves only this level's loop. The enclosing level continues and
                            ' stops at its own next check.
                            Exit For
                        End If
                    End If
                End If
            Next

            ' Failures are reported once per container as a summary, not per placemark.
            If failedCount > 0 Then
                DialogHelper.WriteLog(ResourceLoader.GetResString(247146), ResourceLoader.GetResString(247233), False)
            End If
            If unsupportedCount > 0 Then
                DialogHelper.WriteLog(ResourceLoader.GetResString(247256), ResourceLoader.GetResString(247233), False)
            End If
        Catch ex As Exception
            ' Any exception ends this level's remaining children and marks the result False. The
            ' Finally block still runs.
            DialogHelper.WriteLog(ResourceLoader.GetResString(62936) & ex.Message, ResourceLoader.GetResString(247233), False)
            result = False
        Finally
            ' The dialog is hidden and released on every path, so an exception in a nested level
            ' does not leave a dialog open.
            If progressDlg IsNot Nothing Then
                progressDlg.HideDialog()
                NativeMethods.ReleaseCOMObject(progressDlg)
            End If
        End Try
        Return result
    End Function

#End Region

#Region "Geometry"

    'Reads the coordinates of a Point element and creates the PointZ geometry for this Placemark
    Private Function ReadGeometryAsPoint(ByRef node As XmlNode) As IGeometryCollection
        Try
            ' The initial bag is only a default. The parsed point collection is what gets
            ' returned.
            Dim bag As IGeometryCollection = New GeometryBag
            Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(m_xmlTable)
            nsmgr.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
            ' A missing coordinates element leaves pntNode as Nothing, and InnerXml then throws,
            ' which the Catch turns into Nothing.
            Dim pntNode As XmlNode = node.SelectSingleNode(ResourceLoader.GetResString(247343), nsmgr)
            Dim geoms As IPointCollection = CreateShapeCoordinates(pntNode.InnerXml)

            If geoms Is Nothing Then
                Return Nothing
            ElseIf geoms.PointCount > 0 Then
                bag = geoms
                Return bag
            End If

            ' If we got this far, just return nothing
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    'Reads the coordinates of a line element and creates the point list for the PolylineZ of this Placemark
    Private Function ReadGeometryAsPolyline(ByRef node As XmlNode) As IGeometryCollection
        Try
            ' Same steps as the point reader. The difference between point and line comes only
            ' from the type string InsertPlacemark receives, which turns all points into one path
            ' in order.
            Dim bag As IGeometryCollection = New GeometryBag
            Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(m_xmlTable)
            nsmgr.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
            Dim pntNode As XmlNode = node.SelectSingleNode(ResourceLoader.GetResString(247343), nsmgr)
            Dim geoms As IPointCollection = CreateShapeCoordinates(pntNode.InnerXml)

            If geoms Is Nothing Then
                Return Nothing
            ElseIf geoms.PointCount > 0 Then
                bag = geoms
                Return bag
            End If

            ' If we got this far, just return nothing
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    'Reads the boundaries of a polygon element, one point list for each boundary
    Private Function ReadGeometryAsPolygon(ByRef node As XmlNode) As IGeometryCollection
        Try
            ' Each boundary becomes one point collection in the bag, in document order, and
            ' InsertPlacemark turns each into a ring.
            Dim bag As IGeometryCollection = New GeometryBag
            Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(m_xmlTable)
            nsmgr.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
            Dim coordsNode As XmlNode
            Dim boundaryPoints As IPointCollection

            ' Children are iterated as XmlElement. This relies on the reader settings that drop
            ' whitespace and comment nodes.
            For Each boundary As XmlElement In node.ChildNodes
                ' Only the two resource-named boundary kinds are read. A boundary without a
                ' coordinates element throws, and the whole polygon becomes Nothing.
                If boundary.Name = ResourceLoader.GetResString(75986) Or boundary.Name = ResourceLoader.GetResString(76058) Then
                    coordsNode = boundary.SelectSingleNode(ResourceLoader.GetResString(247374), nsmgr)
                    boundaryPoints = CreateShapeCoordinates(coordsNode.InnerXml)
                    ' A boundary whose parse failed is skipped. An empty collection is still
                    ' added, and InsertPlacemark drops rings with two or fewer points.
                    If boundaryPoints IsNot Nothing Then
                        bag.AddGeometry(boundaryPoints)
                    End If
                End If
            Next

            ' A polygon with no readable boundary returns Nothing, so the caller counts a failure.
            If bag.GeometryCount > 0 Then
                Return bag
            End If

            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Reads the input coordinates (Long/Lat/Z) and returns the PointCollection generated
    'A missing Z coordinate is set to 0
    Private Function CreateShapeCoordinates(ByRef coordsNodeText As String) As IPointCollection
        Dim x As Double
        Dim y As Double
        Dim success As Boolean
        Dim z As Double
        ' Invariant culture makes "12.5" parse the same way whatever the user's regional settings
        ' are.
        Dim formatProvider As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture

        Try
            Dim zAware As IZAware
            Dim parsedCoords() As String
            Dim coordParts() As String
            Dim singleCoord As String
            Dim pnt As IPoint
            Dim filterText As String
            ' Used only as a container of Z-aware points. The callers decide which geometry is
            ' built from them.
            Dim points As IPointCollection = New Multipoint

            ' Two resource-defined regex passes normalise the separators: one between tuples and
            ' one between values inside a tuple. The text is then split into tuples.
            filterText = Regex.Replace(coordsNodeText, ResourceLoader.GetResString(247435), ResourceLoader.GetResString(67119))
            filterText = Regex.Replace(filterText, ResourceLoader.GetResString(93122), ResourceLoader.GetResString(66455))
            parsedCoords = Split(Trim(filterText), ResourceLoader.GetResString(67119))

            If parsedCoords.Length > 0 Then
                For Loop1 As Integer = 0 To parsedCoords.Length - 1

                    ' Blank tuples, for example from doubled separators, are skipped.
                    singleCoord = Trim(parsedCoords(Loop1))

                    If Len(Trim(singleCoord)) > 0 Then
                        coordParts = Split(singleCoord, ResourceLoader.GetResString(66455))

                        ' A tuple needs at least two values that both parse, or it is dropped
                        ' without being counted. For example, values "10.5","abc" are dropped.
                        If UBound(coordParts) > 0 Then
                            If Double.TryParse(coordParts(0), System.Globalization.NumberStyles.Any, formatProvider, x) And Double.TryParse(coordParts(1), System.Globalization.NumberStyles.Any, formatProvider, y) Then
                                success = True
                            Else
                                success = False
                            End If
                        Else
                            success = False
                        End If

                        If success Then
                            ' Z is read only when there are exactly three values. For example,
                            ' "10.5","20.25","100" gives (10.5, 20.25, 100). Two values, four
                            ' values or an unparsable third value give Z = 0.
                            If UBound(coordParts) = 2 Then
                                If Not Double.TryParse(coordParts(2), System.Globalization.NumberStyles.Any, formatProvider, z) Then
                                    z = 0
                                End If
                            Else
                                z = 0
                            End If
                            pnt = New Point()
                            pnt.PutCoords(x, y)
                            ' The point is made Z-aware before its Z is assigned, so the value is
                            ' kept in the output.
                            zAware = pnt
                            zAware.ZAware = True
                            pnt.Z = z
                            points.AddPoint(pnt)
                        End If
                    End If
                Next
            Else
                Return Nothing
            End If

            ' The whole collection is marked Z-aware. Input with no valid tuple returns an empty
            ' collection, not Nothing, so callers check PointCount.
            zAware = points
            zAware.ZAware = True
            Return points
        Catch ex As Exception
            ' Any exception, including a Nothing input, returns Nothing.
            Return Nothing
        End Try
    End Function

#End Region

#Region "Attribute values"

    'Values of SimpleData elements keyed by field name
    Private Function ReadSimpleData(ByRef dataNodes As XmlNodeList) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        Dim key As String
        Dim value As String
        For Each dataNode As XmlNode In dataNodes
            ' The key comes from the resource-named attribute. A missing attribute throws, and a
            ' repeated name makes Add throw. Either one abandons the calling container through its
            ' Catch.
            key = dataNode.Attributes(ResourceLoader.GetResString(75621)).Value
            value = dataNode.InnerText
            values.Add(key, value)
        Next
        Return values
    End Function

    'Values of the child elements named by the fields of the node's schema
    Private Function ReadFieldValues(ByRef node As XmlNode) As Dictionary(Of String, String)
        Dim xpath As String
        Dim valueNode As XmlNode
        Dim value As String
        Dim schemaFields As Dictionary(Of String, String)
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(m_xmlTable)
        nsmgr.AddNamespace(ResourceLoader.GetResString(172000), m_defaultNS)
        Dim values As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' The schema must have been registered under the prefix plus this element name by an
        ' earlier schema element. Otherwise the lookup throws KeyNotFoundException.
        Dim styleKey As String = ResourceLoader.GetResString(70833) & node.Name
        schemaFields = m_StyleNodes(styleKey)
        ' Only the keys are used, so this also works after CreateOutputFC has rewritten the
        ' values.
        For Each fieldKey As String In schemaFields.Keys
            ' Every schema field gets an entry. A field with no matching child element is stored
            ' as an empty string.
            xpath = ResourceLoader.GetResString(247442) & fieldKey
            valueNode = node.SelectSingleNode(xpath, nsmgr)
            If valueNode IsNot Nothing Then
                value = valueNode.InnerText
            Else
                value = String.Empty
            End If
            values.Add(fieldKey, value)
        Next
        Return values
    End Function

    'Values of Data elements keyed by field name, first value wins
    Private Function ReadDataValues(ByRef dataNodes As XmlNodeList) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        Dim key As String
        Dim value As String
        For Each dataNode As XmlNode In dataNodes
            ' The value comes from the resource-named child element. A missing child leaves the
            ' indexer returning Nothing, and InnerText then throws.
            key = dataNode.Attributes(ResourceLoader.GetResString(75621)).Value
            value = dataNode(ResourceLoader.GetResString(247451)).InnerText
            ' The first occurrence of a name wins, and later duplicates are ignored without error.
            If Not values.ContainsKey(key) Then
                values.Add(key, value)
            End If
        Next
        Return values
    End Function

    'True when every key of the first dictionary is found in the second one
    Private Function SameKeys(ByRef first As Dictionary(Of String, String), ByRef second As Dictionary(Of String, String)) As Boolean
        ' One-way test: True when first is a subset of second. For example, {a,b} against {a,b,c}
        ' is True, the reverse is False, and an empty first is always True.
        For Each key As String In first.Keys
            If Not second.ContainsKey(key) Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "Layer creation"
    ''' <summary>
    ''' Creates one feature class per distinct key in m_Placemarks: an OID field, a Z-enabled shape
    ''' field, name and description, and the schema's fields. It logs and returns Nothing on any
    ''' failure.
    ''' </summary>
    Private Function CreateOutputFC(ByVal outputPath As String, ByVal fileType As String, ByVal folderName As String, ByVal geometryType As String, ByVal styleKey As String, ByVal styleSource As String) As IFeatureClass
        Dim exists As Boolean
        Dim result As IFeatureClass
        Dim newFeatureClass As IFeatureClass = Nothing
        Dim newFeatureWorkspace As IFeatureWorkspace = Nothing
        Dim pSR As ISpatialReference2
        Dim featurename As String = String.Empty
        Dim shapePath As String = String.Empty
        Dim factoryObject As Object
        Dim pField As IField
        Dim fieldEdit As IFieldEdit
        Dim fields As IFields
        Dim fieldsEdit As IFieldsEdit
        Dim geomDef As IGeometryDef
        Dim geomDefEdit As IGeometryDefEdit
        Dim spatialRefEnv As SpatialReferenceEnvironment
        Dim newWorkspaceFactory As IWorkspaceFactory
        Dim factoryType As Type
        Dim newInputWorkspace As IWorkspace2
        Dim nameIndex As Integer
        Dim styleFields As Dictionary(Of String, String)
        Dim fieldSpec() As String
        Dim fieldLength As Integer
        Dim fieldScale As Integer

        Try
            spatialRefEnv = New SpatialReferenceEnvironment
            ' Geographic WGS 1984 with its origin at (-180, -90) and 1,000,000 units per degree, a
            ' resolution of one millionth of a degree. The Z domain covers -1,000,000 to
            ' 1,000,000.
            pSR = CType(spatialRefEnv, ISpatialReferenceFactory).CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            pSR.SetFalseOriginAndUnits(-180, -90, 1000000)
            pSR.SetZDomain(-1000000, 1000000)

            newWorkspaceFactory = Nothing

            ' The two database categories load their workspace factory by resource ProgID and open
            ' the output path.
            If fileType = ResourceLoader.GetResString(127658) Or fileType = ResourceLoader.GetResString(127691) Then
                If fileType = ResourceLoader.GetResString(127658) Then
                    factoryType = Type.GetTypeFromProgID(ResourceLoader.GetResString(66274))
                    factoryObject = Activator.CreateInstance(factoryType)
                    newWorkspaceFactory = DirectCast(factoryObject, IWorkspaceFactory)
                ElseIf fileType = ResourceLoader.GetResString(127691) Then
                    factoryType = Type.GetTypeFromProgID(ResourceLoader.GetResString(66191))
                    factoryObject = Activator.CreateInstance(factoryType)
                    newWorkspaceFactory = DirectCast(factoryObject, IWorkspaceFactory)
                End If
                newFeatureWorkspace = newWorkspaceFactory.OpenFromFile(outputPath, 0)
                newInputWorkspace = newFeatureWorkspace
                featurename = folderName
                ' The feature class name is made unique by appending digits. If "Roads" and
                ' "Roads1" exist, "Roads2" is used.
                exists = newInputWorkspace.NameExists(esriDatasetType.esriDTFeatureClass, folderName)
                If exists Then
                    nameIndex = 0
                    Do While exists
                        nameIndex = nameIndex + 1
                        featurename = folderName & CStr(nameIndex)
                        exists = newInputWorkspace.NameExists(esriDatasetType.esriDTFeatureClass, featurename)
                    Loop
                End If
            ElseIf fileType = ResourceLoader.GetResString(127645) Then
                factoryType = Type.GetTypeFromProgID(ResourceLoader.GetResString(66091))
                factoryObject = Activator.CreateInstance(factoryType)
                newWorkspaceFactory = DirectCast(factoryObject, IWorkspaceFactory)
                featurename = folderName
                shapePath = outputPath & ResourceLoader.GetResString(246195) & folderName & ResourceLoader.GetResString(66590)
                exists = FieldHelper.FileExists(shapePath)
                If exists Then
                    nameIndex = 0
                    Do While exists
                        nameIndex = nameIndex + 1
                        featurename = folderName & CStr(nameIndex)
                        shapePath = outputPath & ResourceLoader.GetResString(246195) & featurename & ResourceLoader.GetResString(66590)
                        exists = FieldHelper.FileExists(shapePath)
                    Loop
                End If
                newFeatureWorkspace = newWorkspaceFactory.OpenFromFile(outputPath, 0)
            End If

            fields = New Fields
            fieldsEdit = CType(fields, IFieldsEdit)

            geomDef = New GeometryDef
            geomDefEdit = CType(geomDef, IGeometryDefEdit)
            ' The geometry type follows the type string. Z is on and M is off, matching the
            ' Z-aware geometries built in InsertPlacemark.
            With geomDefEdit
                If geometryType = ResourceLoader.GetResString(9171) Then
                    .GeometryType = esriGeometryType.esriGeometryPolygon
                ElseIf geometryType = ResourceLoader.GetResString(9338) Then
                    .GeometryType = esriGeometryType.esriGeometryPolyline
                ElseIf geometryType = ResourceLoader.GetResString(16459) Then
                    .GeometryType = esriGeometryType.esriGeometryPoint
                ElseIf geometryType = ResourceLoader.GetResString(54208) Then
                    .GeometryType = esriGeometryType.esriGeometryMultipoint
                End If

                .SpatialReference = pSR
                'Z values and no M
                .HasM = False
                .HasZ = True
            End With

            pField = New Field
            fieldEdit = CType(pField, IFieldEdit)
            ' The OID field name comes from resources.
            fieldEdit.Name = ResourceLoader.GetResString(66510)
            fieldEdit.Type = esriFieldType.esriFieldTypeOID
            fieldsEdit.AddField(pField)

            pField = New Field
            fieldEdit = CType(pField, IFieldEdit)
            ' The shape field name is the same resource later passed to CreateFeatureClass as the
            ' shape field, and it is renamed away in BuildFieldNames if a schema field uses it.
            fieldEdit.Name = ResourceLoader.GetResString(169051)
            fieldEdit.Type = esriFieldType.esriFieldTypeGeometry
            fieldEdit.GeometryDef = geomDefEdit
            fieldsEdit.AddField(pField)

            newFeatureClass = newFeatureWorkspace.CreateFeatureClass(featurename, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, ResourceLoader.GetResString(169051), "")

            If newFeatureClass IsNot Nothing Then
                ' The widths 100 and 250 match the truncation InsertPlacemark applies to name and
                ' description.
                StringConversionTool(newFeatureClass, ResourceLoader.GetResString(247462), ResourceLoader.GetResString(76178), 100, 0, ResourceLoader.GetResString(7868), 0)
                StringConversionTool(newFeatureClass, ResourceLoader.GetResString(247477), ResourceLoader.GetResString(76178), 250, 0, ResourceLoader.GetResString(7868), 0)

                If styleKey <> String.Empty Then
                    styleFields = New Dictionary(Of String, String)
                    If styleSource = ResourceLoader.GetResString(246719) Then
                        styleFields = m_StyleNodes(styleKey)
                    Else
                        styleFields = m_StyleMapNodes(styleKey)
                    End If
                    If styleFields IsNot Nothing Then
                        ' Turns each value into "type<separator>outputName". On a repeat call for
                        ' the same key, the stored value already carries a name, so the new name
                        ' is appended third and both this method and InsertPlacemark read the
                        ' earlier name at index 1.
                        styleFields = BuildFieldNames(styleFields, fileType)
                        For Each fieldKey As String In styleFields.Keys
                            fieldSpec = Split(styleFields(fieldKey), ResourceLoader.GetResString(63065))
                            ' The size depends on the type group. String types and unknown types
                            ' get length 50, the two floating types 16 with scale 8, the two
                            ' integer types 16, and the two small-integer types 8.
                            If fieldSpec(0) = ResourceLoader.GetResString(76178) Or fieldSpec(0) = ResourceLoader.GetResString(247494) Then
                                fieldLength = 50
                                fieldScale = 0
                            ElseIf fieldSpec(0) = ResourceLoader.GetResString(76154) Or fieldSpec(0) = ResourceLoader.GetResString(76167) Then
                                fieldLength = 16
                                fieldScale = 8
                            ElseIf fieldSpec(0) = ResourceLoader.GetResString(69874) Or fieldSpec(0) = ResourceLoader.GetResString(247509) Then
                                fieldLength = 16
                                fieldScale = 0
                            ElseIf fieldSpec(0) = ResourceLoader.GetResString(247518) Or fieldSpec(0) = ResourceLoader.GetResString(247529) Then
                                fieldLength = 8
                                fieldScale = 0
                            Else
                                fieldLength = 50
                                fieldScale = 0
                            End If
                            StringConversionTool(newFeatureClass, fieldSpec(1), fieldSpec(0), fieldLength, fieldScale, ResourceLoader.GetResString(7868), 0)
                        Next
                    End If
                    ' The rewritten specs are stored back, so InsertPlacemark can map each source
                    ' name to its output field name.
                    If styleSource = ResourceLoader.GetResString(246719) Then
                        m_StyleNodes(styleKey) = styleFields
                    Else
                        m_StyleMapNodes(styleKey) = styleFields
                    End If
                End If
            End If
            result = newFeatureClass

        Catch ex As Exception
            ' The log combines the VB error description with the native log text.
            DialogHelper.WriteLog(ResourceLoader.GetResString(62936) & Err.Description & NativeMethods.GetLogText(), ResourceLoader.GetResString(247542), False)
            result = Nothing
        End Try
        Return result
    End Function

    'Builds unique output field names; each value becomes "type<separator>fieldname"
    Private Function BuildFieldNames(ByRef styleFields As Dictionary(Of String, String), ByRef fileType As String) As Dictionary(Of String, String)
        Dim usedNames As List(Of String)
        Dim result As Dictionary(Of String, String)
        Dim fieldName As String = String.Empty
        Dim cleanName As String
        Dim suffix As Integer
        usedNames = New List(Of String)
        result = New Dictionary(Of String, String)
        For Each fieldKey As String In styleFields.Keys
            ' Names are cleaned with the same pattern used for folder names.
            cleanName = Regex.Replace(fieldKey, ResourceLoader.GetResString(246415), ResourceLoader.GetResString(67122))
            ' Names over 10 characters are cut to 10 only for the file-based category, and
            ' database categories keep them whole.
            If Len(cleanName) > 10 Then
                If fileType = ResourceLoader.GetResString(127645) Then
                    fieldName = Strings.Left(cleanName, 10)
                Else
                    fieldName = cleanName
                End If
            ElseIf UCase(cleanName) = ResourceLoader.GetResString(169062) Then
                fieldName = ResourceLoader.GetResString(99263)
            ElseIf UCase(cleanName) = ResourceLoader.GetResString(66517) Then
                fieldName = ResourceLoader.GetResString(99263)
            ElseIf UCase(cleanName) = ResourceLoader.GetResString(169051) Then
                fieldName = ResourceLoader.GetResString(244926)
            Else
                fieldName = cleanName
            End If
            ' Duplicate names get a numeric suffix. For the file-based category, "temperature_a"
            ' and "temperature_b" both cut to "temperatur", and the second becomes "temperat1".
            ' The loop stops after suffix 98 and keeps its last candidate.
            If usedNames.Contains(fieldName) Then
                suffix = 1
                Do While usedNames.Contains(fieldName)
                    If fileType = ResourceLoader.GetResString(127645) Then
                        fieldName = Strings.Left(cleanName, 8) & CStr(suffix)
                    Else
                        fieldName = cleanName & CStr(suffix)
                    End If
                    suffix = suffix + 1
                    If suffix > 98 Then
                        Exit Do
                    End If
                Loop
            End If
            usedNames.Add(fieldName)
            ' The result keeps the original source name as key, which is what the placemark value
            ' dictionaries use.
            result.Add(fieldKey, styleFields(fieldKey) & ResourceLoader.GetResString(63065) & fieldName)
        Next
        Return result
    End Function
#End Region

#Region "Add New Fields"
    ''' <summary>
    ''' Adds one field unless a field with that name already exists. The type groups match those in
    ''' CreateOutputFC. Errors are swallowed, so a field that could not be added is simply absent,
    ''' and InsertPlacemark skips values for it.
    ''' </summary>
    Private Sub StringConversionTool(ByVal outputFC As IFeatureClass, ByVal newField As String, ByVal newFieldType As String, ByVal dbfLength As Integer, ByVal dbfPrecision As Integer, ByVal DefValue As String, ByVal defNumber As Integer)
        Try
            Dim newField1 As IField = New Field
            Dim newFieldEdit As IFieldEdit = CType(newField1, IFieldEdit)

            'field already existing, do nothing
            If outputFC.FindField(newField) <> -1 Then
                Return
            End If

            With newFieldEdit
                .Editable = True
                ' Precision and Length both take the given length. Scale is set only for the
                ' floating types.
                .Precision = dbfLength
                .Length = dbfLength
                .IsNullable = True
                .Name = newField

                If newFieldType = ResourceLoader.GetResString(76178) Or newFieldType = ResourceLoader.GetResString(247494) Then
                    .Type = esriFieldType.esriFieldTypeString
                    ' String fields default to DefValue and numeric fields to defNumber.
                    .DefaultValue = DefValue
                ElseIf newFieldType = ResourceLoader.GetResString(76154) Or newFieldType = ResourceLoader.GetResString(76167) Then
                    .Type = esriFieldType.esriFieldTypeDouble
                    .Scale = dbfPrecision
                    .DefaultValue = defNumber
                ElseIf newFieldType = ResourceLoader.GetResString(69874) Or newFieldType = ResourceLoader.GetResString(247509) Then
                    .Type = esriFieldType.esriFieldTypeInteger
                    .DefaultValue = defNumber
                ElseIf newFieldType = ResourceLoader.GetResString(247518) Or newFieldType = ResourceLoader.GetResString(247529) Then
                    .Type = esriFieldType.esriFieldTypeSmallInteger
                    .DefaultValue = defNumber
                Else
                    .Type = esriFieldType.esriFieldTypeString
                    .DefaultValue = DefValue
                End If
            End With
            outputFC.AddField(newField1)

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Insert the placemark record"
    ''' <summary>
    ''' Writes one feature through an insert cursor. It builds the final geometry from the collected
    ''' points by type and fills name, description and the schema fields that exist in the class.
    ''' </summary>
    Private Sub InsertPlacemark(ByVal outTable As IFeatureClass, ByVal geometryType As String, ByVal placemarkName As String, ByVal description As String, ByVal pgeomColl As IGeometryCollection, ByRef fieldValues As Dictionary(Of String, String), ByRef styleFields As Dictionary(Of String, String))
        Dim descIndex As Integer
        Dim nameIndex As Integer
        Dim pFeature As IFeatureBuffer
        Dim pCursor As IFeatureCursor = Nothing
        pFeature = Nothing
        Dim field As IField = Nothing
        Dim zAware As IZAware
        Dim stylefield As String
        Dim value As String
        Dim lastTick As Double
        Dim firstTick As Double
        Dim outGeom As IGeometry
        Dim outPoint As IPoint
        Dim outPolyline As IPolyline
        Dim outPolylinePath As IPointCollection
        Dim ringPoints As IPointCollection
        Dim polygonParts As IGeometryCollection
        Dim lineSegment As ILine
        Dim segm As ISegmentCollection
        Dim startPoint As IPoint
        Dim endPoint As IPoint
        Dim topoOp As ITopologicalOperator2
        Dim fsplit() As String

        Try
            firstTick = DateAndTime.Timer
            ' The name and description indexes are looked up for each row. A value of -1 means the
            ' field is absent, and its value is skipped.
            nameIndex = outTable.FindField(ResourceLoader.GetResString(247462))
            descIndex = outTable.FindField(ResourceLoader.GetResString(247477))
            ' A buffered insert cursor is opened per call and flushed right after its single
            ' insert, so every row is committed before the method returns.
            pCursor = outTable.Insert(True)
            pFeature = outTable.CreateFeatureBuffer()

            If geometryType = ResourceLoader.GetResString(16459) Then
                outPoint = New Point
                ' Only the first point is used. An empty point leaves the shape unset, and the row
                ' is still inserted.
                outGeom = pgeomColl.Geometry(0)
                outPoint = outGeom  'returns just one
                If Not outPoint.IsEmpty Then
                    zAware = outPoint
                    zAware.ZAware = True
                    ' When NativeMethods.ZeroZField returns True for the point, its Z is set to 0.
                    If NativeMethods.ZeroZField(outPoint) Then
                        outPoint.Z = 0
                    End If
                    pFeature.Shape = outPoint
                End If
            ElseIf geometryType = ResourceLoader.GetResString(9338) Then
                outPolyline = New Polyline
                outPolylinePath = New Polyline
                ' All points go into one path in their order in the file.
                For I As Integer = 0 To pgeomColl.GeometryCount - 1
                    outPolylinePath.AddPoint(pgeomColl.Geometry(I))
                Next
                outPolyline = outPolylinePath
                zAware = outPolyline
                zAware.ZAware = True
                pFeature.Shape = outPolyline
            ElseIf geometryType = ResourceLoader.GetResString(9171) Then
                polygonParts = New Polygon
                For I As Integer = 0 To pgeomColl.GeometryCount - 1
                    ' Each point collection becomes one ring. With more than two points, the first
                    ' point is appended to close it and a line is added between each consecutive
                    ' pair. For example, A,B,C becomes A,B,C,A with segments AB, BC and CA.
                    ' Collections with two or fewer points are dropped.
                    segm = New Ring
                    ringPoints = pgeomColl.Geometry(I)
                    If ringPoints.PointCount > 2 Then
                        'close the ring
                        ringPoints.AddPoint(ringPoints.Point(0))
                        For Loop2 As Integer = 0 To ringPoints.PointCount - 2
                            startPoint = ringPoints.Point(Loop2)
                            endPoint = ringPoints.Point(Loop2 + 1)
                            lineSegment = New Line()
                            lineSegment.PutCoords(startPoint, endPoint)
                            segm.AddSegment(lineSegment)
                        Next
                        zAware = segm
                        zAware.ZAware = True
                        polygonParts.AddGeometries(1, CType(segm, IGeometry))
                    End If
                Next
                If polygonParts IsNot Nothing Then
                    Dim polygonZ As IZAware = polygonParts
                    polygonZ.ZAware = True
                    topoOp = polygonParts
                    ' The polygon is marked as not known to be simple before Simplify runs.
                    ' Simplify then sets ring orientation and cleans up the rings, so the file's
                    ' outer and inner order does not need to be right.
                    topoOp.IsKnownSimple = False
                    topoOp.Simplify()
                End If
                pFeature.Shape = polygonParts
            End If

            lastTick = DateAndTime.Timer
            ' Only geometry construction time is added to the running total.
            m_TimeDifference += (lastTick - firstTick)

            If nameIndex <> -1 Then
                ' Name and description are cut to the widths CreateOutputFC gives them.
                pFeature.Value(nameIndex) = Strings.Left(placemarkName, 100)
            End If
            If descIndex <> -1 Then
                pFeature.Value(descIndex) = Strings.Left(description, 250)
            End If

            If fieldValues IsNot Nothing Then
                For Each fieldKey As String In fieldValues.Keys
                    ' Only source names present in the schema specs are written, to the output
                    ' name stored at index 1 of the spec. Other values are dropped.
                    If styleFields.ContainsKey(fieldKey) Then
                        fsplit = Split(styleFields(fieldKey), ResourceLoader.GetResString(63065))
                        stylefield = fsplit(1)
                        value = fieldValues(fieldKey)
                        If value IsNot Nothing Then
                            nameIndex = outTable.FindField(stylefield)
                            If nameIndex <> -1 Then
                                field = outTable.Fields.Field(nameIndex)
                                If field.Editable Then
                                    ' The numeric field types come before the string type in the
                                    ' field-type enumeration. Text that does not parse as a number
                                    ' is replaced by a resource value before conversion.
                                    If field.Type < esriFieldType.esriFieldTypeString Then
                                        'validate numeric value
                                        If Not Double.TryParse(Trim(value), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, Nothing) Then
                                            value = ResourceLoader.GetResString(74199)
                                        End If
                                    End If
                                    If field.Type = esriFieldType.esriFieldTypeInteger Then
                                        pFeature.Value(nameIndex) = CLng(value)
                                    ElseIf field.Type = esriFieldType.esriFieldTypeSmallInteger Then
                                        pFeature.Value(nameIndex) = CInt(value)
                                    ElseIf field.Type = esriFieldType.esriFieldTypeDouble Or field.Type = esriFieldType.esriFieldTypeSingle Then
                                        ' Doubles are parsed with invariant culture, like the
                                        ' coordinates.
                                        pFeature.Value(nameIndex) = Double.Parse(Trim(value), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture)
                                    Else
                                        ' Text values are cut to 50 characters, the length
                                        ' CreateOutputFC gives string fields.
                                        pFeature.Value(nameIndex) = Strings.Left(value, 50)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            pCursor.InsertFeature(pFeature)
            pCursor.Flush()

            ' Counted only after a successful insert, in addition to the per-placemark count in
            ' TraverseNodes.
            m_Records = m_Records + 1
        Catch ex As Exception
            ' Any failure, such as a Nothing feature class or geometry, is logged, and the row is
            ' not written.
            DialogHelper.WriteLog(ResourceLoader.GetResString(62936) & Err.Description & NativeMethods.GetLogText(), ResourceLoader.GetResString(247571), False)
        Finally
            ' The cursor and buffer are released on every path, including when creation failed and
            ' they are Nothing.
            NativeMethods.ReleaseCOMObject(pCursor)
            NativeMethods.ReleaseCOMObject(pFeature)
        End Try

    End Sub
#End Region

End Class
End Namespace
