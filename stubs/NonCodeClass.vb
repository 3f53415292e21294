' Stand-in for the NonCodeNet library (character code detection), which can't be had here.
' The detection itself is handed on to the UTF.Unknown package.
Namespace NonCodeNet

    Public Class NonCodeClass

        ''' <summary>
        ''' 文字コード名を返す
        ''' Gives the code name that frmMain reads: SJIS, JIS, EUC, UNICODE or UTF8, another
        ''' charset under the package's name, or "" where nothing is detected (an empty file).
        ''' </summary>
        Public Function GetCodeName(ByVal bytes As Byte(), ByVal flag As Boolean) As String
            Dim detected As UtfUnknown.DetectionDetail
            detected = UtfUnknown.CharsetDetector.DetectFromBytes(bytes).Detected
            If detected Is Nothing Then
                Return ""
            End If

            Select Case detected.EncodingName
                Case "shift-jis"
                    Return "SJIS"
                Case "iso-2022-jp"
                    Return "JIS"
                Case "euc-jp"
                    Return "EUC"
                Case "utf-16le"
                    Return "UNICODE"
                Case "utf-8", "ascii"
                    ' Plain 7-bit text reads the same as UTF-8.
                    Return "UTF8"
            End Select
            Return detected.EncodingName
        End Function

    End Class

End Namespace
