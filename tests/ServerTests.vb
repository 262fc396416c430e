' Job tests of the program's calls to the stand-in servers: the web database, the registration
' checks that the licence tables refuse, and a file fetched over https.
Public Class ServerTests

    ' Clicks the form's Verify button; returns the one message box it shows.
    Private Shared Function Verify(ByVal Form As Windows.Forms.Form) As String
        ' Single fails the test unless the click shows exactly one message box.
        Return AnswerMessageBoxes(Sub() Click(Form, "btnVerify_Click")).Single()
    End Function

    <Fact>
    Public Sub CheckForInternetConnectionAndOpenWebConnectionReachTheWebDatabase()
        ' NewWebDatabase sets META_DATA_WEBDB to a fresh database file and serves the
        ' SQLServer.csv that names it.
        NewWebDatabase()
        ' Clearing ServerDate means the range check below can only pass if OpenWebConnection sets
        ' it.
        ServerDate = Nothing
        Assert.True(CheckForInternetConnection())
        ' The connectivity check alone must leave WEBCon unset.
        Assert.Null(WEBCon)
        Assert.True(OpenWebConnection())
        Assert.Equal(ADODB.ObjectStateEnum.adStateOpen, WEBCon.State)
        WEBCon.Close()
        ' The server's date must fall within five minutes of the local clock.
        Assert.InRange(ServerDate, Now.AddMinutes(-5), Now.AddMinutes(5))
    End Sub

    <Fact>
    Public Sub OpenWebConnectionOffersRetryWhenTheDatabaseCannotBeOpened()
        NewWebDatabase()
        ' Clearing the variable after NewWebDatabase leaves the program no database to open.
        Environment.SetEnvironmentVariable("META_DATA_WEBDB", Nothing)
        Dim Result As Boolean = True
        ' Result starts True, so False proves OpenWebConnection returned it; answering the retry
        ' box with Cancel must make it give up.
        Dim Shown As List(Of String) = AnswerMessageBoxes(Sub() Result = OpenWebConnection(), Windows.Forms.DialogResult.Cancel)
        Assert.False(Result)
        Assert.Contains("Unable to Connect to Web Server", Shown.Single())
    End Sub

    <Fact>
    Public Sub UserIDVerifyIsRefusedByTheLicenceTables()
        NewWebDatabase()
        SubscriptionRenewal = False
        Using Form As New frmUserID
            Form.txtUSERID.Text = "ABC123-MD01"
            ' The fresh database holds only GENERALINFO and the two message tables, so the user ID
            ' has nothing to match.
            Assert.Contains("InCorrect USER ID", Verify(Form))
        End Using
    End Sub

    <Fact>
    Public Sub ReRegistrationVerifyIsRefusedByTheLicenceTables()
        NewWebDatabase()
        Using Form As New frmRe_Registration
            Form.txtUSERID.Text = "ABC123-MD01"
            Form.txtEmail.Text = "user@example.com"
            Assert.Contains("COULD NOT be Verified", Verify(Form))
        End Using
    End Sub

    <Theory>
    <InlineData("", "user@example.com", "Your USER ID should not be blank")>
    <InlineData("ABC123-MD01", "", "Your Email ID  should not be blank")>
    <InlineData("ABC123-MD01", "user@example", "Email ID is Invalid")>
    Public Sub ReRegistrationRefusesBlankAndInvalidFields(ByVal UserID As String, ByVal Email As String, ByVal Message As String)
        ' No web database is prepared here, so each expected message has to come from the form's
        ' field checks.
        Using Form As New frmRe_Registration
            Form.txtUSERID.Text = UserID
            Form.txtEmail.Text = Email
            ' The expected text must open the message exactly, including the double space in the
            ' email message.
            Assert.StartsWith(Message, Verify(Form))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadFileFromWebFetchesAFileOverHttps()
        ' A GUID in the name keeps this run's file apart from any left by earlier runs.
        Dim Name As String = "h6-" & Guid.NewGuid.ToString("N") & ".txt"
        Serve("downloads.example", "download/" & Name, "served over https")
        Dim Target As String = Path.Combine(NewFolder(), Name)
        Assert.True(DownloadFileFromWeb("https://downloads.example/download/" & Name, Target))
        Assert.Equal("served over https", File.ReadAllText(Target))
        ' A missing file must make the call return False and leave no target file behind.
        Assert.False(DownloadFileFromWeb("https://downloads.example/download/missing-" & Name, Target & ".2", True))
        Assert.False(File.Exists(Target & ".2"))
    End Sub

End Class
