Module DataConverter

    ''' <summary>
    ''' Return given value formated for Singles (currency)
    ''' </summary>
    Public Function getSingleFormatFromString(ByVal value As String) As Single
        Return Convert.ToSingle(Trim(Replace(value, ",", ".")), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns the Unix Timestamp of a given DateTime
    ''' </summary>
    Public Function getTimestamp(ByVal fromDateTime As DateTime) As Long
        Dim startDate As New DateTime(1970, 1, 1, 0, 0, 0, 0)
        Dim span As TimeSpan = fromDateTime.Subtract(startDate)
        Return CLng(span.TotalSeconds)
    End Function

    ''' <summary>
    ''' Get the DateTime from a specific Unix Timestamp
    ''' </summary>
    Public Function getDateFromTimestamp(ByVal unixTimestamp As Integer) As DateTime
        Dim startDate As New DateTime(1970, 1, 1, 0, 0, 0, 0)
        If unixTimestamp = 0 Then Return startDate

        Dim dUnixTimestamp As TimeSpan = New TimeSpan(0, 0, unixTimestamp)
        Return startDate.Add(dUnixTimestamp)

    End Function

    ''' <summary>
    ''' Returns a Progressbar value to a specific value and max value
    ''' </summary>
    Public Function getProgressbarValue(ByVal value As Int64, ByVal max_value As Int64, ByVal max_length_value As Int64) As Int64
        Dim out_value As Int64

        If max_value > 0 Then
            out_value = ((value * max_length_value) / max_value)
        Else
            out_value = 0
        End If

        If out_value < 0 Then out_value = 0
        If out_value > max_length_value Then out_value = max_length_value

        Return out_value

    End Function

    ''' <summary>
    ''' Kill all empty Indexes inside a string array
    ''' </summary>
    Public Function killEmptyArrayTokens(ByRef source As String()) As Boolean

        If IsArray(source) Then
            For i As Int64 = 0 To source.Length - 1
                If i > source.Length - 1 Then Exit For
                If source(i) = Nothing Or source(i) = "" Then

                    For j As Int64 = i + 1 To source.Length - 1
                        source(j - 1) = source(j)
                    Next

                    'Neue Größe des Arrays zuweisen
                    Array.Resize(source, source.Length - 1)

                    i -= 1
                End If
            Next
            Return True
        End If

    End Function

    ''' <summary>
    ''' Get the remain time based on the speed
    ''' </summary>
    Public Function getRemainTime(ByRef startTime As DateTime, ByVal item As Int64, ByVal max_items As Int64) As String
        Dim tTime As Double
        Dim dTime As DateTime = Now
        Dim rTime As Double
        Dim iRTHours, iRTMinutes As Int64
        Dim diffTime As TimeSpan = dTime - startTime

        If item <> Nothing Then
            rTime = CLng(diffTime.TotalSeconds) / item
        Else
            rTime = CLng(diffTime.TotalSeconds)
        End If


        tTime = (max_items - item) * rTime
        iRTHours = Math.Floor(tTime / 3600)
        iRTMinutes = Math.Floor((tTime - iRTHours * 3600) / 60)
        tTime = Math.Floor(tTime - iRTHours * 3600 - iRTMinutes * 60)

        If iRTHours < 100 Then
            Return Format(iRTHours, "00") & ":" & Format(iRTMinutes, "00") & ":" & Format(tTime, "00")
        Else
            Return ">100h"
        End If

    End Function

    ''' <summary>
    ''' Returns a Boolean value from Numeric String input
    ''' </summary>
    Public Function getBooleanFromString(ByVal input As String) As Boolean
        If input = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
