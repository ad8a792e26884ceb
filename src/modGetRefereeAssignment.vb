' Builds the attribute object for a referee assignment with all six referee slots set to empty
' strings, whatever arguments are passed.
Imports System.Collections.Generic
Imports System.Data.OleDb

Module modGetRefereeAssignment


    Function GetRefereeAssignmentAttributes(Addinfo As String, Optional Filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing, Optional nodataheader As Boolean = False, Optional noRelations As Boolean = True) As cls_JSON_RefereeAssignment.JSON_RefereeAssignmentAttributes


        Dim refereeassignmentAttributes As New cls_JSON_RefereeAssignment.JSON_RefereeAssignmentAttributes

        Try

            ' Empty strings rather than Nothing give every slot a defined value.
            refereeassignmentAttributes.refJ1 = ""
            refereeassignmentAttributes.refJ2 = ""
            refereeassignmentAttributes.refJ3 = ""
            refereeassignmentAttributes.refCR = ""
            refereeassignmentAttributes.refTA = ""
            refereeassignmentAttributes.refRJ = ""

            Return refereeassignmentAttributes


        Catch ex As Exception
            ' A failure is passed to TKW_msgbox and to LogError, then Nothing is returned in place
            ' of the object.
            TKW_msgbox(ex.Message, MsgBoxStyle.OkOnly, "")
            LogError("WT protocol referee Assignment" & vbCrLf & vbCrLf & ex.Message)
            Return Nothing
        End Try


    End Function


End Module
