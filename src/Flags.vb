Namespace Global.TP4Resources

    ''' <summary>
    ''' Country flags by IOC code. No flag art exists, so every code gets a blank placeholder.
    ''' </summary>
    Public Class Flags
        Public Function Flag(countryCode As String) As Bitmap
            Return New Bitmap(48, 32)
        End Function
    End Class

End Namespace
