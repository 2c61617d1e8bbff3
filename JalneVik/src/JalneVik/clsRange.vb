' Pairs a row number with a start column and an end column. The constructor takes the row first
' and then the two columns. Nothing checks that the start column is not past the end column, or
' that any of the values is non-negative.
Namespace JalneVik
Public Class clsRange
    Protected _row As Integer
    Protected _startColumn As Integer
    Protected _endColumn As Integer

    Public Sub New(ByVal y As Integer, ByVal x1 As Integer, ByVal x2 As Integer)
        _row = y
        _startColumn = x1
        _endColumn = x2
    End Sub

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal Value As Integer)
            _row = Value
        End Set
    End Property    'Row
    Public Property StartColumn() As Integer
        Get
            Return _startColumn
        End Get
        Set(ByVal Value As Integer)
            _startColumn = Value
        End Set
    End Property    'StartColumn
    Public Property EndColumn() As Integer
        Get
            Return _endColumn
        End Get
        Set(ByVal Value As Integer)
            _endColumn = Value
        End Set
    End Property    'EndColumn

End Class
End Namespace
