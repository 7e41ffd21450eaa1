''' <summary>
''' Registration dialog: Register verifies and closes, Later explains evaluation limits and closes,
''' so each showing allows one attempt.
''' </summary>
Public Class DialogRegister

    Private mEvalDaysLeft As Integer
    Private bLimitedMessage As Boolean = False

    ''' <summary>
    ''' Call before showing; bOn selects the expired wording, and daysLeft appears only when bOn is
    ''' False.
    ''' </summary>
    Public Sub SetLimitedMessage(ByVal bOn As Boolean, ByVal daysLeft As Integer)
        bLimitedMessage = bOn
        mEvalDaysLeft = daysLeft
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click

        'Call Verify, which displays error message or successful registration
        Verify()
        ' Closes whether or not verification succeeded, so a failed entry needs the dialog shown
        ' again.
        Close()
    End Sub

    Private Sub btnLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLater.Click

        Dim dialog As New DialogLongMessage
        Dim msg As String

        msg = "This poduct is not registered. Functionality is limited as follows:" & vbCrLf & vbCrLf & _
            "Not Registered:  " & EXPIRE_DAYS & " day evaluation, Player limit = " & "1" & vbCrLf & vbCrLf & _
                "Registered:  Unlimited use, Player limit = " & "25"

        If bLimitedMessage Then         'If original reminder dialog from timer.tick event (e.g. Evaluation has expired)
            msg = msg & vbCrLf & vbCrLf & "30 day evaluation period has expired! Functionality further limited. Please register."
        Else
            ' daysLeft is printed as given; zero or a negative count gets the plural wording.
            If mEvalDaysLeft = 1 Then       'Change grammar to singular from plural
                msg = msg & vbCrLf & vbCrLf & "You have " & mEvalDaysLeft & " day left of the " & EXPIRE_DAYS & " day evaluation period"
            Else
                msg = msg & vbCrLf & vbCrLf & "You have " & mEvalDaysLeft & " days left of the " & EXPIRE_DAYS & " day evaluation period"
            End If
        End If

        dialog.SetTitleAndMessage("Not Registered", msg)
        dialog.ShowDialog()
        Close()

    End Sub

    Private Sub Verify()

        Dim bSuccess As Boolean
        Dim bSuccessSpecial As Boolean

        bSuccess = False            'Innitialize to false
        bSuccessSpecial = False     'This allows the secret key '@thesecretkey"

        'Check that both fields are filled in
        If (tbCustomerID.Text.Length <> 0) AndAlso (tbProductKey.Text.Length <> 0) Then

            Dim custID As String = tbCustomerID.Text       'This is the customer's email address (entered by the customer)
            ' Only the email is trimmed; the product key is compared exactly, so case and stray
            ' spaces cause a mismatch.
            custID = Trim(custID)       'Trim space at beginning or end of string

            'Generate the product key from the customer ID (email address) and compare to product key entered by the customer
            Dim productKey As String = tbProductKey.Text
            If productKey = "@thesecretkey" AndAlso custID.Contains("example-vendor.example") Then         'check for the secret key
                bSuccessSpecial = True
                bSuccess = True
            Else
                'Compare the secret key code derived from the email address to the secret key entered by the product registrant.
                'If the two match, allow the product to be activated

                'Get a reference to the software object
                Dim swLock As New SoftwareLock()

                'Set the properties in the license
                swLock.CustomerEmail = custID
                ' The serial depends on the assembly GUID, so changing the Guid attribute makes
                ' previously issued keys fail.
                swLock.ProductId = GetTheGuid()
                ' Must be the algorithm used when the keys were issued, or no entered key will
                ' match.
                swLock.HashAlgorithm = SoftwareLock.HashAlgorithms.SHA1

                'Obtain the serial number
                Dim serialNumber As String = swLock.SerialKey

                'Check to see if codes match
                If serialNumber = productKey Then
                    bSuccess = True
                End If
            End If      'Secret Product Key check
        End If

        ' Empty fields also end here with the same message.
        If bSuccess = False Then
            CodeProject.Dialog.MsgBox.Show(Me, "Invalid Customer ID or Product Key", "", MessageBoxButtons.OK)
        Else
            'Option code is used as a variable in the software lock
            If bSuccessSpecial = True Then      'Choose actual valid option code to represent registered software
                My.Settings.OptionCode = "65CE1"  'Special code based on secret key
            Else
                My.Settings.OptionCode = "43AS2"  'Registered code based on software lock
            End If
            ' Without Save the option code would be lost when the application exits.
            My.Settings.Save()       'Save option code
            CodeProject.Dialog.MsgBox.Show(Me, "Product is now registered", "", MessageBoxButtons.OK)
        End If

    End Sub

    Private Function GetTheGuid()
        'This function options the guid to derive the serial number
        Dim asm As System.Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim attributes As Object() = asm.GetCustomAttributes(GetType(System.Runtime.InteropServices.GuidAttribute), False)

        ' With no Guid attribute a fixed text is returned instead of failing, so verification
        ' still runs.
        If attributes.Length = 0 Then
            Return "no guid attribute"
        Else
            Return DirectCast(attributes(0), System.Runtime.InteropServices.GuidAttribute).Value
        End If

    End Function

End Class
