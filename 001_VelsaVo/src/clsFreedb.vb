Public Class clsFreedb


    Public Class SurroundingClass
        ''' <summary>
        ''' This is private and takes no input, and it always returns 10.
        ''' </summary>
        Private Function GetNumTracks() As Integer

            Return 10

        End Function
    End Class

End Class
