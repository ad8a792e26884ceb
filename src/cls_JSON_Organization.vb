' Maps organization resources from JSON. JSON_Organization carries the full record with name and
' country, and JSON_OrganizationData is the bare type-and-id reference that relationship objects
' point to.
Imports System
Imports System.Text.Json.Serialization


Module cls_JSON_Organization
    Public Class JSON_Organization
        Public Property type As String
        Public Property id As String
        Public Property attributes As JSON_OrganizationAttributes
    End Class

    Public Class JSON_OrganizationAttributes
        Public Property name As String
        Public Property country As String
    End Class

    Public Class JSON_OrganizationData
        Public Property type As String
        Public Property id As String
    End Class
End Module
