Namespace App
Module LookupTables

#Region "Regional Project"
    Friend Caption As String = ResourceLoader.ane(132606)


    Friend Sizes(20) As Integer
    Friend Offsets(10) As Integer
    Friend PrimaryNames() As String = {ResourceLoader.ane(132641), ResourceLoader.ane(132644), ResourceLoader.ane(75842), ResourceLoader.ane(132644), ResourceLoader.ane(107127), ResourceLoader.ane(132647), ResourceLoader.ane(132650), ResourceLoader.ane(132653), ResourceLoader.ane(1973), ResourceLoader.ane(132641), ResourceLoader.ane(132641), ResourceLoader.ane(74199), ResourceLoader.ane(132641), ResourceLoader.ane(94100), ResourceLoader.ane(132656), ResourceLoader.ane(132659), ResourceLoader.ane(132641), ResourceLoader.ane(75842), ResourceLoader.ane(74199), ResourceLoader.ane(132653), ResourceLoader.ane(132659)}
    Friend SecondaryNames() As String = {ResourceLoader.ane(91281), ResourceLoader.ane(132650), ResourceLoader.ane(77840), ResourceLoader.ane(132656), ResourceLoader.ane(132662), ResourceLoader.ane(132644), ResourceLoader.ane(55207), ResourceLoader.ane(75842), ResourceLoader.ane(132653), ResourceLoader.ane(77832), ResourceLoader.ane(132665), ResourceLoader.ane(132650), ResourceLoader.ane(132662), ResourceLoader.ane(63211), ResourceLoader.ane(1973), ResourceLoader.ane(132641), ResourceLoader.ane(77824), ResourceLoader.ane(94100), ResourceLoader.ane(132668), ResourceLoader.ane(132653), ResourceLoader.ane(132671)}

#End Region
End Module
End Namespace
