Imports System.IO

Public Class frmVIES
    Private strInvalidVatNbr As String
    ''' <summary>
    ''' One record per checked number. ClientCode is filled only in batch mode, and the text fields
    ''' stay Nothing when the number is not valid.
    ''' </summary>
    Public Structure stVatNumberInfo
        Public ClientCode As String
        Public VatNr As String
        Public Name As String
        Public Street1 As String
        Public Street2 As String
        Public PostalCode As String
        Public City As String
        Public Country As String
        Public IsValid As Boolean
        Public IsError As Boolean
        Public ErrorMessage As String
    End Structure

    Private Sub frmVIES_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strvatnbr, strLanguage As String
        Dim strnlIsValid, frIsValid, enIsValid As String
        Dim strnlNotValid, frNotValid, enNotValid As String
        strnlIsValid = " is geldig"
        frIsValid = " est valable"
        enIsValid = " is valid"
        strnlNotValid = " is niet geldig"
        frNotValid = " est non valable"
        enNotValid = " is not valid"
        Dim strText As String = String.Empty
        Dim strText2 As String = String.Empty

        ' The form is only meant to start with arguments: a language code or AUTOCHECK, then a VAT
        ' number or an input file path.
        If My.Application.CommandLineArgs.Count = 0 Then
            MessageBox.Show("This Program can only be used with TordeDor")
            Me.Close()
            Exit Sub
        End If

        If My.Application.CommandLineArgs(0) = "AUTOCHECK" Then
            Dim fiInputFile As FileInfo
            fiInputFile = New FileInfo(My.Application.CommandLineArgs(1))
            If fiInputFile.Exists = False Then
                MessageBox.Show(My.Application.CommandLineArgs(1) & " does not exist", "SelbeTo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End If
            ' Old marker files are removed first so that a marker from an earlier run never
            ' outlives this one. File.Delete does nothing when the file is missing.
            File.Delete(fiInputFile.Directory.FullName & "\" & "SelbeTo.chk")
            File.Delete(fiInputFile.Directory.FullName & "\" & "SelbeTo.del")

            ' The result file sits next to the input, e.g. "clients.txt" (or "clients.TXT") gives
            ' "clients_Result.txt". CheckAutoNbrs returns False only when the run is cancelled.
            ' That case deletes the result file and leaves SelbeTo.del, while success leaves
            ' SelbeTo.chk.
            If CheckAutoNbrs(My.Application.CommandLineArgs(1), Path.ChangeExtension(My.Application.CommandLineArgs(1), Nothing) & "_Result.txt") = False Then
                File.Delete(Path.ChangeExtension(My.Application.CommandLineArgs(1), Nothing) & "_Result.txt")
                File.Create(fiInputFile.Directory.FullName & "\" & "SelbeTo.del").Close()
            Else
                File.Create(fiInputFile.Directory.FullName & "\" & "SelbeTo.chk").Close()
            End If
            Me.Close()
            Exit Sub
        Else
            ''Calling the function CheckVatNbr, needs an instance of structure stVatNumberInfo
            Dim uVatNumberInfo As stVatNumberInfo

            ' A second argument is required; CommandLineArgs(1) throws without one.
            strvatnbr = My.Application.CommandLineArgs(1)
            uVatNumberInfo = CheckVatNbr(strvatnbr)

            strLanguage = My.Application.CommandLineArgs(0)
            If strLanguage = "" Then strLanguage = "EN"
            ' Matching is case-sensitive. A code other than NL, FR or EN leaves both texts empty,
            ' so the message shows only the number.
            Select Case strLanguage
                Case "NL"
                    strText = strnlIsValid
                    strText2 = strnlNotValid
                Case "FR"
                    strText = frIsValid
                    strText2 = frNotValid
                Case "EN"
                    strText = enIsValid
                    strText2 = enNotValid
            End Select
            If uVatNumberInfo.IsValid Then
                MessageBox.Show(My.Application.CommandLineArgs(1) & strText, "SelbeTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Application.CommandLineArgs(1) & strText2, "SelbeTo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Me.Close()
        End If
    End Sub
    Private Sub btnCheckVies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckVies.Click
        'Calling the function CheckVatNbr, needs an instance of structure stVatNumberInfo
        Dim uVatNumberInfo As stVatNumberInfo

        uVatNumberInfo = CheckVatNbr(TextBoxVATNbr.Text)

        TextBoxName.Text = uVatNumberInfo.Name
        TextBoxStreet1.Text = uVatNumberInfo.Street1
        TextBoxStreet2.Text = uVatNumberInfo.Street2
        TextBoxPostalcode.Text = uVatNumberInfo.PostalCode
        TextBoxCity.Text = uVatNumberInfo.City
        TextBoxCountry.Text = uVatNumberInfo.Country
        TextBoxErrorMessage.Text = uVatNumberInfo.ErrorMessage
        ' The Boolean is shown as "True" or "False" through VB's implicit conversion.
        Label1.Text = uVatNumberInfo.IsValid
    End Sub
    ''' <summary>
    ''' Fills the caption words for NL, FR or EN. Any other code leaves the ByRef arguments
    ''' unchanged.
    ''' </summary>
    Private Sub Translate(ByVal strLanguage As String, ByRef strName As String, ByRef strStreet1 As String, ByRef strPostalCode As String, ByRef strCity As String, ByRef strCountry As String)
        '' whenever the text box for Country wil contain a 2-letter code, this should be replaced by the correct word iso 2-lettercode 
        Select Case strLanguage
            Case "NL"
                strName = "Naam"
                strStreet1 = "Straat"
                strPostalCode = "Postcode"
                strCity = "Gemeente"
                strCountry = "Land"
            Case "FR"
                strName = "Nom"
                strStreet1 = "Rue"
                strPostalCode = "Code Postal"
                strCity = "Communne"
                strCountry = "Pays"
            Case "EN"
                strName = "Name"
                strStreet1 = "Street"
                strPostalCode = "Postal Code"
                strCity = "Ciy"
                strCountry = "Country"
        End Select
    End Sub
    ''' <summary>
    ''' Reads lines of the form "clientcode|vatnumber". Every line needs a "|" or split(1) throws.
    ''' Dots are removed before checking, e.g. "C001|BE 0123.456.789" checks "BE 0123456789".
    ''' </summary>
    Private Function CheckAutoNbrs(ByVal strInputTXT As String, ByVal strOutputTXT As String) As Boolean
        Dim blnGoodIsProcessed As Boolean = False
        Dim strAutoCode As String
        Dim strCheckVatNbr As String
        Dim alVatNumberInfo As New ArrayList
        Dim alOutput As ArrayList
        Dim srAutoCodes As StreamReader
        ' The whole file is read first so the progress bar maximum is known before checking
        ' starts.
        srAutoCodes = New StreamReader(strInputTXT)
        Do While Not srAutoCodes.EndOfStream
            strAutoCode = srAutoCodes.ReadLine
            alVatNumberInfo.Add(strAutoCode)
        Loop

        alOutput = New ArrayList
        Dim swOutput As StreamWriter
        Dim split() As String
        Dim ofrmProgress As New frmProgress

        ofrmProgress.Show()
        ofrmProgress.ProgressBar1.Maximum = alVatNumberInfo.Count
        ofrmProgress.BlnCanceledClicked = False

        For Each AutoCode As String In alVatNumberInfo
            Dim _uVatNumberInfo As New stVatNumberInfo
            split = AutoCode.Split("|"c)
            strCheckVatNbr = split(1).Replace(".", "")
            ' The count shown is taken before the step, so three lines show "(0/3)", "(1/3)" and
            ' "(2/3)".
            ofrmProgress.lblProgress.Text = strCheckVatNbr & " (" & ofrmProgress.ProgressBar1.Value.ToString & "/" & ofrmProgress.ProgressBar1.Maximum.ToString & ")"
            ofrmProgress.ProgressBar1.PerformStep()
            ' DoEvents lets a Cancel click run and set BlnCanceledClicked before the check on the
            ' next line.
            System.Windows.Forms.Application.DoEvents()
            If ofrmProgress.BlnCanceledClicked = False Then
                _uVatNumberInfo = CheckVatNbr(strCheckVatNbr)
                _uVatNumberInfo.ClientCode = split(0)
                alOutput.Add(_uVatNumberInfo)
                ' ArrayList holds a boxed copy of the structure, so clearing the local does not
                ' affect the stored result.
                _uVatNumberInfo = Nothing
            Else
                ' On cancel nothing is written and the results gathered so far are discarded.
                ofrmProgress.Close()
                srAutoCodes.Close()
                alVatNumberInfo = Nothing
                alOutput = Nothing
                srAutoCodes = Nothing
                swOutput = Nothing
                Return blnGoodIsProcessed
            End If
        Next

        ofrmProgress.Close()
        ' False overwrites any existing result file.
        swOutput = New StreamWriter(strOutputTXT, False)

        ' Each line holds client code, normalized VAT number, 1 or 0, name, street, street2,
        ' postal code, city and country, separated by tabs and ended with CRLF. Tabs are removed
        ' from text fields so the columns stay aligned, and Nothing fields are written empty.
        For Each VatNbrInfo As stVatNumberInfo In alOutput
            With VatNbrInfo
                swOutput.Write(.ClientCode)
                swOutput.Write(vbTab)
                swOutput.Write(.VatNr)
                swOutput.Write(vbTab)
                swOutput.Write(IIf(.IsValid = True, "1", "0"))
                swOutput.Write(vbTab)
                If .Name IsNot Nothing Then
                    swOutput.Write(.Name.Replace(vbTab, ""))
                End If
                swOutput.Write(vbTab)
                If .Street1 IsNot Nothing Then
                    swOutput.Write(.Street1.Replace(vbTab, ""))
                End If
                swOutput.Write(vbTab)
                If .Street2 IsNot Nothing Then
                    swOutput.Write(.Street2.Replace(vbTab, ""))
                End If
                swOutput.Write(vbTab)
                If .PostalCode IsNot Nothing Then
                    swOutput.Write(.PostalCode.Replace(vbTab, ""))
                End If
                swOutput.Write(vbTab)
                If .City IsNot Nothing Then
                    swOutput.Write(.City.Replace(vbTab, ""))
                End If
                swOutput.Write(vbTab)
                If .Country IsNot Nothing Then
                    swOutput.Write(.Country.Replace(vbTab, ""))
                End If
                swOutput.Write(vbCr)
                swOutput.Write(vbLf)
            End With
        Next
        blnGoodIsProcessed = True
        srAutoCodes.Close()
        swOutput.Close()
        alVatNumberInfo = Nothing
        alOutput = Nothing
        srAutoCodes = Nothing
        swOutput = Nothing
        Return blnGoodIsProcessed
    End Function

    Function CheckVatNbr(ByVal strVatNumber As String) As stVatNumberInfo
        ' Uppercases the input and drops every character that is not A-Z or 0-9, e.g. "be
        ' 0123.456.789" becomes "BE0123456789". A shorter number gives what it has, and the
        ' service answers it with a fault.
        Dim localVatNumber As String = System.Text.RegularExpressions.Regex.Replace(strVatNumber.ToUpper, "[^A-Z0-9]", "")
        Dim vatNumberService As New Exact.Web.Search.EU.checkVatService
        ' The first two characters are the country code and the rest is the number, e.g. "BE" and
        ' "0123456789".
        Dim vatNumberCountry As String = Microsoft.VisualBasic.Left(localVatNumber, 2)
        Dim vatNumberValue As String = Mid(localVatNumber, 3)

        Dim isValid As Boolean = False
        Dim name As String = String.Empty
        Dim street1 As String = String.Empty
        Dim street As String = String.Empty
        Dim street2 As String = String.Empty
        Dim postalCode As String = String.Empty
        Dim city As String = String.Empty

        Dim uVatNumberInfo As New stVatNumberInfo
        uVatNumberInfo.VatNr = localVatNumber
        ''******************************************************************************
        '' In the finally part you format the data you found and load  
        ''******************************************************************************
        Try
            ' The Finally block reads isValid, name and street1 as left by this call. If the call
            ' throws before filling them, isValid stays False and the number is reported as not
            ' valid.
            vatNumberService.checkVat(vatNumberCountry, vatNumberValue, isValid, name, street1)
        Catch soapEx As System.Web.Services.Protocols.SoapException
            ' Service errors are only shown here. The record then continues as not valid with
            ' ErrorMessage "Invalid VAT number", and in batch mode each failing line shows its own
            ' box.
            MessageBox.Show(soapEx.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' This block runs in Finally, so a record is returned even when the service call
            ' fails. Exceptions thrown by the parsing below are not caught by the Catch clauses
            ' above and leave CheckVatNbr to the caller.
            If (isValid) Then
                Select Case vatNumberCountry
                    Case Is = "AT"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        'First line is street
                        street = (arrAddress(0))
                        'Second line is PostalCode and City stucture is "xxxx Postcity"                      
                        postalCode = arrAddress(1).Substring(0, arrAddress(1).IndexOf(" ")).Substring(2)
                        city = arrAddress(1).Substring(arrAddress(1).IndexOf(" ") + 1)
                    Case "BE"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        'First line is street
                        street = arrAddress(0)
                        'Second line is PostalCode and City stucture is "xxxx Postcity"
                        If arrAddress(1).Length > 1 Then
                            ' A second line without a space goes entirely into city with an empty
                            ' postal code.
                            If arrAddress(1).IndexOf(" ") > 0 Then
                                postalCode = arrAddress(1).Substring(0, arrAddress(1).IndexOf(" "))
                                city = arrAddress(1).Substring(arrAddress(1).IndexOf(" ") + 1)
                            Else
                                postalCode = String.Empty
                                city = arrAddress(1)
                            End If
                        End If
                    Case "BG"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        street = (street1)
                    Case "CY"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)

                        'First line is street
                        street = (arrAddress(0))
                        postalCode = arrAddress(1).Substring(0, arrAddress(1).IndexOf(" "))
                        city = arrAddress(1).Substring(arrAddress(1).IndexOf(" ") + 1)
                    Case "CZ"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)

                        'First line is street
                        street = arrAddress(0)
                        'Second line is PostalCode and City stucture is "xxx xx Postcity"
                        If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$") Then
                            ' For a last line like "123 45 Praha" this gives "123 45" and "
                            ' Praha". Group 2 keeps the leading space. When there is no match,
                            ' postal code and city stay empty.
                            postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$", "${1}")
                            city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$", "${2}")
                        End If
                    ' An empty Case does not fall through to the next one in VB. For DE, ES, FR,
                    ' IT, LU and NL only Country is filled, and Name stays Nothing.
                    Case "DE"
                    Case "DK"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)

                        'First line is street
                        street = (arrAddress(0))
                        'Second line is PostalCode and City stucture is "xxxx Postcity"

                        If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d]*)$") Then
                            postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d]*)$", "${1}")
                            city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d]*)$", "${2}")
                        End If
                    Case "EE" ' Estland
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        'in the debug mode, each part of the string was checked to filter what should be placed in postalCode and city

                        If System.Text.RegularExpressions.Regex.IsMatch(street1, "([\d]{5})([\s\w\d\W]*)$") Then
                            ' The pattern is not anchored at the start, so the first run of five
                            ' digits counts. Replace keeps the text before it, and Right takes
                            ' those five digits. For "Tartu mnt 2 10115 Tallinn", street is "Tartu
                            ' mnt 2 " and city is " Tallinn".
                            postalCode = Microsoft.VisualBasic.Right(System.Text.RegularExpressions.Regex.Replace(street1, "([\d]{5})([\s\w\d\W]*)$", "${1}"), 5)
                            Dim arrAddress As String() = Split(street1, postalCode)
                            street = (arrAddress(0))
                            city = arrAddress(1)
                        End If

                    Case "EL", "GR"

                        'Special country with variant - countrycod  is "EL"
                        'Return country code GR
                        vatNumberCountry = "GR"
                    Case "ES"
                    Case "FI"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)

                        'First line is street
                        street = arrAddress(0)
                        'Second line is PostalCode and City stucture is "FI-xxxxx Postcity, FINLAND"
                        postalCode = arrAddress(1).Substring(0, arrAddress(1).IndexOf(" ")).Substring(3)
                        city = arrAddress(1).Substring(arrAddress(1).IndexOf(" ") + 1).Replace(", FINLAND", "")
                    Case "FR" ' France
                        ' info is not hold by vies
                    Case "GB" ' Groot Brittannie = UnitedKingdom
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        'Six lines, the missing last ones empty
                        ReDim Preserve arrAddress(Math.Max(5, UBound(arrAddress)))

                        'First lines are street
                        street = String.Format("{0} {1} {2}", arrAddress(0), arrAddress(1), arrAddress(2))
                        city = arrAddress(3)
                        postalCode = arrAddress(5)
                    Case "HU"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        ' For "1011 Budapest Fo utca 1" this gives postal code "1011", city
                        ' "Budapest" and street " Fo utca 1" with a leading space.
                        postalCode = street1.Substring(0, 4)
                        city = street1.Substring(5)
                        city = city.Substring(0, city.IndexOf(" "))
                        street = street1.Substring(5)
                        street = street.Substring(street.IndexOf(" "))
                    Case "IE" ' Ireland
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        street = street1
                    Case "IT" ' Italy
                    Case "LT" 'Lithuania
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        street = street1
                    Case "LU" 'Luxemburg
                    Case "LV" ' Latvia
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, ",")
                        street = (arrAddress(0))
                        city = arrAddress(1)
                        ' For a third part like " LV-1050", skipping four characters leaves
                        ' "1050". Needs at least three comma-separated parts.
                        postalCode = arrAddress(2).Substring(4)
                    Case "MT" ' Malta
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        'First lines are street
                        street = String.Format("{0} {1} {2}", arrAddress(0), arrAddress(1), arrAddress(2))
                        'Fourth line is PostalCode
                        postalCode = arrAddress(3)
                        'Fifth line is city
                        city = arrAddress(4)
                    Case "NL"
                    Case "PL"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                    Case "PT"
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)

                        'First line is street
                        street = (arrAddress(0))
                        'Last line is PostalCode and City stucture is "xxxx-xxx Postcity"
                        street2 = arrAddress(1)
                        If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress)), "^([\d]{4}-[\d]{3})([\s\w\d\W]*)$") Then
                            postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4}-[\d]{3})([\s\w\d\W]*)$", "${1}")
                            city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4}-[\d]{3})([\s\w\d\W]*)$", "${2}")
                        End If
                    Case "RO"
                        'Validation name = structure is not the same
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        street = street1
                    Case "SE"
                        'Validation name = structure is not the same
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        ' The street is taken only when there is more than one line. The postal
                        ' code and city come from the last line, as in CZ.
                        If UBound(arrAddress) > 0 Then
                            'First line is street
                            street = (arrAddress(0))
                        End If
                        If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$") Then
                            postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$", "${1}")
                            city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{3}\s[\d]{2})([\s\w\d]*)$", "${2}")
                        End If
                    Case "SI" ' Slovenia
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, ", ")
                        If UBound(arrAddress) > 0 Then
                            'First line is street
                            street = (arrAddress(0))
                        End If
                        ' For a last part like "1000 Ljubljana" this gives "1000" and "
                        ' Ljubljana".
                        If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d\W]*)$") Then
                            postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d\W]*)$", "${1}")
                            city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress)), "^([\d]{4})([\s\w\d\W]*)$", "${2}")
                        End If
                    Case "SK" 'Slovakia
                        'Name has to be filled by separate Address Tracking
                        uVatNumberInfo.Name = name
                        Dim arrAddress As String() = Split(street1, vbLf)
                        ' The street is the third line from the end, and the postal code and city
                        ' come from the second line from the end, each read only when that many
                        ' lines exist.
                        If UBound(arrAddress) > 1 Then
                            'First line is street
                            street = (arrAddress(UBound(arrAddress) - 2))
                        End If
                        If UBound(arrAddress) > 0 Then
                            If System.Text.RegularExpressions.Regex.IsMatch(arrAddress(UBound(arrAddress) - 1), "^([\d]{5})([\s\w\d\W]*)$") Then
                                postalCode = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress) - 1), "^([\d]{5})([\s\w\d\W]*)$", "${1}")
                                city = System.Text.RegularExpressions.Regex.Replace(arrAddress(UBound(arrAddress) - 1), "^([\d]{5})([\s\w\d\W]*)$", "${2}")
                            End If
                        End If
                End Select

                ' Street1 gets the parsed street, not the raw address text from the service.
                ' Country is "GR" for EL numbers.
                uVatNumberInfo.Street1 = street
                uVatNumberInfo.Street2 = street2
                uVatNumberInfo.PostalCode = postalCode
                uVatNumberInfo.City = city
                uVatNumberInfo.Country = vatNumberCountry
            Else
                uVatNumberInfo.ErrorMessage = "Invalid VAT number"
            End If

            uVatNumberInfo.IsValid = isValid

        End Try ''End of try
        Return uVatNumberInfo
    End Function
End Class
