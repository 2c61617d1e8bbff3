' The host's part: the program's start. It stands in for the desktop GIS that loads the extension.
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.BaseClasses

Public Module Program
    ''' <summary>The extension's command bars and commands, created by their classes as the host creates its registered ones.</summary>
    Private Function Bars() As BaseCommandBar()
        Return {New JalneVik.ETGWToolbar, New JalneVik.ETGWMenu}
    End Function
    Private Function Commands() As ICommand()
        Return {New JalneVik.CYVOVOCommand, New JalneVik.CYVOVOAbout, New JalneVik.CYVOVOAlternative, New JalneVik.ETGWHelp, New JalneVik.ETGWPurchase,
                New JalneVik.ETGWRegister, New JalneVik.ETGWRequest, New JalneVik.ETGWSettings, New JalneVik.ETGWViewLog}
    End Function

    ''' <summary>
    ''' No arguments, or shapefiles and TIN folders: the main window with a layer each. "tools": the
    ''' factory's tool names. "tool NAME value...": runs one tool and prints its messages; the result
    ''' is 1 when a message is an error.
    ''' </summary>
    <STAThread()> Public Function Main(ByVal args() As String) As Integer
        If args.Length = 1 AndAlso args(0) = "tools" Then Return ListTools()
        If args.Length > 1 AndAlso args(0) = "tool" Then Return RunTool(args(1), args.Skip(2).ToArray())
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, AddressOf ShowError
        Application.Run(MainWindow(args))
        Return 0
    End Function

    ''' <summary>The map's layers in a list, a bar with the command bars' captions, a button a command and the embedded tool control.</summary>
    Public Function MainWindow(ByVal shapefiles() As String) As Form
        Dim app As New AppRef
        Dim map As IMap = CType(app.Document, IMxDocument).FocusMap
        Dim win As New Form With {.Text = "ArcMap", .Width = 900, .Height = 600}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        Dim toc As New ListBox With {.Dock = DockStyle.Left, .Width = 250}
        For Each f In shapefiles
            Dim layer As ILayer = OpenLayer(f)
            map.AddLayer(layer)
            toc.Items.Add(layer.Name)
        Next
        For Each cmdBar In Bars()
            bar.Controls.Add(New Label With {.Text = cmdBar.Caption, .AutoSize = True})
        Next
        For Each cmd In Commands()
            cmd.OnCreate(app)
            Dim btn As New Button With {.Text = cmd.Caption, .Image = cmd.Bitmap, .AutoSize = True, .Enabled = cmd.Enabled}
            AddHandler btn.Click, Sub() Click(cmd)
            bar.Controls.Add(btn)
            If TypeOf cmd Is IToolControl Then
                Dim hWnd As Integer = CType(cmd, IToolControl).hWnd
                If hWnd <> 0 Then bar.Controls.Add(Control.FromHandle(New IntPtr(hWnd)))
            End If
        Next
        win.Controls.Add(toc)
        win.Controls.Add(bar)
        Return win
    End Function

    ''' <summary>Runs a command's OnClick; an exception it throws is shown in a message, as the host does, and the window keeps running.</summary>
    Private Sub Click(ByVal cmd As ICommand)
        Try
            cmd.OnClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, cmd.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>An exception raised in an event of a form (a page move, an edit, a button) is shown in a message, as the host does, and the program keeps running.</summary>
    Public Sub ShowError(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        MessageBox.Show(e.Exception.Message, "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>The layer for an argument: a TIN layer for a folder (in the host a TIN is a folder), a feature layer for a shapefile.</summary>
    Public Function OpenLayer(ByVal f As String) As ILayer
        If Directory.Exists(f) Then
            Dim tin As New TinClass(f)
            Return New TinLayer With {.Dataset = tin, .Name = tin.Name}
        End If
        Dim ws = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(f)), 0), IFeatureWorkspace)
        Dim layer As New FeatureLayer With {.FeatureClass = ws.OpenFeatureClass(Path.GetFileNameWithoutExtension(f))}
        layer.Name = layer.FeatureClass.AliasName
        Return layer
    End Function

    ''' <summary>Prints the name of each tool the factory lists.</summary>
    Private Function ListTools() As Integer
        Dim factory As IGPFunctionFactory = New JalneVik.LORBEVANFactory
        Dim names = CType(factory.GetFunctionNames(), IArray)
        For i = 0 To names.Count - 1
            Console.WriteLine(CType(names.Element(i), IGPName).Name)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Refuses a tool that is not licensed, as the toolbox does; otherwise fills the tool's parameters from the
    ''' values in order (Fill), validates, executes when valid, and prints the messages between the toolbox's own opening and closing lines.
    ''' </summary>
    Private Function RunTool(ByVal name As String, ByVal values() As String) As Integer
        Dim factory As IGPFunctionFactory = New JalneVik.LORBEVANFactory
        Dim tool As IGPFunction = factory.GetFunction(name)
        If tool Is Nothing Then Console.WriteLine("No tool " & name) : Return 1
        Console.WriteLine("Executing: " & name & " " & String.Join(" ", values))
        If Not tool.IsLicensed Then Console.WriteLine("ERROR: The tool is not licensed.") : Console.WriteLine("Failed to execute (" & name & ").") : Return 1
        Dim params As IArray = tool.ParameterInfo
        Dim env As New GPEnvironmentManager
        Dim failed As Boolean = Fill(params, values) OrElse Print(tool.Validate(params, True, env))
        If Not failed Then
            Dim messages As New GPMessages
            tool.Execute(params, New ESRI.ArcGIS.Display.CancelTracker, env, messages)
            failed = Print(messages)
        End If
        Console.WriteLine(If(failed, "Failed to execute (" & name & ").", "Succeeded."))
        Return If(failed, 1, 0)
    End Function

    ''' <summary>
    ''' Gives the parameters, in order, a value made from the text by the parameter's data type, as the host makes
    ''' one from what the user picks (a TIN folder becomes a TIN layer value, whatever value the tool presets); a text
    ''' the data type refuses is set on the preset value; True, with the toolbox's error printed, when that refuses it too.
    ''' </summary>
    Public Function Fill(ByVal params As IArray, ByVal values() As String) As Boolean
        Dim failed As Boolean
        For i = 0 To Math.Min(values.Length, params.Count) - 1
            Dim p = CType(params.Element(i), IGPParameter)
            Dim v As IGPValue = p.DataType.CreateValue(values(i))
            If v IsNot Nothing OrElse p.Value Is Nothing Then
                CType(p, IGPParameterEdit).Value = v
            ElseIf p.Value.SetAsText(values(i)).IsError Then
                Console.WriteLine("ERROR 628: Cannot set input into parameter " & p.DisplayName & ": " & values(i)) : failed = True
            End If
        Next
        Return failed
    End Function

    ''' <summary>Prints the messages that have a text; True when one is an error.</summary>
    Private Function Print(ByVal messages As IGPMessages) As Boolean
        Dim anyError As Boolean
        For i = 0 To If(messages Is Nothing, 0, messages.Count) - 1
            Dim m = messages.GetMessage(i)
            If Not String.IsNullOrEmpty(m.Description) Then Console.WriteLine(If(m.IsError, "ERROR " & m.ErrorCode & ": ", If(m.Type = esriGPMessageType.esriGPMessageTypeWarning, "WARNING: ", "")) & m.Description)
            anyError = anyError Or m.IsError
        Next
        Return anyError
    End Function
End Module
