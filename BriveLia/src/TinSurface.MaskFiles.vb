Option Explicit On
Option Strict On

Imports System.IO

Partial Public Class TinSurface


#Region "read/write files"

    ''' <summary>
    ''' write .MSX and .MSK files
    ''' </summary>
    ''' <param name="path">path to the folder containing T- files</param>
    ''' <returns>True if operation succeded, false otherwise, logs errors</returns>
    Private Function WriteTinFiles(path As String) As Boolean
        ' path must not end in a separator, since one is added here.
        Dim msx As String = path & "\" & ET_GetFilename(4)      'triangules
        Dim msk As String = path & "\" & ET_GetFilename(5)      'triangle adjacenc
        Dim binWriterMSX As BinaryWriter = Nothing
        Dim binWriterMSK As BinaryWriter = Nothing
        Try

            ' Both files are created, or truncated if present, before any header word is written.
            binWriterMSX = New BinaryWriter(File.Open(msx, FileMode.Create)) 'triangules
            binWriterMSK = New BinaryWriter(File.Open(msk, FileMode.Create)) 'adjacency

            'write header of MSX
            WriteInt32(_tinmarker, binWriterMSX)            'marker
            ' The header is 29 big-endian words (116 bytes): marker, five zeros, length, eighteen
            ' zeros, then two position/length pairs.
            For i = 0 To 4                              'dummy
                WriteInt32(0, binWriterMSX)
            Next
            WriteInt32(_msxLength, binWriterMSX)           'length

            For i = 0 To 17                             'dummy record
                WriteInt32(0, binWriterMSX)
            Next
            WriteInt32(_msxRec1Pos, binWriterMSX)              'record1 start position
            WriteInt32(_msxRec1Len, binWriterMSX)              'record1 length

            WriteInt32(_msxRec2Pos, binWriterMSX)          'record2 start position
            WriteInt32(_msxRec2Len, binWriterMSX)          'record2 length
            binWriterMSX.Close()

            'write header of MSK
            WriteInt32(_tinmarker, binWriterMSK)     'marker
            ' Same 25-word prefix as .MSX, then eight parameter words, so the mask starts at byte
            ' 132.
            For i = 0 To 4                       'dummy
                WriteInt32(0, binWriterMSK)
            Next
            WriteInt32(_mskLength, binWriterMSK)     'length

            For i = 0 To 17                      'dummy record
                WriteInt32(0, binWriterMSK)
            Next
            WriteInt32(_mskRec1Num, binWriterMSK)
            WriteInt32(_mskRec1Len, binWriterMSK)
            WriteInt32(_mskRec1Val, binWriterMSK)
            WriteInt32(_mskRec2Num, binWriterMSK)
            WriteInt32(_mskRec2Len, binWriterMSK)
            Dim len As Int32 = _tList.Count \ 32
            ' Rounds up to whole 32-bit words, e.g. 70 triangles need 2 full words plus 1, giving
            ' 3.
            If _tList.Count Mod 32 > 0 Then             'length of the bit mask should be the same for .msk and .tin file 
                len += 1
            End If
            ' A preset _mskLen wins over the computed one; if it is smaller, setting a bit past
            ' the mask throws and the method returns False, and if larger the extra words stay
            ' zero.
            If _mskLen = 0 Then
                _mskLen = len
            End If
            WriteInt32(_mskLen, binWriterMSK)
            WriteInt32(_mskStartIndex, binWriterMSK)
            WriteInt32(_mskEndIndex, binWriterMSK)

            'data
            ' With no triangles and _mskLen 0 the array is empty and no mask words follow the
            ' header.
            Dim barr(_mskLen - 1) As Integer
            Dim bitMask As New BitArray(barr)
            For i As Int32 = 0 To _tList.Count - 1
                ' The bit is set for triangles whose inDA is zero or negative; triangle i lands in
                ' bit i Mod 32 of word i \ 32, lowest bit first.
                bitMask.[Set](i, _tList(i).inDA <= 0)
            Next
            ' Copies the bits back into the word array so each word can be written big-endian.
            bitMask.CopyTo(barr, 0)
            For k As Integer = 0 To barr.Length - 1
                WriteInt32(barr(k), binWriterMSK)
            Next
            binWriterMSK.Close()

            WriteTinFiles = True
        Catch ex As Exception
            ET_WriteLogEntry("Saving T-files failed: " & ex.Message & ET_GetVerString(), "Error", False)
            WriteTinFiles = False
        Finally
            If binWriterMSX IsNot Nothing Then binWriterMSX.Close()
            If binWriterMSK IsNot Nothing Then binWriterMSK.Close()
        End Try
    End Function

    ''' <summary>
    ''' write .ADX file
    ''' </summary>
    ''' <param name="path">path to the folder containing T- files</param>
    ''' <returns>True if operation succeded, false otherwise, logs errors</returns>
    Private Function WriteHeightList(path As String) As Boolean
        Dim adx As String = path & "\" & ET_GetFilename(6)      'adjacency index
        Try
            ' No header: the file is just the _hList values as big-endian words, and is empty for
            ' an empty list.
            Dim binWriterADX As New BinaryWriter(File.Open(adx, FileMode.Create)) 'adjacency
            For i As Int32 = 0 To _hList.Count - 1
                WriteInt32(_hList(i), binWriterADX)
            Next
            binWriterADX.Close()
            WriteHeightList = True
        Catch ex As Exception
            ET_WriteLogEntry("Saving adjacency index file failed: " & ex.Message & ET_GetVerString(), "Error", False)
            WriteHeightList = False
        End Try
    End Function

    Private Function ReadInt32(ByRef binReader As BinaryReader) As Int32
        'Read .TIN file data assuming proper endian-ness

        Dim bytes() As Byte = binReader.ReadBytes(4)
        ' Reversal turns the big-endian file bytes into the little-endian order BitConverter uses
        ' here; near end of stream ReadBytes returns fewer than 4 bytes and the conversion throws.
        Array.Reverse(bytes)                         ' assume all .TIN files are big-endian
        ReadInt32 = BitConverter.ToInt32(bytes, 0)
    End Function

    Private Function ReadSingle(ByRef binReader As BinaryReader) As Single
        'Read .TIN file single data assuming proper endian-ness
        Dim bytes() As Byte = binReader.ReadBytes(4)
        ' Same byte-order rule as ReadInt32.
        Array.Reverse(bytes)                         ' assume all .TIN files are big-endian
        ReadSingle = BitConverter.ToSingle(bytes, 0)
    End Function

    Private Function ReadDouble(ByRef binReader As BinaryReader) As Double
        'Read .TIN file double data assuming proper endian-ness
        Dim bytes() As Byte = binReader.ReadBytes(8)
        ' Same byte-order rule as ReadInt32, over 8 bytes.
        Array.Reverse(bytes)                         ' assume all .TIN files are big-endian
        ReadDouble = BitConverter.ToDouble(bytes, 0)
    End Function


    Private Function ReadCompressedInt(ByRef binReader As BinaryReader, ByRef recType As Integer) As Int32
        'Read .TIN file data with a leading byte for positive/negative indicator
        'Returns true read value, sets recType to 1 for more-positive value, 2 for more-negative value, 0 for no need to indicate
        'Won't work for absolute minimum value if data could equal that (but this will in reality never occur).  Most efficient trick unknown for an optional sign byte

        recType = 0     ' exclusion
        Dim barr() As Byte
        barr = binReader.ReadBytes(4)
        ' The flag is the first, most significant byte; a value written with recType 0 whose top
        ' byte is 255 or 191, such as -1, also reads as flagged.
        If barr(0) = 255 Then       ' -ve indicator
            recType = 2
            Array.Reverse(barr)                              ' assume all .TIN files are big-endian
            ReadCompressedInt = -1 * BitConverter.ToInt32(barr, 0)    'in theory can result in -0, should actually never occur
        ElseIf barr(0) = 191 Then     '+ve indicator (will only occur if the optional sign idea adopted - 191=255-64)
            recType = 1
            ' 191 is replaced by 255 so both flags decode the remaining three bytes the same way.
            barr(0) = 255
            Array.Reverse(barr)                              ' assume all .TIN files are big-endian
            ReadCompressedInt = -1 * BitConverter.ToInt32(barr, 0)
        Else
            Array.Reverse(barr)                              ' assume all .TIN files are big-endian
            ReadCompressedInt = BitConverter.ToInt32(barr, 0)
        End If
    End Function

    Private Sub WriteCompressedInt(ByRef Val As Integer, ByRef recType As Integer, ByRef binWriter As BinaryWriter)
        'Write .TIN file data assuming proper endian-ness
        'For recType = 0, assume Val to be written is positive, no sign byte is written
        'For recType = 1, assume Val to be written is negative, 1 byte written if easily differentiated from large positive values (ignores failure for minimum negative Val value)
        'For recType = 2, assume Val to be written is negative, sign byte always written

        Dim barr() As Byte
        ' A recType other than 0, 1 or 2 writes nothing, shifting every later value in the file.
        Select Case recType
            Case 0      ' exclusion
                barr = BitConverter.GetBytes(Val)
                Array.Reverse(barr)                              ' assume all .TIN files are big-endian
                binWriter.Write(barr)
            Case 1
                barr = BitConverter.GetBytes(-1 * Val)
                Array.Reverse(barr)                              ' assume all .TIN files are big-endian
                ' The flag overwrites the most significant byte of the negated value, so only
                ' magnitudes below 16777216 keep all their bits.
                barr(0) = 191   'or ANY value>=(255 minus largest positive int so far written)
                binWriter.Write(barr)
            Case 2
                barr = BitConverter.GetBytes(-1 * Val)
                Array.Reverse(barr)                              ' assume all .TIN files are big-endian
                ' Same overwrite as recType 1, with flag 255.
                barr(0) = 255
                binWriter.Write(barr)
        End Select
    End Sub

    ''' <summary>
    ''' Every header, mask and index word goes through here, so its byte order is the file format.
    ''' </summary>
    Private Sub WriteInt32(ByRef Val As Integer, ByRef binWriter As BinaryWriter)
        'Write .TIN file data assuming proper endian-ness
        Dim barr() As Byte
        barr = BitConverter.GetBytes(Val)
        Array.Reverse(barr)                              ' assume all .TIN files are big-endian
        binWriter.Write(barr)
    End Sub

    Private Sub WriteSingle(ByRef Val As Single, ByRef binWriter As BinaryWriter)
        'Write .TIN file data assuming proper endian-ness
        Dim barr() As Byte
        ' Same reversal as WriteInt32, over 4 bytes.
        barr = BitConverter.GetBytes(Val)
        Array.Reverse(barr)                              ' assume all .TIN files are big-endian
        binWriter.Write(barr)
    End Sub

    Private Sub WriteDouble(ByRef Val As Double, ByRef binWriter As BinaryWriter)
        'Write .TIN file data assuming proper endian-ness
        Dim barr() As Byte
        ' Same reversal as WriteInt32, over 8 bytes.
        barr = BitConverter.GetBytes(Val)
        Array.Reverse(barr)                              ' assume all .TIN files are big-endian
        binWriter.Write(barr)
    End Sub
#End Region    'read/write files

End Class
