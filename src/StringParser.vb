''' <summary>
''' Parses "key=value" text into a two-column string array and looks up values in it by exact key,
''' where the first match wins.
''' </summary>
Module StringParser

    Public Function splitStringByKeyValue(ByVal stringInput As String, ByVal separator As String) As Array
        ' An empty string also equals Nothing here, so empty input returns Nothing.
        If stringInput = Nothing Or separator = Nothing Then Return Nothing
        Dim stringPieces() As String = Split(Trim(stringInput), separator)
        Dim counter As Integer = 0
        Dim keyPair() As String
        Dim rows As Integer
        rows = stringPieces.GetUpperBound(0)
        ' There is one row per piece, and rows left over after skipped lines keep Nothing in both
        ' columns.
        Dim sArray(rows, 1) As String
        For Each stringLine As String In stringPieces
            ' Lines containing brackets, lines without "=", and lines starting with an apostrophe
            ' are skipped.
            If InStr(stringLine, "[") = 0 And InStr(stringLine, "]") = 0 And InStr(stringLine, "=") > 0 And stringLine <> Nothing And (InStr(stringLine, "'") = 0 Or InStr(stringLine, "'") > 1) Then
                keyPair = Split(stringLine, "=")
                sArray(counter, 0) = keyPair(0)
                ' Only the text between the first and second "=" is kept, so "a=b=c" stores "b".
                sArray(counter, 1) = keyPair(1)
                counter += 1
            End If
        Next
        Return sArray
    End Function

    Public Function getConfigValueByKey(ByVal configArray As Array, ByVal key As String) As String
        If Not IsArray(configArray) Then Return Nothing
        ' UBound gives the last row index of the first dimension.
        Dim parse_value_max As Integer = UBound(configArray)
        Dim i As Integer
        For i = 0 To parse_value_max
            If configArray(i, 0) = key Then
                Return configArray(i, 1)
            End If
        Next
        Return Nothing
    End Function
End Module
