' The VIES stand-in (stubs/vies) must answer through http_proxy, as the README's test command sets up.
<Collection("SELBETO")>
Public Class StartTests

    ''' <summary>
    ''' With no arguments the program's Main runs in its own domain, and the collected message-box
    ''' texts must be exactly this one, so any extra dialog fails the test.
    ''' </summary>
    <Fact>
    Public Sub NoArgumentsShowsOnlyTheTordeDorMessage()
        Assert.Equal({"This Program can only be used with TordeDor"}, ProgramRun.Start(False))
    End Sub

    <Theory>
    <InlineData("NL", "BE 0123.456.749", "BE 0123.456.749 is geldig")>
    <InlineData("FR", "BE0000000097", "BE0000000097 est non valable")>
    <InlineData("EN", "CZ12345678", "CZ12345678 is valid")>
    <InlineData("DE", "BE0123456749", "BE0123456749")>
    Public Sub LanguageAndNumberShowTheVerdictInThatLanguage(ByVal language As String, ByVal number As String, ByVal message As String)
        ' ProgramRun returns the message-box texts in the order they were shown, so each row
        ' expects one verdict in the chosen language; the DE row expects the number alone.
        Assert.Equal({message}, ProgramRun.Start(False, language, number))
    End Sub

    <Fact>
    Public Sub ServiceFaultShowsItsMessageAndCountsAsNotValid()
        ' A fault from the service is shown first in its own box, and then the number gets the
        ' not-valid verdict; the one-letter input "B" takes the same path.
        Assert.Equal({"INVALID_INPUT", "QQ123 is not valid"}, ProgramRun.Start(False, "EN", "QQ123"))
        Assert.Equal({"INVALID_INPUT", "B is not valid"}, ProgramRun.Start(False, "EN", "B"))
    End Sub

    <Fact>
    Public Sub AutocheckWritesTheResultFileAndTheCheckMarker()
        ' A fresh GUID-named folder keeps each run apart, so the marker files checked below cannot
        ' be left over from an earlier run.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim input As String = Path.Combine(folder, "clients.txt")
        ' Input lines are id|number; the first keeps spaces and dots to show they are removed, so
        ' "BE 0123.456.749" becomes "BE0123456749" in the result.
        File.WriteAllText(input, "C001|BE 0123.456.749" & vbCrLf & "C002|BE0000000097" & vbCrLf & "C003|SI12345678" & vbCrLf)
        ' The exe runs as a separate mono process here, not through ProgramRun, with standard
        ' error redirected. MONO_IOMAP=all lets mono resolve paths regardless of case and
        ' backslashes.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SELBETO.exe") & """ AUTOCHECK """ & input & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using program As Process = Process.Start(info)
            ' Standard error is read to the end before waiting, so a full pipe cannot block the
            ' program; if the 60-second wait times out, that output becomes the failure message.
            Dim errors As String = program.StandardError.ReadToEnd()
            Assert.True(program.WaitForExit(60000), errors)
        End Using
        ' The result file takes the input name plus "_Result". Its tab-separated columns are id,
        ' normalised number, 1 or 0 for valid, name, two street fields, postal code, city and
        ' country; the invalid C002 row leaves all six address fields empty.
        Assert.Equal("C001" & vbTab & "BE0123456749" & vbTab & "1" & vbTab & "NV SELBENOR" & vbTab & "Kerkstraat 12" & vbTab & vbTab & "9000" & vbTab & "Gent" & vbTab & "BE" & vbCrLf &
                     "C002" & vbTab & "BE0000000097" & vbTab & "0" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf &
                     "C003" & vbTab & "SI12345678" & vbTab & "1" & vbTab & "Novak d.o.o." & vbTab & "Slovenska cesta 1" & vbTab & vbTab & "1000" & vbTab & " Ljubljana" & vbTab & "SI" & vbCrLf,
                     File.ReadAllText(Path.Combine(folder, "clients_Result.txt")))
        Assert.True(File.Exists(Path.Combine(folder, "SelbeTo.chk")))
        Assert.False(File.Exists(Path.Combine(folder, "SelbeTo.del")))
    End Sub

    <Fact>
    Public Sub AutocheckCancelledLeavesNoResultButTheDeleteMarker()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim input As String = Path.Combine(folder, "clients.txt")
        File.WriteAllText(input, "C001|BE0123456749" & vbCrLf)
        ' An old result file and a check marker are written first, so the test can show that
        ' cancelling removes both.
        File.WriteAllText(Path.Combine(folder, "clients_Result.txt"), "old")
        File.WriteAllText(Path.Combine(folder, "SelbeTo.chk"), "")
        ' With cancel True the timer clicks the progress window's Cancel button, and no message
        ' box is expected.
        Assert.Empty(ProgramRun.Start(True, "AUTOCHECK", input))
        Assert.False(File.Exists(Path.Combine(folder, "clients_Result.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "SelbeTo.chk")))
        Assert.True(File.Exists(Path.Combine(folder, "SelbeTo.del")))
        ' An input whose extension is not lowercase ".txt" stays.
        Dim upper As String = Path.Combine(folder, "others.TXT")
        File.WriteAllText(upper, "C001|BE0123456749" & vbCrLf)
        ' The same cancel path is run on a second input in the same folder.
        Assert.Empty(ProgramRun.Start(True, "AUTOCHECK", upper))
        Assert.True(File.Exists(upper))
    End Sub

    <Fact>
    Public Sub AutocheckOfAMissingFileSaysSo()
        ' A GUID file name under the temp folder makes sure the file is absent; the expected text
        ' is the full path followed by " does not exist".
        Dim input As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Assert.Equal({input & " does not exist"}, ProgramRun.Start(False, "AUTOCHECK", input))
    End Sub
End Class

''' <summary>
''' Sharing the "SELBETO" collection with StartTests keeps xUnit from running these tests in
''' parallel with those program runs.
''' </summary>
<Collection("SELBETO")>
Public Class CheckVatNbrTests

    <Fact>
    Public Sub CheckViesButtonFillsTheFields()
        Using form As New frmVIES()
            form.TextBoxVATNbr.Text = "BE0123456749"
            ' The form closes in its Load handler on every start, so the button's Click is raised directly.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.btnCheckVies, {EventArgs.Empty})
            ' Label1 shows "True" for a valid number, and the error box stays empty.
            Assert.Equal({"NV SELBENOR", "Kerkstraat 12", "", "9000", "Gent", "BE", "", "True"},
                         {form.TextBoxName.Text, form.TextBoxStreet1.Text, form.TextBoxStreet2.Text, form.TextBoxPostalcode.Text, form.TextBoxCity.Text, form.TextBoxCountry.Text, form.TextBoxErrorMessage.Text, form.Label1.Text})
        End Using
    End Sub

    ' Name, Street1, Street2, PostalCode, City and Country as each country group's address rule reads them.
    <Theory>
    <InlineData("be 0987.654.312", "BVBA ZONDERPOST|Dorpsplein 1|||Brugge|BE")>
    <InlineData("CZ12345678", "ABC s.r.o.|Vodickova 12||110 00| Praha|CZ")>
    <InlineData("DK12345678", "Hansen ApS|Vestergade 3||8000| Aarhus C|DK")>
    <InlineData("EE100123456", "Tamm OU|Tartu mnt 2 ||10115| Tallinn|EE")>
    <InlineData("EL123456789", "|||||GR")>
    <InlineData("FI12345678", "Virtanen Oy|Mannerheimintie 1||00100|Helsinki|FI")>
    <InlineData("GB123456789", "Abbey Ltd|1 Abbey Road Flat 2 Westminster|||London|GB")>
    <InlineData("HU12345678", "Kovacs Kft| Fo utca 1||1011|Budapest|HU")>
    <InlineData("LV40003012345", "SIA Berzs|Brivibas iela 10||1050| Riga|LV")>
    <InlineData("PT501234567", "Silva Lda|Rua Augusta 100|2 Andar|1100-053| Lisboa|PT")>
    <InlineData("SE556012345601", "Svensson AB|Storgatan 1||111 22| Stockholm|SE")>
    <InlineData("SI12345678", "Novak d.o.o.|Slovenska cesta 1||1000| Ljubljana|SI")>
    <InlineData("SK2020123456", "Horvath s.r.o.|Hlavna 5||81101| Bratislava|SK")>
    <InlineData("DE123456789", "|||||DE")>
    Public Sub AddressIsParsedPerCountry(ByVal number As String, ByVal expected As String)
        Using form As New frmVIES()
            Dim info As frmVIES.stVatNumberInfo = form.CheckVatNbr(number)
            Assert.True(info.IsValid)
            ' The six address fields are joined with "|" so that each row compares one string.
            ' Leading and trailing spaces are kept as parsed, and the EL and DE rows expect only
            ' the country code.
            Assert.Equal(expected, String.Join("|", {info.Name, info.Street1, info.Street2, info.PostalCode, info.City, info.Country}))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownNumberIsNotValidAndNormalised()
        Using form As New frmVIES()
            ' The lower-case prefix, dash and dots are normalised to "BE0000000097"; a number that
            ' is not valid gets "Invalid VAT number", and Name stays Nothing.
            Dim info As frmVIES.stVatNumberInfo = form.CheckVatNbr("be-0000.000.097")
            Assert.Equal("BE0000000097", info.VatNr)
            Assert.False(info.IsValid)
            Assert.Equal("Invalid VAT number", info.ErrorMessage)
            Assert.Null(info.Name)
        End Using
    End Sub
End Class
