''' <summary>
''' Data-only holders for a competitor: JSON_Competitor joins a type and id to a
''' JSON_CompetitorAttributes block of names, rank, seed and country, while JSON_CompetitorData
''' keeps just the type and id.
''' </summary>
Module cls_JSON_Competitor

    Public Class JSON_CompetitorData

        Public Property type As String
        Public Property id As String

    End Class

    Public Class JSON_Competitor
        Public Property type As String
        Public Property id As String

        Public Property attributes As JSON_CompetitorAttributes
        Public Property relationships As JSON_Competitor_Relationships
    End Class

    Public Class JSON_CompetitorAttributes

        Public Property competitorType As String
        Public Property printName As String
        Public Property printInitialName As String
        Public Property tvName As String
        Public Property tvInitialName As String
        Public Property scoreboardName As String
        ''' <summary>
        ''' Because rank and seed are Integer, an unset value reads as 0, not Nothing.
        ''' </summary>
        Public Property rank As Integer
        Public Property seed As Integer
        Public Property country As String

    End Class


End Module
