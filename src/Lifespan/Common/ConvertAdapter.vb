Namespace Lifespan.Common

    ''' <summary>
    ''' Conversions of values read from the registry or the database, where Nothing and DBNull
    ''' become an empty string.
    ''' </summary>
    Public NotInheritable Class ConvertAdapter

        Public Overloads Shared Function ToString(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
            Return value.ToString()
        End Function

    End Class

End Namespace
