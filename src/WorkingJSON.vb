''' <summary>
''' Holds one JSON:API-style document as a single string, built from lines joined with vbCrLf, with
''' doubled quotes standing for literal quotes. Its data array has one matches resource whose
''' attributes cover mat, number, phase, schedule, result, score, penalties and round. Its
''' relationships name a home competitor, an away competitor, an event and a match configuration,
''' each as a type and id pair. The included array carries one resource for each of those pairs, so
''' a reader resolves a relationship by finding the entry with the same type and id.
''' </summary>
Module WorkingJSON
    ''' <summary>
    ''' With no As clause this field is typed Object. The competitor entries hold several name forms
    ''' for print, TV and scoreboard, plus rank, seed and country, and only the away competitor
    ''' lists relationships of its own. The match configuration gives the rules, 3 rounds, round,
    ''' rest and injury timings, body and head thresholds, a video replay quota per side, a golden
    ''' point switch and a maxDifference of 12. The event gives discipline, division, gender and
    ''' weight category. Result fields are null, while score, penalties and round are 0.
    ''' </summary>
    Private JSONCode = "{" & vbCrLf &
  "  ""data"": [" & vbCrLf &
  "    {" & vbCrLf &
  "      ""type"": ""matches""," & vbCrLf &
  "      ""id"": ""103""," & vbCrLf &
  "      ""attributes"": {" & vbCrLf &
  "        ""mat"": 1," & vbCrLf &
  "        ""number"": ""103""," & vbCrLf &
  "        ""phase"": ""R32""," & vbCrLf &
  "        ""schedule"": {" & vbCrLf &
  "          ""status"": ""SCHEDULED""," & vbCrLf &
  "          ""scheduledStart"": ""1-01-01-T22:52:00+02:00""," & vbCrLf &
  "          ""estimatedStart"": ""1-01-01-T22:52:00+02:00""," & vbCrLf &
  "          ""actualStart"": ""1-01-01-T22:52:00+02:00""" & vbCrLf &
  "        }," & vbCrLf &
  "        ""result"": {" & vbCrLf &
  "          ""status"": null," & vbCrLf &
  "          ""decision"": null," & vbCrLf &
  "          ""homeType"": null," & vbCrLf &
  "          ""awayType"": null" & vbCrLf &
  "        }," & vbCrLf &
  "        ""score"": {" & vbCrLf &
  "          ""home"": 0," & vbCrLf &
  "          ""away"": 0" & vbCrLf &
  "        }," & vbCrLf &
  "        ""penalties"": {" & vbCrLf &
  "          ""home"": 0," & vbCrLf &
  "          ""away"": 0" & vbCrLf &
  "        }," & vbCrLf &
  "        ""round"": 0," & vbCrLf &
  "        ""roundTime"": null" & vbCrLf &
  "      }," & vbCrLf &
  "      ""relationships"": {" & vbCrLf &
  "        ""homeCompetitor"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""competitors""," & vbCrLf &
  "            ""id"": ""TPL-4124""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""awayCompetitor"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""competitors""," & vbCrLf &
  "            ""id"": ""TUN-1791""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""event"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""events""," & vbCrLf &
  "            ""id"": ""3b4ffc7c-0b14-48df-9116-1a1328627305""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""matchConfiguration"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""match-configurations""," & vbCrLf &
  "            ""id"": ""103_381561fc-5485-4b23-aefc-0762392d7313""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""refereeAssignment"": {}" & vbCrLf &
  "      }" & vbCrLf &
  "    }" & vbCrLf &
  "  ]," & vbCrLf &
  "  ""included"": [" & vbCrLf &
  "    {" & vbCrLf &
  "      ""type"": ""competitors""," & vbCrLf &
  "      ""id"": ""TPL-4124""," & vbCrLf &
  "      ""attributes"": {" & vbCrLf &
  "        ""competitorType"": ""A""," & vbCrLf &
  "        ""printName"": ""DOE John ""," & vbCrLf &
  "        ""printInitialName"": ""DOE John ""," & vbCrLf &
  "        ""tvName"": ""DOE John ""," & vbCrLf &
  "        ""tvInitialName"": ""J. DOE""," & vbCrLf &
  "        ""scoreboardName"": ""DOE J.""," & vbCrLf &
  "        ""rank"": 38," & vbCrLf &
  "        ""seed"": 25," & vbCrLf &
  "        ""country"": ""AUS""" & vbCrLf &
  "      }" & vbCrLf &
  "    }," & vbCrLf &
  "    {" & vbCrLf &
  "      ""type"": ""competitors""," & vbCrLf &
  "      ""id"": ""TUN-1791""," & vbCrLf &
  "      ""attributes"": {" & vbCrLf &
  "        ""competitorType"": ""A""," & vbCrLf &
  "        ""printName"": ""ROE Adam ""," & vbCrLf &
  "        ""printInitialName"": ""ROE Adam ""," & vbCrLf &
  "        ""tvName"": ""ROE Adam ""," & vbCrLf &
  "        ""tvInitialName"": ""A. ROE""," & vbCrLf &
  "        ""scoreboardName"": ""ROE A.""," & vbCrLf &
  "        ""rank"": 8," & vbCrLf &
  "        ""seed"": 8," & vbCrLf &
  "        ""country"": ""TUN""" & vbCrLf &
  "      }," & vbCrLf &
  "      ""relationships"": {" & vbCrLf &
  "        ""organization"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""organizations""," & vbCrLf &
  "            ""id"": ""fb7d418b-79bc-4896-a643-634f50863067""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""event"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""events""," & vbCrLf &
  "            ""id"": ""3b4ffc7c-0b14-48df-9116-1a1328627305""" & vbCrLf &
  "          }" & vbCrLf &
  "        }," & vbCrLf &
  "        ""participant"": {" & vbCrLf &
  "          ""data"": {" & vbCrLf &
  "            ""type"": ""participants""," & vbCrLf &
  "            ""id"": ""TUN-1791""" & vbCrLf &
  "          }" & vbCrLf &
  "        }" & vbCrLf &
  "      }" & vbCrLf &
  "    }," & vbCrLf &
  "    {" & vbCrLf &
  "      ""type"": ""match-configurations""," & vbCrLf &
  "      ""id"": ""103_381561fc-5485-4b23-aefc-0762392d7313""," & vbCrLf &
  "      ""attributes"": {" & vbCrLf &
  "        ""rules"": ""BESTOF3""," & vbCrLf &
  "        ""rounds"": 3," & vbCrLf &
  "        ""timing"": {" & vbCrLf &
  "          ""round"": ""2:00""," & vbCrLf &
  "          ""rest"": ""1:00""," & vbCrLf &
  "          ""injury"": ""1:00""" & vbCrLf &
  "        }," & vbCrLf &
  "        ""thresholds"": {" & vbCrLf &
  "          ""body"": 23," & vbCrLf &
  "          ""head"": 1" & vbCrLf &
  "        }," & vbCrLf &
  "        ""videoReplayQuota"": {" & vbCrLf &
  "          ""home"": 1," & vbCrLf &
  "          ""away"": 1" & vbCrLf &
  "        }," & vbCrLf &
  "        ""goldenPoint"": {" & vbCrLf &
  "          ""enabled"": false," & vbCrLf &
  "          ""time"": ""00:00""" & vbCrLf &
  "        }," & vbCrLf &
  "        ""maxDifference"": 12" & vbCrLf &
  "      }" & vbCrLf &
  "    }," & vbCrLf &
  "    {" & vbCrLf &
  "      ""type"": ""events""," & vbCrLf &
  "      ""id"": ""3b4ffc7c-0b14-48df-9116-1a1328627305""," & vbCrLf &
  "      ""attributes"": {" & vbCrLf &
  "        ""discipline"": ""Taekwondo Kyorugi""," & vbCrLf &
  "        ""division"": ""Seniors""," & vbCrLf &
  "        ""gender"": ""MALE""," & vbCrLf &
  "        ""name"": ""Men -80kg""," & vbCrLf &
  "        ""weightCategory"": ""M -80kg""," & vbCrLf &
  "        ""sportClass"": null," & vbCrLf &
  "        ""category"": null," & vbCrLf &
  "        ""role"": ""ATHLETE""" & vbCrLf &
  "      }" & vbCrLf &
  "    }" & vbCrLf &
  "  ]" & vbCrLf &
  "}"
End Module
