' Fills a combo box with the layers returned by LayerLookup; if there are none, it shows a message
' and closes the form when it loads.
Namespace App
Partial Friend Class ResultShapeForm

    Private mDatasetInfo As AppContext.DatasetNameInfo
    Private mFirstIndex As Integer
    Private mSecondIndex As Integer
    Public Sub New()

        InitializeFrmOnce(Me)

        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim cMyLayer As New Collection
        ' GetLayers can give Nothing or an empty collection, and both are handled the same way
        ' below.
        cMyLayer = LayerLookup.GetLayers(ResourceLoader.GetString(129704))
        If cMyLayer Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            ' Closing waits for the Load event, so the form shuts once shown, and Exit Sub skips
            ' the rest of the setup.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        If cMyLayer.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        ' Collection is 1-based, so the loop runs from 1 to Count.
        For i As Integer = 1 To cMyLayer.Count
            Me.LayoutComboBox.Items.Add(cMyLayer.Item(i))
        Next


        FirstPage.HelpText = ResourceLoader.GetString(224976)
        Me.SecondPage.HelpText = Me.FirstPage.HelpText

    End Sub

    ''' <summary>
    ''' WeakReference lets listed forms still be garbage-collected.
    ''' </summary>
    Private Shared s_Forms As New List(Of WeakReference)

    ''' <summary>Keeps the new instance in the shared list of open forms.</summary>
    Private Shared Sub InitializeFrmOnce(ByVal form As Form)
        s_Forms.Add(New WeakReference(form))
    End Sub
End Class
End Namespace
