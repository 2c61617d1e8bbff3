Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace App
''' <summary>
''' InitializeComponent of the App forms whose designer file holds only the control declarations:
''' each declared control, column, tool tip and dialog is created and named after its field (a
''' WithEvents field through its property, so the Handles clauses are wired). Wizard pages go on the
''' form's wizard, grid columns on its first grid, and the other controls, captioned from their
''' names, top-down in a flow panel (on the first wizard page where there is a wizard).
''' </summary>
Friend Module DesignerLayout
    Friend Sub Build(ByVal form As Form)
        Dim flow As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .WrapContents = False}
        Dim wizard As NorlaTro.Wizard = Nothing, grid As DataGridView = Nothing
        Dim columns As New List(Of DataGridViewColumn)
        For Each f In form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            Dim t = f.FieldType
            If t.IsAbstract OrElse Not GetType(IComponent).IsAssignableFrom(t) OrElse f.GetValue(form) IsNot Nothing Then Continue For
            Dim item = Activator.CreateInstance(t)
            Dim prop = form.GetType().GetProperty(f.Name.TrimStart("_"c), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing AndAlso prop.PropertyType Is t Then prop.SetValue(form, item) Else f.SetValue(form, item)
            Dim name = f.Name.TrimStart("_"c)
            If TypeOf item Is DataGridViewColumn Then
                CType(item, DataGridViewColumn).Name = name : columns.Add(CType(item, DataGridViewColumn))
            ElseIf TypeOf item Is NorlaTro.WizardPage Then
                If wizard IsNot Nothing Then wizard.Pages.Add(CType(item, NorlaTro.WizardPage)) : wizard.Controls.Add(CType(item, Control))
            ElseIf TypeOf item Is Control Then
                Dim c = CType(item, Control)
                c.Name = name
                If TypeOf c Is ButtonBase OrElse TypeOf c Is Label Then c.Text = Regex.Replace(name, "(Button|Label|CheckBox|Radio)(\d*)$", "$2") : c.AutoSize = True
                If TypeOf c Is NorlaTro.Wizard Then
                    wizard = CType(c, NorlaTro.Wizard) : form.Controls.Add(c)
                ElseIf Not TypeOf c Is GroupBox AndAlso Not TypeOf c Is Panel Then
                    If TypeOf c Is DataGridView AndAlso grid Is Nothing Then grid = CType(c, DataGridView)
                    flow.Controls.Add(c)
                End If
            End If
        Next
        If grid IsNot Nothing Then grid.Columns.AddRange(columns.ToArray())
        If wizard IsNot Nothing AndAlso wizard.Pages.Count > 0 Then
            wizard.Pages(0).Controls.Add(flow)
        Else
            form.Controls.Add(flow)
            form.AutoSize = True
        End If
    End Sub
End Module
End Namespace
