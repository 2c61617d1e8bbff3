Namespace App
Module KeyTable

    ''' <summary>
    ''' Hex-encoded constants. The first has 128 hex digits, which is 64 bytes.
    ''' </summary>
    Public Const PrimaryKeyHex As String = "1DAB68CD0AF54C08327A132C015B8F2B4D6DB0B9540B26BBC9E8D2CCB85B1BF93BADFC79FAB8C369360D204DA525FC835294955E0935DED2055D5DEE6BB5F160"
    Public Const SecondaryKeyHex As String = "8414DEC5D02C11875C8D8FCBF323B7D8D9B7B4464A8718B7CA80514C237A2EF8"
    Public Const TertiaryKeyHex As String = "DD5F69B1FB85C7291C6CAE4541FA8451EA74272A84D3539FA268E91BD10060E098BC4C8E39D3298A76E64CBFFFA41B059E32F1C8C72D675E755D9F0FE161F81347A89694A8220EF6E163C9A2C343B7D4"
    ''' <summary>
    ''' Never created with New here, so it is Nothing until assigned.
    ''' </summary>
    Friend LookupTable As Dictionary(Of Integer, Integer)

End Module
End Namespace
