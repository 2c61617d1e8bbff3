Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Marks records whose value of a field repeats an earlier record's.</summary>
Friend Module DuplicateFinder

    ''' <summary>
    ''' Adds field sMarkField (10 characters at most) to the class: with bID every record gets the
    ''' id of the first record with its value of sField; otherwise 0 for that first record and 1
    ''' for each later one.
    ''' </summary>
    Public Function MarkDuplicates(ByVal pFC As IFeatureClass, ByVal sField As String, ByVal bID As Boolean, ByVal sMarkField As String) As Boolean
        If pFC Is Nothing OrElse pFC.FindField(sField) < 0 Then Return False
        Dim first As New Dictionary(Of String, Integer)
        Return GeometryHelper.AddValues(pFC, Left(sMarkField, 10) & ":I", Function(f, k)
                                                                              Dim sKey As String = GeometryHelper.Key(f, {sField})
                                                                              If Not first.ContainsKey(sKey) Then first(sKey) = f.OID : Return New Object() {If(bID, f.OID, 0)}
                                                                              Return New Object() {If(bID, first(sKey), 1)}
                                                                          End Function)
    End Function
End Module
End Namespace
