' Shared helpers: a themed message box, a daily error log, date text conversion, form positions
' kept in the registry, JSON array flattening, DBNull defaults, timestamp text and exception
' reports. Partijcode and maak_partijcode convert between a five-character slot text and a short
' match code. The slot text is a two-digit court, then ":" or a suffix letter, then a two-digit
' number. The two functions undo each other: with Veldaanduiding not 1, "01b05" gives "105.b" and
' back. Veldaanduiding, read only by Partijcode, chooses whether the court appears as digits or as
' a letter.
Imports System.Runtime.CompilerServices
Imports Telerik.WinControls
Imports System.Globalization
Imports System.Net.Sockets
Imports System.IO
Imports Telerik.WinControls.UI
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Linq
Imports System.Security.Claims
Imports Newtonsoft.Json

Module modFuncties

    Public Function TKW_msgbox(tekst As String, Optional style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional caption As String = "") As DialogResult
        Dim res As DialogResult
        RadMessageBox.SetThemeName(WS_Main_public.ThemeName)
        RadMessageBox.Instance.MinimumSize = New Size(100, 100)

        ' The test is bitwise, so any style containing the Question bit returns Show's result.
        ' Both paths show only an OK button; the other path returns DialogResult.None.
        If (style And MsgBoxStyle.Question) Then
            res = RadMessageBox.Show(tekst, caption, MessageBoxButtons.OK, RadMessageIcon.Info, "")
        Else
            RadMessageBox.Show(tekst, caption, MessageBoxButtons.OK, RadMessageIcon.Info, "")
            res = DialogResult.None
        End If

        Return res

    End Function


    Public Function LogError(ByVal errormessage As String) As Boolean

        Dim sdate As String = Format(Now, "dd-MM-yyyy HH:mm:ss")
        ' ASCII encoding turns non-ASCII characters into "?". Each entry is a blank line, the
        ' timestamp, the message and another blank line.
        Dim bytData() As Byte = System.Text.Encoding.ASCII.GetBytes(vbCrLf & sdate & vbCrLf & errormessage & vbCrLf & vbCrLf)

        ' There is one file per day in Logging beside the executable, created if absent and
        ' appended to. The stream is opened before the Try, so a failure to open it, such as a
        ' missing Logging folder, is not caught here.
        Dim FS As New FileStream(My.Application.Info.DirectoryPath & "\Logging\WebserverLoggingError-" & Format(Now, "yyyyMMdd") & ".txt", FileMode.Append)
        Try
            FS.Write(bytData, 0, bytData.Length)
            FS.Close()
        Catch ex As Exception
            FS.Close()
        End Try

        Return True

    End Function

    Public Function ConvertDate(ByVal datum As String) As String
        ' In ParseExact the "/" means the current culture's date separator, so the input must use
        ' that separator; the output is month first, formatted with es-US.
        Return DateTime.ParseExact(datum, "dd/MM/yyyy", CultureInfo.CurrentCulture).ToString("MM/dd/yyyy", CultureInfo.GetCultureInfo("es-US"))

    End Function

    Public Function ConvertDateSQL(ByVal datum As String) As String
        Dim vuldatum As Date = DateTime.ParseExact(datum, "dd/MM/yyyy", CultureInfo.CurrentCulture)

        ' Same conversion, wrapped in # to serve as a date literal in SQL text.
        Return "#" & vuldatum.ToString("MM/dd/yyyy", CultureInfo.GetCultureInfo("es-US")) & "#"

    End Function

    Public Function isloaded(ByRef frm As Form, Optional ByRef frmtag As String = "") As Boolean
        Dim retval = False
        If (Not frm Is Nothing) Then
            For Each openForm As Form In Application.OpenForms
                ' Names compare case-insensitively. An empty frmtag matches any Tag; otherwise the
                ' open form's Tag must equal it. Nothing for frm gives False.
                If UCase(openForm.Name) = UCase(frm.Name) And (frmtag = "" Or frmtag = openForm.Tag) Then
                    retval = True
                    Exit For
                End If
            Next
        End If
        Return retval
    End Function

    Public Function Partijcode(ByRef speeltijd As String) As String
        'constructie partijcode uit wedstrijdnummer
        Partijcode = ""
        ' Expects slot text such as "01:05": characters 1-2 are the court, 4-5 the number, and 3
        ' is ":" or a suffix.
        If speeltijd = "" Or speeltijd = Nothing Then
            Partijcode = ""
        Else
            If Veldaanduiding <> 1 Then   ' veldnummer is cijfer!
                Partijcode = Left(speeltijd, 2) & Right(speeltijd, 2)
            ElseIf Veldaanduiding = 1 Then  ' veldnummer is letter
                ' Court n becomes Chr(64 + n), so "03:07" gives "C07".
                Partijcode = Chr(Val(Left(speeltijd, 2)) + 64) & Right(speeltijd, 2)
            End If
            'streepje gewijzigd naar punt, werd geweigerd
            'alle voorloop nullen verwijderen.
            If Left(Partijcode, 1) = "0" Then
                Partijcode = Mid(Partijcode, 2)
            End If
            ' A suffix is kept after a dot: "02c10" gives "0210", then "210", then "210.c".
            If Mid(speeltijd, 3, 1) <> ":" Then
                Partijcode = Partijcode & "." & Mid(speeltijd, 3, 1)
            End If
        End If

    End Function
    Public Function maak_partijcode(ByRef wedstrijdnummer As String) As String
        Dim sep_wed As String = Replace(Trim(wedstrijdnummer), vbCr, "")

        ' Input shorter than three characters yields "0", the integer 0 returned as a string.
        If Len(sep_wed) < 3 Then
            Return 0
        End If

        ' A code starting with a digit gets one leading zero to restore four characters, or five
        ' plus the dot suffix: "105" becomes "0105". A leading letter is replaced by its two-digit
        ' court number: "C07" becomes "0307".
        If Left(sep_wed, 1) < "A" Then
            If Len(sep_wed) = 3 And InStr(sep_wed, ".") = 0 Then
                sep_wed = "0" & sep_wed
            End If
            If Len(sep_wed) = 5 And InStr(sep_wed, ".") > 0 Then
                sep_wed = "0" & sep_wed
            End If
        ElseIf Left(sep_wed, 1) >= "A" Then
            If Len(sep_wed) = 3 And InStr(sep_wed, ".") = 0 Then
                sep_wed = Right("0" & Trim(Str(Asc(Left(sep_wed, 1)) - 64)), 2) & Mid(sep_wed, 2)
            End If
            If Len(sep_wed) = 5 And InStr(sep_wed, ".") > 0 Then
                sep_wed = Right("0" & Trim(Str(Asc(Left(sep_wed, 1)) - 64)), 2) & Mid(sep_wed, 2)
            End If
        End If

        '(puntnummer verloren gaat)
        Dim sep_char As String = ":"
        ' The character after the dot replaces ":" as separator, and the code's characters 3-4
        ' become the number, so "0210.c" gives "02c10".
        If InStr(sep_wed, ".") <> 0 Then
            sep_char = Mid(sep_wed, InStr(sep_wed, ".") + 1, 1)
        End If
        Return Left(sep_wed, 2) & sep_char & Mid(sep_wed, 3, 2)
    End Function

    Public Function maakrondetijd(ByVal waarde As Integer) As String
        If waarde = -1 Then
            waarde = 3
        End If
        Dim retval As String = ""
        Dim gmiddeldetijd As Integer
        Dim uur As Integer
        Dim minuten As Integer
        'maximumtijd wordt berekend op basis van het gemiddelde per partij (15 minuten per partij) (De waarde van het maximum in wedstrijden is doorgegeven)
        gmiddeldetijd = waarde * 15
        uur = Int(gmiddeldetijd / 60)
        minuten = gmiddeldetijd - uur * 60
        retval = (uur + 10).ToString.Substring(1, 1) & ":" & (minuten + 100).ToString.Substring(1, 2)
        Return retval
    End Function

    Public Sub bewaar_positie(ByVal frm As Form)
        ' Minimized windows are skipped, so their off-screen coordinates never replace a stored
        ' position. Values go under TP4_Webserver\Forms\<form name>.
        If frm.WindowState = FormWindowState.Normal Or frm.WindowState = FormWindowState.Maximized Then
            SaveSetting("TP4_Webserver", "Forms\" & frm.Name, "Top", frm.Top)
            SaveSetting("TP4_Webserver", "Forms\" & frm.Name, "Height", frm.Height)
            SaveSetting("TP4_Webserver", "Forms\" & frm.Name, "Width", frm.Width)
            SaveSetting("TP4_Webserver", "Forms\" & frm.Name, "Left", frm.Left)
            SaveSetting("TP4_Webserver", "Forms\" & frm.Name, "Windowstate", frm.WindowState)
        End If
    End Sub

    ''' <summary>
    ''' The returned point is (Left, Top). Any failure leaves both at 0 because of Resume Next.
    ''' </summary>
    Public Function lees_positie(frm As Form) As Point
        On Error Resume Next

        Dim verpos As Integer = 0
        Dim horpos As Integer = 0

        If frm.WindowState = FormWindowState.Normal Or frm.WindowState = FormWindowState.Maximized Then
            ' With nothing stored, the form's current Top and Left are used. The name "left" finds
            ' the value saved as "Left" because registry value names ignore case.
            verpos = GetSetting("TP4_Webserver", "Forms\" & frm.Name, "Top", frm.Top)
            horpos = GetSetting("TP4_Webserver", "Forms\" & frm.Name, "left", frm.Left)
            If horpos < 0 Then
                horpos = 0
            End If
            ' With a single screen, a left edge beyond the working width is moved back by one
            ' width, so 2000 on a 1920-wide area becomes 80.
            If Screen.AllScreens.Count = 1 Then
                If horpos > (Screen.PrimaryScreen.WorkingArea.Width) Then
                    horpos = horpos - Screen.PrimaryScreen.WorkingArea.Width
                End If
            End If
        End If

        lees_positie = New Point(horpos, verpos)

        ' The form is only brought to the front; applying the returned point is left to the
        ' caller.
        frm.BringToFront()

    End Function

    Public Function CleanUpJSON(container As All_JSON_Classes.JSON_Container) As String
        Dim returnstring
        returnstring = JsonConvert.SerializeObject(container, Newtonsoft.Json.Formatting.None)
        ' Nested arrays are flattened by text replacement, so "[[1,2],[3]]" becomes "[1,2,3]". The
        ' result is parsed as a JObject, which requires a JSON object at the root, and is then
        ' written out indented.
        returnstring = Replace(Replace(Replace(returnstring, "[[", "["), "],[", ","), "]]", "]")
        Dim parsed As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(returnstring)
        returnstring = JsonConvert.SerializeObject(parsed, Newtonsoft.Json.Formatting.Indented)

        Return returnstring
    End Function
    'Used to test if a database value is DbNull. (in combination with comparision for empty or zero string)
    Public Function TestDbNullValue(inputdata As Object, Expectedvalue As String, Optional StringIfEmpty As String = "", Optional NumericIfZero As Integer = 0) As Object
        ' For DBNull, "S" returns StringIfEmpty (default "") and "N" returns NumericIfZero
        ' (default 0); any other Expectedvalue falls through and returns Nothing.
        If IsDBNull(inputdata) Then
            If Expectedvalue = "S" Then
                If StringIfEmpty <> "" Then Return StringIfEmpty Else Return ""
            ElseIf Expectedvalue = "N" Then
                If NumericIfZero <> 0 Then Return NumericIfZero Else Return 0
            End If
        Else
            ' A non-null value comes back unchanged, except an empty string under "S" with a
            ' non-empty StringIfEmpty. A numeric zero under "N" is never replaced.
            If Expectedvalue = "S" AndAlso StringIfEmpty <> "" AndAlso inputdata = "" Then
                Return StringIfEmpty
            Else
                Return inputdata
            End If
        End If

    End Function

    Public Function maakProtocoldatumtijd(datum As Date, tijd As String) As String

        Dim dag As Integer = datum.Day
        Dim maand As Integer = datum.Month
        Dim jaar As Integer = datum.Year
        ' tijd must have hours in characters 1-2 and minutes in 4-5, as in "09:30"; building the
        ' DateTime makes out-of-range values throw.
        Dim uren As Integer = CInt(Left(tijd, 2))
        Dim minuten As Integer = CInt(tijd.Substring(3, 2))
        Dim DatumTijd As Date = New DateTime(jaar, maand, dag, uren, minuten, 0, DateTimeKind.Utc)

        Dim returnstring As String
        ' The parts are zero-padded through +100 and the offset is always +02:00, so "09:30" ends
        ' in "-T09:30:00+02:00".
        returnstring = jaar.ToString & "-" & (maand + 100).ToString.Substring(1, 2) & "-" & (dag + 100).ToString.Substring(1, 2) & "-T" &
                       (uren + 100).ToString.Substring(1, 2) & ":" & (minuten + 100).ToString.Substring(1, 2) & ":00" & "+02:00"

        Return returnstring
    End Function



    Public Function GetExceptionInfo(ByVal ex As Exception) As String
        Dim sRet As String
        Dim nErrID As Integer
        Dim st As StackTrace = New StackTrace(ex, True)
        Dim sf As StackFrame
        Dim nLine As Integer
        Dim sFile As String

        'Get the information on the error
        nErrID = Runtime.InteropServices.Marshal.GetHRForException(ex)
        sRet = ex.GetType().ToString() + "(0x" + nErrID.ToString("X8") + "): " +
                ex.Message + Environment.NewLine +
                ex.StackTrace + Environment.NewLine

        'Build the context around the error
        For Each sf In st.GetFrames()
            ' Only frames with a known line number add a Line/Filename entry, and line numbers
            ' exist only when symbol files are available.
            If sf.GetFileLineNumber() > 0 Then
                nLine = sf.GetFileLineNumber()
                sFile = System.IO.Path.GetFileName(sf.GetFileName())
                sRet += "Line:" & nLine & " Filename: " & sFile & Environment.NewLine
            End If
        Next

        'Return the message
        Return sRet

    End Function

End Module
