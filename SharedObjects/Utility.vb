#Region "Imports"

#End Region

Public Class Utility

    ''' <summary>
    ''' Treats InDate as a time in the given zone and returns the matching UTC time.
    ''' </summary>
    Public Shared Function GetUTC(ByVal InDate As Date, ByVal timeZone As System.TimeZoneInfo) As Date
        Return TimeZoneInfo.ConvertTimeToUtc(InDate, timeZone)
    End Function

    ''' <summary>
    ''' Compares late-bound and keeps the first of equal values, so Max(3, 7, 5) returns 7. Calling
    ''' it with no arguments throws on the first index.
    ''' </summary>
    Public Shared Function Max(ByVal ParamArray values() As Object) As Object
        Max = values(LBound(values))
        For iItem As Integer = LBound(values) + 1 To UBound(values)
            If Max < values(iItem) Then
                Max = values(iItem)
            End If
        Next

    End Function
End Class
