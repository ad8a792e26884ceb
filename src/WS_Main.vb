' Settings form that points the program at a TaekoPlan data folder and lets the user pick a
' tournament, a day and a category group from its Access databases. Apply checks the folder for
' tkw2002.mdb, stores it in the registry, opens that file and fills the tournament list. Choosing
' a tournament then reopens cn on that tournament's own tn-NN.mdb file and fills the day list and
' the category-group list from it. The shared connection cn and the module-level values
' tkw_data_dir and toernooiid carry state between these steps, so each step depends on the one
' before it.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Threading

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class WS_Main
    Inherits Telerik.WinControls.UI.RadForm

    ''' <summary>
    ''' While this is True, the tournament list's change handler does nothing, so filling or
    ''' preselecting the list does not open a tournament file.
    ''' </summary>
    Dim formload As Boolean = True
    Dim TestPSS As Boolean = False

    Private components As IContainer
    Friend WithEvents txtCallerdataPort As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel12 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents cntOpen As ToolStripMenuItem
    Friend WithEvents cntClose As ToolStripMenuItem
    Friend WithEvents lblOVRInfo As Telerik.WinControls.UI.RadLabel
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents picPSS As PictureBox
    Friend WithEvents RadLabel14 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents PictureBox7 As PictureBox
    Friend WithEvents RadLabel18 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmbTimeoutTP As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel17 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmbTimeoutExternal As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel16 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmbTimeoutRTDS2 As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel15 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmbTimeoutRTDS1 As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents lblIP As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cboIPAddress As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel19 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblDaedo As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblToernooitype As Telerik.WinControls.UI.RadLabel
    Friend WithEvents pageAPI As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents txtAPI As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents cboRegisterPSS As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents RadLabel20 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblTaekoPlan As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblExternal As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblRTDS2 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblRTDS1 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblPSS As Telerik.WinControls.UI.RadLabel
    Friend WithEvents RadLabel21 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtPSS As Telerik.WinControls.UI.RadTextBox
    Friend WithEvents RadLabel13 As Telerik.WinControls.UI.RadLabel
    Friend WithEvents cmdTestPSS As Telerik.WinControls.UI.RadButton

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Whether or not the dialog is confirmed, SelectedPath is copied back into the box, so a
    ''' cancel leaves the preset path there; Apply is enabled so the choice can be committed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        With FolderBrowserDialog1
            .Description = "Select the folder for the TaekoPlan v4 tournament files"
            If txtDatadir.Text = "" Then
                ' An empty box starts the browser at the data subfolder next to the executable.
                .SelectedPath = My.Application.Info.DirectoryPath & "\data"
            Else
                .SelectedPath = txtDatadir.Text
            End If
            .ShowNewFolderButton = True
            .ShowDialog()
            txtDatadir.Text = .SelectedPath
        End With
        cmdApply.Enabled = True
    End Sub

    Private Sub CmdApply_Click(sender As Object, e As EventArgs) Handles cmdApply.Click
        ' Only one trailing backslash is removed here; the check further down removes a second
        ' one.
        If Microsoft.VisualBasic.Right(txtDatadir.Text, 1) = "\" Then
            txtDatadir.Text = Microsoft.VisualBasic.Left(txtDatadir.Text, Len(txtDatadir.Text) - 1)
        End If

        ' The folder counts as valid only when tkw2002.mdb is in it; nothing is saved otherwise.
        If Dir(txtDatadir.Text & "\tkw2002.mdb") <> "" Then
            SaveSetting("TP4_Webserver", "Algemeen", "data directory", txtDatadir.Text)
            tkw_data_dir = txtDatadir.Text & "\"
            ' Keeps exactly one trailing backslash: "C:\data\\" becomes "C:\data\" after the first
            ' strip, "C:\data\\" after the append, and "C:\data\" after this trim.
            If tkw_data_dir.Substring(tkw_data_dir.Length - 2, 2) = "\\" Then
                tkw_data_dir = tkw_data_dir.Substring(0, tkw_data_dir.Length - 1)
            End If
            ' The last tournament id stored in the registry, or -1 when none is stored; the list
            ' fill preselects the entry with this id.
            toernooiid = GetSetting("TP4_Webserver", "Algemeen", "toernooiid", -1)
            open_database_main(tkw_data_dir & "tkw2002.mdb")
            vul_toernooilijst()
        Else
            MsgBox("The path to the data directory is not correct. Please select the TaekoPlan folder where the tournament is saved.", MsgBoxStyle.Critical, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Fills the tournament list from the toernooi table of the main database on cn; when the table
    ''' is empty the old items stay.
    ''' </summary>
    Sub vul_toernooilijst()

        Dim cmd1 As OleDbCommand
        Dim rs1 As OleDbDataReader
        Dim startdatum As Date
        Dim finaledatum As Date

        cmd1 = New OleDbCommand("Select * from toernooi order by toernooiID asc", cn)
        rs1 = cmd1.ExecuteReader
        If rs1.HasRows Then
            cmbToernooi.Items.Clear()
            With cmbToernooi
                While rs1.Read
                    If Not IsDBNull(rs1.Item("Naam")) Then
                        startdatum = rs1.Item("Start")
                        finaledatum = rs1.Item("finale")
                        ' datum is not declared in this method, so the module-level value is
                        ' written here.
                        If startdatum = finaledatum Then
                            datum = Format(startdatum, "dd-MM-yyyy")
                        ElseIf startdatum <> finaledatum Then
                            ' Different start and final dates give, for example, "03-05 upto 05-05
                            ' 2024".
                            datum = Format(startdatum, "dd-MM") & Space(1) & "upto" & Space(1) & Format(finaledatum, "dd-MM") & Space(1) & Format(finaledatum, "yyyy")
                        End If
                        ' Adding 100 and taking two characters zero-pads the id: id 5 gives "105",
                        ' so the label starts with "05"; the item value is the raw id.
                        .Items.Add(New Telerik.WinControls.UI.RadListDataItem((rs1.Item("toernooiid") + 100).ToString.Substring(1, 2) & " " & rs1.Item("Naam") & " (" & datum & ")", rs1.Item("toernooiid")))
                    Else
                        ' A row with no name still gets an entry, with value 0.
                        .Items.Add(New Telerik.WinControls.UI.RadListDataItem("Unknown or incorrectly formatted event", 0))
                    End If
                End While

                .SelectedIndex = -1
                ' If no item carries the stored id, the selection stays at -1.
                For I = 0 To cmbToernooi.Items.Count - 1
                    If cmbToernooi.Items(I).Value = toernooiid Then
                        cmbToernooi.SelectedIndex = I
                        Exit For
                    End If
                Next
            End With
        End If
        rs1.Close()
    End Sub

    Private Sub cmbToernooi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbToernooi.SelectedIndexChanged
        Dim rs As OleDbDataReader
        Dim cmd As OleDbCommand

        Dim startdatum As Date
        Dim finaledatum As Date
        Dim datum As String

        If Not formload Then
            If cmbToernooi.SelectedIndex <> -1 Then
                toernooiid = cmbToernooi.Items(cmbToernooi.SelectedIndex).Value
                ' The tournament file name uses the same two-digit id as the list labels: id 7
                ' gives tn-07.mdb.
                toernooi_database = tkw_data_dir & "tn-" & (toernooiid + 100).ToString.Substring(1, 2) & ".mdb"
                ' Both queries that follow run on cn, so the tournament file has to be opened
                ' before them. Without it, no day and no group can be chosen.
                If Not open_database_main(toernooi_database) Then
                    cmbDatum.Items.Clear()
                    cmbCategorie.Items.Clear()
                    Exit Sub
                End If

                cmd = New OleDbCommand("Select * from toernooiTKW", cn)
                rs = cmd.ExecuteReader
                ' A tournament file with no toernooiTKW row leaves the day and group lists as they
                ' were.
                If Not rs.Read() Then
                    rs.Close()
                    Exit Sub
                End If
                startdatum = rs.Item("Start")
                finaledatum = rs.Item("finale")
                With cmbDatum
                    .Items.Clear()
                    .Items.Add(Format(startdatum, "dd/MM/yyyy"))
                    ' Lists every day from start to final inclusive: start 3rd and final 5th give
                    ' the 3rd, 4th and 5th; a final before the start gives only the start day.
                    Do Until startdatum >= finaledatum
                        startdatum = DateAdd("d", 1, startdatum)
                        datum = Format(startdatum, "dd/MM/yyyy")
                        .Items.Add(datum)
                    Loop
                End With
                rs.Close()
                maak_catgroepen()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds up to four category-group labels from the catgroep1 to catgroep4 fields of the open
    ''' tournament file, each joining the descriptions of the age categories the field names.
    ''' </summary>
    Private Sub maak_catgroepen()

        Dim rs As OleDbDataReader
        Dim rs2 As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim I As Int32
        Dim J As Int32

        Dim strOmschr As String = ""
        Dim teStrepen As String = ""

        toernooi_database = tkw_data_dir & "tn-" & (toernooiid + 100).ToString.Substring(1, 2) & ".mdb"

        cmd = New OleDbCommand("Select * from toernooiTKW", cn)
        rs = cmd.ExecuteReader
        rs.Read()

        With cmbCategorie
            .Items.Clear()
            For I = 1 To 4
                strOmschr = ""
                ' Trim drops the leading space Str puts before a positive number, giving
                ' "catgroep1"; appending "" turns a null field into an empty string.
                teStrepen = rs.Item("catgroep" & Trim(Str(I))) & ""
                ' Only age-category ids 1 to 15 are looked up, one query per id.
                For J = 1 To 15
                    cmd = New OleDbCommand("Select * from leeftijdcategorien where id=" & J, cn)
                    rs2 = cmd.ExecuteReader
                    If rs2.HasRows Then
                        rs2.Read()
                        ' A field holds ids as "/NN" pieces: "/03/07" matches ids 3 and 7 and
                        ' gives "desc3/desc7".
                        If InStr(teStrepen, "/" & (rs2.Item("Id") + 100).ToString.Substring(1, 2)) <> 0 Then
                            If strOmschr <> "" Then
                                strOmschr = strOmschr & "/"
                            End If
                            strOmschr = strOmschr & rs2.Item("omschrijving")
                        End If
                    End If

                    rs2.Close()
                Next
                ' Groups with no matching category add no item, so an item's index need not equal
                ' its catgroep number.
                If strOmschr.Length > 0 Then
                    ' Removes a trailing slash that comes from a description ending in "/".
                    If strOmschr.Substring(strOmschr.Length - 1, 1) = "/" Then
                        strOmschr = strOmschr.Substring(0, strOmschr.Length - 1)
                    End If
                    .Items.Add(strOmschr)
                End If
            Next
            ' A single group is selected at once, since there is no other choice.
            If .Items.Count = 1 Then
                .SelectedIndex = 0  ' maar 1 categorie
            End If
        End With
        rs.Close()
    End Sub

    Private Sub ToggleData_ValueChanged(sender As Object, e As EventArgs) Handles ToggleData.ValueChanged
        ' Copies the toggle's state into the shared ShowDataWT value.
        ShowDataWT = ToggleData.Value
    End Sub

    Private Sub CmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        txtCommunication.Text = ""
    End Sub
End Class
