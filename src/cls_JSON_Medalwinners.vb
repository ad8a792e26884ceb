' Maps medal-winner resources from JSON by matching the lowercase property names to the JSON keys.
' JSON_MedalWinnerdata is the bare type-and-id reference, and JSON_MedalWinner adds attributes and
' relationships.
Imports System
Imports System.Text.Json.Serialization


Module cls_JSON_Medalwinners
    Public Class JSON_MedalWinnerdata
        Public Property type As String
        Public Property id As String
    End Class

    Public Class JSON_MedalWinner
        Public Property type As String
        Public Property id As String
        Public Property attributes As JSON_MedalWinnerAttributes
        Public Property relationships As JSON_MedalWinner_Relationships
    End Class


    Public Class JSON_MedalWinnerAttributes
        ''' <summary>
        ''' The value must arrive as a JSON number, and it stays 0 when the key is absent.
        ''' </summary>
        Public Property position As Integer
        Public Property medalType As String
    End Class
End Module
