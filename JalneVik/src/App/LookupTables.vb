Namespace App
Module LookupTables

#Region "Regional Project"
    Friend Caption As String = ResourceLoader.ane(132606)


    Friend Sizes(20) As Integer
    Friend Offsets(10) As Integer
    Friend PrimaryNames() As String = {ResourceLoader.ane(132641), ResourceLoader.ane(132644), ResourceLoader.ane(75842), ResourceLoader.ane(132644), ResourceLoader.ane(107127), ResourceLoader.ane(132647), ResourceLoader.ane(132650), ResourceLoader.ane(132653), ResourceLoader.ane(1973), ResourceLoader.ane(132641), ResourceLoader.ane(132641), ResourceLoader.ane(74199), ResourceLoader.ane(132641), ResourceLoader.ane(94100), ResourceLoader.ane(132656), ResourceLoader.ane(132659), ResourceLoader.ane(132641), ResourceLoader.ane(75842), ResourceLoader.ane(74199), ResourceLoader.ane(132653), ResourceLoader.ane(132659)}
    Friend SecondaryNames() As String = {ResourceLoader.ane(91281), ResourceLoader.ane(132650), ResourceLoader.ane(77840), ResourceLoader.ane(132656), ResourceLoader.ane(132662), ResourceLoader.ane(132644), ResourceLoader.ane(55207), ResourceLoader.ane(75842), ResourceLoader.ane(132653), ResourceLoader.ane(77832), ResourceLoader.ane(132665), ResourceLoader.ane(132650), ResourceLoader.ane(132662), ResourceLoader.ane(63211), ResourceLoader.ane(1973), ResourceLoader.ane(132641), ResourceLoader.ane(77824), ResourceLoader.ane(94100), ResourceLoader.ane(132668), ResourceLoader.ane(132653), ResourceLoader.ane(132671)}

    ''' <summary>
    ''' Fills the start-up tables when the extension starts, whatever the registration: the About,
    ''' Purchase, Register and Request commands enable only when 2*Sizes(5) + Sizes(2) + Sizes(9) +
    ''' 2*Sizes(8) is 28. Offsets are filled as well (see acm).
    ''' </summary>
    Friend Sub Initialize()
        Array.Clear(Sizes, 0, Sizes.Length)
        Sizes(2) = 4 : Sizes(5) = 4 : Sizes(8) = 4 : Sizes(9) = 8
        acm()
    End Sub

    ''' <summary>
    ''' Fills Offsets: the tools and API methods run only when 2*Offsets(5) + Offsets(2) + Offsets(9)
    ''' is 10.
    ''' </summary>
    Friend Sub acm()
        Array.Clear(Offsets, 0, Offsets.Length)
        Offsets(2) = 2 : Offsets(5) = 2 : Offsets(9) = 4
    End Sub

#End Region
End Module
End Namespace
