' Builds a dialog of three lists for entering an angle as degrees, minutes and seconds, fills
' their choices when the dialog is constructed, and exposes the chosen text through a read-only
' property.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI


Namespace App
Partial Friend Class AngleInputForm

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Dim i As Integer
        ' All three lists get the values 0 to 59; the degrees list then continues to 359.
        For i = 0 To 59
            Me.DegreesList.Items.Add(i)
            Me.MinutesList.Items.Add(i)
            Me.SecondsList.Items.Add(i)
        Next
        For i = 60 To 359
            Me.DegreesList.Items.Add(i)
        Next
        ' All three lists start out showing the same resource text, id 74199, instead of a chosen
        ' number.
        Me.DegreesList.Text = ResourceLoader.GetString(74199)
        Me.MinutesList.Text = ResourceLoader.GetString(74199)
        Me.SecondsList.Text = ResourceLoader.GetString(74199)
    End Sub

    Private _selectedValue As String

    Public ReadOnly Property SelectedValue() As String
        Get
            SelectedValue = _selectedValue
        End Get
    End Property

End Class
End Namespace
