Imports System.Text
Imports System.Data.SqlServerCe
Imports System.Data


Module basVBString

    ''' <summary>
    ''' Counts text elements rather than UTF-16 chars, so a surrogate pair or a letter with
    ''' combining marks counts as one.
    ''' </summary>
    Public Function GARROLIO_Length(ByVal stTarget As String) As Integer

        Dim stLen As New System.Globalization.StringInfo(stTarget)

        Return stLen.LengthInTextElements

    End Function

    ''' <summary>
    ''' VBのLeftBの代役
    ''' </summary>
    ''' <param name="stTarget">開始値</param>
    ''' <param name="iByteSize">取得するバイト数</param>
    ''' <returns></returns>
    ''' <remarks>文字地代入しないと逆に文字数が足りなくなってしまう可能性が有る</remarks>
    Public Function GARROLIO_LeftB(ByVal stTarget As String, ByVal iByteSize As Integer) As String

        ' In Shift_JIS, ASCII takes one byte and full-width characters take two, so "aあ" is 3
        ' bytes.
        Dim st_sjis As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim b() As Byte = st_sjis.GetBytes(stTarget)

        ' As in VB LeftB, a shorter string comes back whole.
        Return st_sjis.GetString(b, 0, Math.Min(iByteSize, b.Length))
    End Function

    Public Function GARROLIO_LenB(ByVal stTarget As String) As Integer

        Dim st_sjis As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim b() As Byte = st_sjis.GetBytes(stTarget)

        Return b.Length
    End Function

    Public Function GARROLIO_MidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String

        Dim st_sjis As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim b() As Byte = st_sjis.GetBytes(stTarget)

        ' iStart is 1-based, as in VB MidB, which gives only the bytes that are there.
        Dim intWStart As Integer = Math.Min(iStart - 1, b.Length)
        Return st_sjis.GetString(b, intWStart, Math.Min(iByteSize, b.Length - intWStart))
    End Function

    Public Function GARROLIO_RightB(ByVal stTarget As String, ByVal iByteSize As Integer) As String

        Dim st_sjis As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim b() As Byte = st_sjis.GetBytes(stTarget)

        ' As in VB RightB, a shorter string comes back whole.
        iByteSize = Math.Min(iByteSize, b.Length)
        Return st_sjis.GetString(b, b.Length - iByteSize, iByteSize)
    End Function

End Module
