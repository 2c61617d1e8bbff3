Namespace JalneVik
''' <summary>
''' Implements a min-heap 
''' </summary>
''' <typeparam name="T">Any type</typeparam>
Public Class MinHeap(Of T)

    Private Shared ReadOnly cDefaultCapacity As Integer = 64

    ''' <summary>
    ''' Array holding the data
    ''' </summary>
    Private ca() As T
    ''' <summary>
    ''' Array holding the keys of the values
    ''' </summary>
    Private ck() As Double

    ''' <summary>
    ''' The current number of items in the heap
    ''' </summary>
    Private myCurrentSize As Integer

    ''' <summary>
    ''' The maximum capacity of the heap
    ''' </summary>
    Private myCapacity As Integer

    Public Sub New()
        Me.New(MinHeap(Of T).cDefaultCapacity)
    End Sub

    Public Sub New(ByVal iCapacity As Integer)
        ReDim ca(iCapacity - 1)
        ReDim ck(iCapacity - 1)
        Me.Capacity = iCapacity
        Me.Size = 0
    End Sub

    ''' <summary>
    ''' Returns the current size of this heap
    ''' </summary>
    Public Property Size() As Integer
        Get
            Return myCurrentSize
        End Get
        Private Set(ByVal value As Integer)
            myCurrentSize = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the maximum capacity of this heap
    ''' </summary>
    Public Property Capacity() As Integer
        Get
            Return myCapacity
        End Get
        Private Set(ByVal value As Integer)
            myCapacity = value
        End Set
    End Property

    ''' <summary>
    ''' Duplicate keys are allowed. The new pair goes at slot Size and sifts up before Size grows.
    ''' </summary>
    Public Sub Insert(ByVal key As Double, ByVal value As T)

        'Expand the heap if necessary
        If Me.Size >= Me.Capacity Then

            ' Full storage doubles, e.g. 64 to 128 slots. Both arrays grow together so ca(n) and
            ' ck(n) stay paired.
            Me.Capacity *= 2
            Dim akNew(Me.Capacity - 1) As Double
            Array.Copy(ck, akNew, ck.Length)
            ck = akNew

            Dim aVNew(Me.Capacity - 1) As T
            Array.Copy(ca, aVNew, ca.Length)
            ca = aVNew

        End If

        'Insert the key and the value on the next free place
        ca(Me.Size) = value
        ck(Me.Size) = key

        'Correct the order in the heap
        Me.UpFix(Me.Size)

        'increment the heap size
        Me.Size += 1
    End Sub

    ''' <summary>
    ''' Removing from an empty heap throws.
    ''' </summary>
    Public Sub RemoveMin()
        If Me.Size = 0 Then
            Throw New Exception()
        End If

        'Replace the min value with the the last one currently in the heap
        Me.Size -= 1
        ' Size is already one less here, so this reads the last item and DownFix no longer sees
        ' that slot. With one item left, slot 0 is copied onto itself and then cleared.
        ca(0) = ca(Me.Size)
        ck(0) = ck(Me.Size)

        'Delete the reference to the last element
        ca(Me.Size) = Nothing

        'Restore the order
        Me.DownFix(0)
    End Sub

    ''' <summary>
    ''' Reading Min or MinKey on an empty heap throws instead of returning a default.
    ''' </summary>
    Public ReadOnly Property Min() As T
        Get
            'Return the first element of the heap 
            If Me.Size = 0 Then
                Throw New Exception()
            End If
            Return ca(0)
        End Get
    End Property

    Public ReadOnly Property MinKey() As Double
        Get
            'Return the first element of the heap
            If Me.Size = 0 Then
                Throw New Exception()
            End If
            Return ck(0)
        End Get
    End Property

    ''' <summary>
    ''' Corrects the order in the heap after a node is added at the bottom
    ''' </summary>
    Private Sub UpFix(ByVal iIndex As Integer)

        ' Parent of slot n is (n - 1) \ 2, so slot 5 moves up to 2 and slots 1 and 2 to the root.
        ' At the root the iIndex <> 0 test ends the loop.
        Dim i As Integer = (iIndex - 1) \ 2

        'while the node is not the root and its key is smaller than the one of the parent,
        'switch them
        While iIndex <> 0 AndAlso ck(iIndex) < ck(i)

            Dim v As T = ca(i)
            Dim k As Double = ck(i)

            ca(i) = ca(iIndex)
            ck(i) = ck(iIndex)

            ca(iIndex) = v
            ck(iIndex) = k

            iIndex = i
            i = (iIndex - 1) \ 2

        End While

    End Sub

    ''' <summary>
    ''' Fixes the order in the heap when a node is destroyed (the smallest)
    ''' The last one takes its place and we check once again the order in the heap
    ''' </summary>
    Private Sub DownFix(ByVal iIndex As Integer)

        ' Children of slot n are 2n + 1 and 2n + 2, so slot 1 looks at slots 3 and 4.
        Dim i As Integer = iIndex * 2 + 1

        Dim v As T
        Dim k As Double

        'there is at least one son
        While i < Me.Size

            'take the son with the smaller key
            If i + 1 < Me.Size AndAlso ck(i) > ck(i + 1) Then i += 1

            'if the current key is bigger than the one of the son, switch
            If ck(iIndex) > ck(i) Then

                v = ca(iIndex)
                k = ck(iIndex)

                ca(iIndex) = ca(i)
                ck(iIndex) = ck(i)

                ca(i) = v
                ck(i) = k

            Else
                Return
            End If

            iIndex = i
            i = iIndex * 2 + 1
        End While

    End Sub

End Class
End Namespace
