''' <summary>
''' Defines the objects an event resource is read into: a full event with its type, id, string-only
''' attributes and links, and a smaller class that keeps only the type and id.
''' </summary>
Module cls_JSON_Event

    ''' <summary>
    ''' Reference form with only type and id, used by the relationship links.
    ''' </summary>
    Public Class JSON_EventData
        Public Property type As String
        Public Property id As String
    End Class

    Public Class JSON_Event
        Public Property type As String
        Public Property id As String
        Public Property attributes As JSON_EventAttributes
        Public Property relationships As JSON_Event_Relationships
    End Class

    Public Class JSON_EventAttributes
        Public Property discipline As String
        Public Property division As String
        Public Property gender As String
        Public Property name As String
        Public Property weightCategory As String
        Public Property sportClass As String
        Public Property category As String
        Public Property role As String
    End Class

End Module
