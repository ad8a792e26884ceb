Imports Newtonsoft.Json.Linq

''' <summary>
''' The GET requests of the scoring-system server, over HTTP as Start sets it up, answered from the
''' sample tournament (day 1, category group 1).
''' </summary>
<Collection("Program")>
Public Class ScoringApiTests
    ''' <summary>
    ''' The one fixture shared by the "Program" collection, with the sample's day 1 and category
    ''' group 1 chosen.
    ''' </summary>
    Private ReadOnly F As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        F = fixture
    End Sub

    ''' <summary>The JSON part of an answer, which ends in a line "200 Ok".</summary>
    Private Function Json(path As String) As JObject
        Dim answer = F.HttpGet(path)
        ' Every JSON answer ends in CRLF and "200 Ok"; cutting 8 characters, 2 for CRLF and 6 for
        ' "200 Ok", leaves the bare JSON.
        Assert.EndsWith(vbCrLf & "200 Ok", answer)
        Return JObject.Parse(answer.Substring(0, answer.Length - 8))
    End Function

    Private Shared Function Ids(items As JToken) As String()
        ' Keeps the order of the items, so whole id sequences can be compared.
        Return items.Select(Function(i) CStr(i("id"))).ToArray()
    End Function

    ''' <summary>The scheduled start of the first match of an answer.</summary>
    Private Function FirstStart(path As String) As String
        ' The first data item's scheduled start, used to check the date format of several answers.
        Return CStr(Json(path)("data")(0)("attributes")("schedule")("scheduledStart"))
    End Function

    <Fact>
    Public Sub StatusHelpEventNameAndAnUnknownPath()
        Assert.Equal("200 Ok", F.HttpGet("/status"))
        Assert.Equal(APIText, F.HttpGet("/help"))
        Assert.Equal("Amsterdam Taekwondo Open 2026" & vbCrLf & "200 Ok", F.HttpGet("/eventname"))
        Dim unknown = F.HttpGet("/rankings")
        ' An unknown path is answered with this line followed by the API help text.
        Assert.StartsWith("Invalid parameter provided.", unknown)
        Assert.Contains(APIText, unknown)
    End Sub

    <Fact>
    Public Sub EventsOfTheActiveCategories()
        Dim events = Json("/events")("data")
        ' Only active categories with pools appear, in this order.
        Assert.Equal({"Boys -45kg", "Girls -44kg", "Men -55kg", "Women -57kg"}, events.Select(Function(e) CStr(e("attributes")("name"))))
        Dim one = Json("/events/22408ef4-8806-4a62-8b35-7eeb9446b15d")("data").Single()
        Assert.Equal("Seniors", CStr(one("attributes")("division")))
        Assert.Equal("FEMALE", CStr(one("attributes")("gender")))
        Assert.Equal("W -57kg", CStr(one("attributes")("weightCategory")))
        Assert.Equal({"c5af95c1-3358-497e-8e70-d0d8a61f37d1", "2da23506-d5ae-45c2-8b6b-f6dc8d1ad00b", "6a973a4a-d108-4999-8b3d-5970e4e0c88a", "22408ef4-8806-4a62-8b35-7eeb9446b15d"}, Ids(events))
        Try
            ' An active category without pools, a division named otherwise, an unset tournament type.
            F.Scalar("insert into leeftijdcategorien (id, omschrijving, actief, measurement) values (7, 'Veterans', 1, 0)")
            F.Scalar("update leeftijdcategorien set omschrijving='Masters' where id=5")
            F.Scalar("update toernooiTKW set WT_Toernooitype=-1")
            ' The requests run on another task while this thread closes any message box every 5
            ' seconds, so a box on the program's UI thread cannot hold up the answer unseen.
            Dim answers = Threading.Tasks.Task.Run(Function() {F.HttpGet("/events"), F.HttpGet("/matches/101")})
            Dim boxes = ""
            Do Until answers.Wait(5000)
                boxes &= F.CloseMessageBox()
            Loop
            ' No text collected means no message box appeared.
            Assert.Equal("", boxes)
            ' The match request still answers JSON with the changed rows.
            Assert.StartsWith("{", answers.Result(1))
            Dim names = JObject.Parse(answers.Result(0).Substring(0, answers.Result(0).Length - 8))("data").Select(Function(e) CStr(e("attributes")("name")))
            ' The same four events as before: the category without pools stays out.
            Assert.Equal({"Boys -45kg", "Girls -44kg", "Men -55kg", "Women -57kg"}, names)
        Finally
            ' Restores the rows so the other tests see the sample as made; Scalar is used here
            ' just to run the statements.
            F.Scalar("delete from leeftijdcategorien where id=7")
            F.Scalar("update leeftijdcategorien set omschrijving='Seniors' where id=5")
            F.Scalar("update toernooiTKW set WT_Toernooitype=0")
        End Try
    End Sub

    <Fact>
    Public Sub ParticipantsByStartNumberGalAndCoachGol()
        ' The participant list holds 16 entries.
        Assert.Equal(16, Json("/participants")("data").Count)
        ' "TPL-" with a start number looks a person up by start number; GBR-6034 below is found by
        ' GAL, and NED-C123 is a coach's GOL.
        Dim athlete = Json("/participants/TPL-9")
        Assert.Equal("Olivia", CStr(athlete("data")(0)("attributes")("givenName")))
        Assert.Equal("Leeds Taekwondo Academy", CStr(athlete("included")(0)("attributes")("name")))
        Assert.Equal("Taylor", CStr(Json("/participants/GBR-6034")("data")(0)("attributes")("familyName")))
        Dim coach = Json("/participants/NED-C123")("data")(0)
        Assert.Equal("COACH", CStr(coach("attributes")("mainRole")))
        ' The organization id is "ORG_" followed by the id that was asked for.
        Assert.Equal("ORG_NED-C123", CStr(coach("relationships")("organization")("data")("id")))
        Dim all = Json("/participants")
        Assert.Equal("NED-2341", CStr(all("data")(0)("id")))
        Assert.Equal("Taekwondo Centrum Amsterdam", CStr(all("included")(0)("attributes")("name")))
        ' A role filter of COACH leaves the one coach.
        Assert.Equal("NED-C123", CStr(Json("/participants/?filter[role]=COACH")("data").Single()("id")))
    End Sub

    ''' <summary>A coach whose GOL has no dash, and an athlete of a club without a country row and without a seed row.</summary>
    <Fact>
    Public Sub APlainGolAndAnAthleteWithoutCountryOrSeedRow()
        ' A coach whose GOL has no dash, plus a club with a NULL country code and an athlete of
        ' that club with no seed row.
        F.Scalar("insert into foto_officials (id, officialnaam, GOL, functie, verenigingsnummer) values (2, 'Anna Smit', 'C4711', 14, 2)")
        F.Scalar("insert into verenigingen (verenigingsnummer, naam, landcode) values (8, 'Club Noord', NULL)")
        F.Scalar("insert into toernooideelnemers (startnummer, naam, roepnaam, naam_in_toernooi, GAL, geslacht, verenigingsnummer, onderdeel_1) values (90, 'Noord', 'Nina', 'Nina Noord', 'NED-9001', 1, 8, 2)")
        Try
            ' The GOL without a dash is still found and answered as a coach.
            Assert.Equal("COACH", CStr(Json("/participants/C4711")("data").Single()("attributes")("mainRole")))
            Assert.Equal("Club Noord", CStr(Json("/participants/TPL-90")("included").Single()("attributes")("name")))
            Dim nina = Json("/competitors/NED-9001")("data").Single()("attributes")
            ' A missing country gives an empty string, and a missing seed row gives 0.
            Assert.Equal({"", "0"}, {CStr(nina("country")), CStr(nina("seed"))})
        Finally
            ' Removes the added rows so the counts of the other tests stay as in the sample.
            F.Scalar("delete from foto_officials where id=2")
            F.Scalar("delete from verenigingen where verenigingsnummer=8")
            F.Scalar("delete from toernooideelnemers where startnummer=90")
        End Try
    End Sub

    <Fact>
    Public Sub CompetitorsWithRankSeedAndCountry()
        Dim all = Json("/competitors")
        ' As with participants, 16 competitors, starting with the same GAL and club.
        Assert.Equal(16, all("data").Count)
        Assert.Equal("NED-2341", CStr(all("data")(0)("id")))
        Assert.Equal("Taekwondo Centrum Amsterdam", CStr(all("included")(0)("attributes")("name")))
        Dim emma = Json("/competitors/NED-2402")("data").Single()
        Assert.Equal("Emma Visser", CStr(emma("attributes")("tvName")))
        Assert.Equal(1, CInt(emma("attributes")("seed")))
        Assert.Equal(2, CInt(emma("attributes")("rank")))
        Assert.Equal("NED", CStr(emma("attributes")("country")))
        Assert.Equal("ORG_NED-2402", CStr(emma("relationships")("organization")("data")("id")))
        ' The competitor's event is among the included items, with id 2.
        Assert.Equal("2", CStr(Json("/competitors/NED-2402")("included").Single(Function(i) CStr(i("type")) = "events")("id")))
    End Sub

    <Fact>
    Public Sub OrganizationsAndTheClubOfAGal()
        Dim clubs = Json("/organizations")("data")
        Assert.Equal(7, clubs.Count)
        ' The clubs come sorted by name without regard to case.
        Assert.Equal(clubs.Select(Function(c) CStr(c("attributes")("name"))).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase), clubs.Select(Function(c) CStr(c("attributes")("name"))))
        Dim club = Json("/organizations/GBR-6034")("data").Single()
        Assert.Equal("Leeds Taekwondo Academy", CStr(club("attributes")("name")))
        Assert.Equal("GBR", CStr(club("attributes")("country")))
        Assert.Equal("Taekwondo Centrum Amsterdam", CStr(Json("/organizations/NED-C123")("data").Single()("attributes")("name")))
        ' A plain number finds the organization by its club number.
        Assert.Equal("Leeds Taekwondo Academy", CStr(Json("/organizations/7")("data").Single()("attributes")("name")))
        ' Empty arguments still give an object, not Nothing.
        Assert.NotNull(modGetOrganization.GetOrganizationAttributes("", ""))
    End Sub

    <Fact>
    Public Sub MedalWinnersGoldSilverAndTwoBronze()
        ' Gold, silver and two bronze places.
        Assert.Equal({1, 2, 3, 3}, modGetMedalWinners.GetMedalWinners("").Select(Function(m) m.attributes.position))
    End Sub

    <Fact>
    Public Sub MatchesOfTheDayWithTheirIncludesFiltersAndUnknownNumber()
        Dim matches = Json("/matches")
        Assert.Equal({"101", "102", "103", "104", "201"}, Ids(matches("data")))
        Dim included = matches("included").ToList()
        ' The match configuration id starts with the match number and an underscore.
        Dim config = included.First(Function(i) CStr(i("type")) = "match-configurations" AndAlso CStr(i("id")).StartsWith("102_"))
        Assert.Equal(3, CInt(config("attributes")("rounds")))
        Assert.Equal("1:30", CStr(config("attributes")("timing")("round")))
        Assert.Contains(included, Function(i) CStr(i("type")) = "match-referee-assignments" AndAlso CStr(i("id")) = "102")
        Assert.Contains(included, Function(i) CStr(i("id")) = "NED-2341" AndAlso CStr(i("attributes")("tvName")) = "Daan de Vries")
        ' The match refers to its event by a GUID, and that event is included with its name.
        Assert.Equal("c5af95c1-3358-497e-8e70-d0d8a61f37d1", CStr(matches("data")(0)("relationships")("event")("data")("id")))
        Assert.Contains(included, Function(i) CStr(i("id")) = "c5af95c1-3358-497e-8e70-d0d8a61f37d1" AndAlso CStr(i("attributes")("name")) = "Boys -45kg")

        ' The mat filter keeps the matches of court 2.
        Assert.Equal({"201", "202", "203"}, Ids(Json("/matches?filter[mat]=2")("data")))
        ' Sorting on -mat puts court 2's matches before court 1's, each court in match order.
        Assert.Equal({"201", "202", "203", "101", "102"}, Ids(Json("/matches?sort=-mat")("data")))
        ' The "day2-" prefix picks match 101 of day two instead of the chosen day.
        Dim dayTwo = Json("/matches/day2-101")("data").Single()
        Assert.Equal("NED-2402", CStr(dayTwo("relationships")("homeCompetitor")("data")("id")))
        Assert.Equal("ESP-5120", CStr(dayTwo("relationships")("awayCompetitor")("data")("id")))
        ' An unknown match number gives "204 No Content" before the status line.
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches/999"))

        ' A start time carries a dash before the T and a +02:00 offset.
        Assert.Equal("2026-12-15-T09:00:00+02:00", FirstStart("/matches"))
        Assert.Equal("2026-12-15-T09:20:00+02:00", FirstStart("/matches/102"))
        ' A day without data gives an empty line, not a 204.
        Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/matches/day9-101"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches?filter[event]=m-u99"))
        ' URL-encoded brackets are read the same as the plain filter above.
        Assert.Equal({"201", "202", "203"}, Ids(Json("/matches?filter%5Bmat%5D=2")("data")))
    End Sub

    <Fact>
    Public Sub ResultOfAFinishedMatch()
        ' The result holds the decision, win and loss types, and the final score and penalties of
        ' match 201.
        Dim match = Json("/matches/201/result")("data").Single()("attributes")
        Assert.Equal("PTG", CStr(match("result")("decision")))
        Assert.Equal("WIN", CStr(match("result")("homeType")))
        Assert.Equal("LOSS", CStr(match("result")("awayType")))
        Assert.Equal({17, 5}, {CInt(match("score")("home")), CInt(match("score")("away"))})
        Assert.Equal({1, 3}, {CInt(match("penalties")("home")), CInt(match("penalties")("away"))})
        Assert.Equal("2026-12-15-T09:00:00+02:00", FirstStart("/matches/201/result"))
        Assert.Equal("Girls -44kg", CStr(Json("/matches/201/result")("included").Single(Function(i) CStr(i("type")) = "events")("attributes")("name")))
        Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/matches/day9-201/result"))
        ' An event filter that matches nothing, or a mat other than the match's own, gives 204.
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches/201/result?filter[event]=m-u99"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches/201/result?filter%5Bmat%5D=1"))
    End Sub

    <Fact>
    Public Sub ActionsOfAMatch()
        Dim match = Json("/matches/202/actions")("data").Single()
        Assert.Equal("202", CStr(match("attributes")("number")))
        Assert.Equal({9, 11}, {CInt(match("attributes")("score")("home")), CInt(match("attributes")("score")("away"))})
        Assert.Equal("BEL-1213", CStr(match("relationships")("homeCompetitor")("data")("id")))
        Assert.Equal("2026-12-15-T09:20:00+02:00", FirstStart("/matches/202/actions"))
        Assert.Equal("Girls -44kg", CStr(Json("/matches/202/actions")("included").Single(Function(i) CStr(i("type")) = "events")("attributes")("name")))
        Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/matches/day9-202/actions"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches/202/actions?filter[event]=m-u99"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/matches/202/actions?filter%5Bmat%5D=1"))
    End Sub

    <Fact>
    Public Sub ResultDetailWithTheRoundScores()
        ' The round scores come from "day1-201"; IntermediateResult3 has the last round's decision
        ' and score.
        Dim match = Json("/resultdetail/day1-201")("data").Single()("attributes")
        Assert.Equal({7, 2}, {CInt(match("IntermediateResult1")("scorehome")), CInt(match("IntermediateResult1")("scoreaway"))})
        Assert.Equal("R-PTG", CStr(match("IntermediateResult3")("decision")))
        Assert.Equal(17, CInt(match("IntermediateResult3")("scorehome")))
        Assert.Equal("2026-12-15-T09:00:00+02:00", FirstStart("/resultdetail/201"))
        Assert.Equal("Girls -44kg", CStr(Json("/resultdetail/201")("included").Single(Function(i) CStr(i("type")) = "events")("attributes")("name")))
        Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/resultdetail/day9-201"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/resultdetail/201?filter[event]=m-u99"))
        Assert.Equal("204 No Content" & vbCrLf & "200 Ok", F.HttpGet("/resultdetail/201?filter%5Bmat%5D=1"))
        Try
            ' A short score text: each request logs the error and answers without data.
            F.Scalar("update toernooiindex set uitslag='7-5' where volgnummer=5")
            Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/resultdetail/201"))
            Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/matches/201/result"))
            Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/matches/201/actions"))
        Finally
            ' Puts back the sample's score text.
            F.Scalar("update toernooiindex set uitslag='17-05' where volgnummer=5")
        End Try
    End Sub

    <Fact>
    Public Sub SessionsAndMatchConfigurationsAnswer()
        ' Sessions answer with an empty line and the status, and match configurations with nothing
        ' at all.
        Assert.Equal(vbCrLf & "200 Ok", F.HttpGet("/sessions"))
        Assert.Equal("", F.HttpGet("/matchconfigurations"))
    End Sub

    ''' <summary>Semi-finals of a conventional (cadets) and a best-of-3 (juniors) category without a PTG.</summary>
    <Fact>
    Public Sub MatchConfigurationsOfSemiFinalsWithoutPtg()
        ' Without a PTG value, the semi-final configurations of matches 102 and 104 get a
        ' maxDifference of 0.
        F.Scalar("update lftcatklasserondes set PTG=NULL where id in (1,2)")
        Try
            Dim configs = Json("/matches")("included").Where(Function(i) CStr(i("type")) = "match-configurations").ToList()
            Assert.Equal(0, CInt(configs.First(Function(c) CStr(c("id")).StartsWith("102_"))("attributes")("maxDifference")))
            Assert.Equal(0, CInt(configs.First(Function(c) CStr(c("id")).StartsWith("104_"))("attributes")("maxDifference")))
        Finally
            ' Restores the sample's PTG of 12.
            F.Scalar("update lftcatklasserondes set PTG=12 where id in (1,2)")
        End Try
    End Sub
End Class
