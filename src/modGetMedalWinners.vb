' Builds a fixed list of four medal winner entries, with positions 1, 2, 3 and 3 for GOLD, SILVER
' and two BRONZE, without reading any data. Only position and medalType are set on each entry's
' attributes. On an exception it shows the message, logs it and returns Nothing.
Imports System.Data.OleDb

Module modGetMedalWinners
    Public Function GetMedalWinners(Addinfo As String, Optional Filters As List(Of String) = Nothing, Optional includes As List(Of String) = Nothing, Optional nodataheader As Boolean = False, Optional noRelations As Boolean = False) As List(Of cls_JSON_Medalwinners.JSON_MedalWinner)
        ' Localhost:8020/poomsae_wtp/protocol/_medalwinners/
        Try
            Dim Medalwinners As New List(Of cls_JSON_Medalwinners.JSON_MedalWinner)
            Dim index As Integer = 1
            ' The loop runs exactly four times, because index starts at 1 and the test comes after
            ' each pass. The branch on index sets the rank and medal for that pass.
            Do
                Dim Medalwinner As New cls_JSON_Medalwinners.JSON_MedalWinner With {.attributes = New cls_JSON_Medalwinners.JSON_MedalWinnerAttributes}
                If index = 1 Then
                    ' First item == gold == Rank 1
                    Medalwinner.attributes.position = 1
                    Medalwinner.attributes.medalType = "GOLD"
                ElseIf index = 2 Then
                    ' Second item == silver
                    Medalwinner.attributes.position = 2
                    Medalwinner.attributes.medalType = "SILVER"
                ElseIf index = 3 Then
                    ' Thirds == Two items == Bronze
                    Medalwinner.attributes.position = 3
                    Medalwinner.attributes.medalType = "BRONZE"
                ElseIf index = 4 Then
                    ' Second bronze
                    Medalwinner.attributes.position = 3
                    Medalwinner.attributes.medalType = "BRONZE"
                End If
                ' One entry is added per pass, so the list order is gold, silver, bronze, bronze.
                Medalwinners.Add(Medalwinner)
                index += 1
            Loop While index <= 4

            Return Medalwinners

        Catch ex As Exception
            TKW_msgbox(ex.Message, MsgBoxStyle.OkOnly, "")
            LogError("WT Protocol_Medalwinners" & vbCrLf & vbCrLf & ex.Message)
            Return Nothing
        End Try
    End Function
End Module
