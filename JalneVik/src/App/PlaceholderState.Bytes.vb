Namespace App
Partial Friend Class PlaceholderState

    ''' <summary>
    ''' Reads the whole stream into an array and closes it; a stream that is Nothing (a resource that
    ''' is not embedded) gives Nothing.
    ''' </summary>
    Friend Shared Function ToByteArray(ByVal s As System.IO.Stream) As Byte()
        If s Is Nothing Then Return Nothing
        Using s
            Using ms As New System.IO.MemoryStream()
                s.CopyTo(ms)
                Return ms.ToArray()
            End Using
        End Using
    End Function

End Class
End Namespace
