''' <summary>
''' Tests the tournament page against the fixture's data folder: applying a folder, choosing a
''' tournament, and when Start appears. A message box is triggered through BeginInvoke, so the test
''' thread is not blocked and F.CloseMessageBox can read and close it. Each test that changes the
''' selection or the folder ends with F.OpenSample, which the first test shows fills the tournament
''' list again, so state is reset for the next test.
''' </summary>
<Collection("Program")>
Public Class TournamentPageTests
    Private ReadOnly F As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        F = fixture
    End Sub

    <Fact>
    Public Sub ApplyListsTheTournamentsOfTheDataFolderAndRefusesAFolderWithoutThem()
        Dim before = F.Ui(Function() F.Main.cmbToernooi.Items.Count)
        ' A new GUID-named folder in the temp path, so it holds no tournament files.
        Dim emptyFolder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName
        F.Ui(Sub()
                 F.Main.RadPageView1.SelectedPage = F.Main.pageTournament
                 F.Main.txtDatadir.Text = emptyFolder
             End Sub)
        F.Main.BeginInvoke(Sub() F.Main.cmdApply.PerformClick())
        Assert.Contains("The path to the data directory is not correct", F.CloseMessageBox())
        Assert.Equal(before, F.Ui(Function() F.Main.cmbToernooi.Items.Count))
        ' The rejected folder must not replace the saved data directory.
        Assert.Equal(F.DataDir, GetSetting(ProgramFixture.App, "Algemeen", "data directory", ""))

        F.OpenSample()
        Dim names = F.Ui(Function() Enumerable.Range(0, F.Main.cmbToernooi.Items.Count).Select(Function(i) F.Main.cmbToernooi.Items(i).Text).ToList())
        ' Each entry shows a number, a name and the dates, one day or a "upto" range.
        Assert.Equal({"01 Amsterdam Taekwondo Open 2026 (15-12 upto 16-12 2026)", "02 Flanders Taekwondo Cup 2027 (06-03-2027)", "03 Rhein-Ruhr Open 2027 (22-05 upto 23-05 2027)"}, names)
    End Sub

    <Fact>
    Public Sub ChoosingTheTournamentListsItsDaysAndCategoryGroups()
        F.Ui(Sub()
                 ' Clearing first makes choosing index 0 a real change even if it was already
                 ' selected.
                 F.Main.cmbToernooi.SelectedIndex = -1
                 F.Main.cmbToernooi.SelectedIndex = 0
             End Sub)
        Assert.Equal({"15/12/2026", "16/12/2026"}, F.Ui(Function() ItemTexts(F.Main.cmbDatum)))
        Assert.Equal({"Cadets/Juniors", "Seniors"}, F.Ui(Function() ItemTexts(F.Main.cmbCategorie)))

        ' A tournament of the list whose file is not in the folder.
        F.Main.BeginInvoke(Sub() F.Main.cmbToernooi.SelectedIndex = 1)
        ' The second tournament's file is missing, so the program reports it and both lists end up
        ' empty.
        Assert.Contains("tn-02.mdb", F.CloseMessageBox())
        ' WaitFor retries the check, because the lists are cleared after the message box closes.
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.cmbDatum.Items.Count = 0 AndAlso F.Main.cmbCategorie.Items.Count = 0)))
        F.OpenSample()
    End Sub

    <Fact>
    Public Sub StartAppearsOnceADayAndAGroupAreChosen()
        F.Ui(Sub()
                 F.Main.RadPageView1.SelectedPage = F.Main.pageTournament
                 F.Main.cmbDatum.SelectedIndex = -1
             End Sub)
        ' With no day chosen, Start must be hidden.
        Assert.True(ProgramFixture.WaitFor(Function() Not F.Ui(Function() F.Main.cmdStartComm.Visible)))
        F.Ui(Sub() F.Main.cmbDatum.SelectedIndex = 1)
        Assert.True(ProgramFixture.WaitFor(Function() F.Ui(Function() F.Main.cmdStartComm.Visible)))
        F.OpenSample()
    End Sub

    ''' <summary>
    ''' Returns the item texts in list order; an empty list gives an empty array.
    ''' </summary>
    Private Shared Function ItemTexts(list As Telerik.WinControls.UI.RadDropDownList) As String()
        Return Enumerable.Range(0, list.Items.Count).Select(Function(i) list.Items(i).Text).ToArray()
    End Function
End Class
