<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class RegisterTests

    ''' <summary>
    ''' Both are the project's shared default instances, so every test here sees the same main
    ''' window, Register dialog and saved settings; tests running at once would disturb each other,
    ''' which is why the assembly turns parallelization off.
    ''' </summary>
    Private Shared ReadOnly Forms As MyBD.My.MyProject.MyForms = MyBD.My.MyProject.Forms
    Private Shared ReadOnly Settings As MyBD.My.MySettings = MyBD.My.Settings

    ' Clicks lblRegister on the main window as a person would, runs check on the Register dialog
    ' once it is shown, then closes the modal dialog.
    Private Shared Sub OpenRegister(check As Action(Of Register))
        ' ShowDialog does not return until the dialog closes, so check has to run from the Shown
        ' handler and close the dialog itself; the Finally closes it even when an assertion
        ' throws, otherwise the click would never return.
        Dim dialog As Register = Forms.Register
        Dim shown As Boolean = False
        AddHandler dialog.Shown, Sub()
                                     shown = True
                                     Try
                                         check(dialog)
                                     Finally
                                         dialog.Close()
                                     End Try
                                 End Sub
        Try
            ' OnClick is protected, so reflection calls it to raise Click on lblRegister, which
            ' runs lblRegister_Click and its ShowDialog.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Forms.MainMyBD.lblRegister, {EventArgs.Empty})
        Finally
            ' Clearing the default instance makes the next Forms.Register build a new dialog, so
            ' no handler or typed text carries over into the next test.
            Forms.Register = Nothing
        End Try
        ' Without this, a dialog that never appeared would let a test pass with check never run.
        Assert.True(shown)
    End Sub

    Private Shared Sub SaveCustomer(fullname As String, email As String, licence As String)
        ' The Register dialog fills its fields from these settings, as
        ' RegisterShowsSavedCustomerAndComputerId checks.
        Settings.LicenseCustomerFullname = fullname
        Settings.LicenseCustomerEmail = email
        Settings.LicenseCustomerLicense = licence
    End Sub

    <Fact>
    Public Sub ClickingRegisterOpensTheModalDialog()
        OpenRegister(Sub(dialog) Assert.True(dialog.Modal))
    End Sub

    <Fact>
    Public Sub RegisterShowsSavedCustomerAndComputerId()
        SaveCustomer("Ann Lee", "ann@example.com", "saved licence")
        OpenRegister(Sub(dialog)
                         Assert.Equal("Ann Lee", dialog.txtFullname.Text)
                         Assert.Equal("ann@example.com", dialog.txtEmail.Text)
                         Assert.Equal("saved licence", dialog.TxtLicense.Text)
                         Assert.Equal(New License().GetUniqueId(), dialog.lblComputerId.Text)
                     End Sub)
    End Sub

    <Fact>
    Public Sub GetLicenseOpensTheLicencePageInTheBrowser()
        Dim log As String = Path.GetTempFileName()
        ' The test expects the URL that the click opens to be written to the file this variable
        ' names.
        Environment.SetEnvironmentVariable("IEXPLORE_LOG", log)
        SaveCustomer("", "", "")
        OpenRegister(Sub(dialog)
                         dialog.txtFullname.Text = "Ann Lee"
                         dialog.txtEmail.Text = "ann@example.com"
                         dialog.bnGetLicense.PerformClick()
                     End Sub)
        ' The log may still be empty when OpenRegister returns, so it is polled every 50 ms for up
        ' to 10 seconds before comparing.
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While File.ReadAllText(log) = "" AndAlso Date.Now < deadline
            Threading.Thread.Sleep(50)
        End While
        ' The space in the name becomes '+' while the email's '@' is left as is, and the log ends
        ' in one line feed.
        Assert.Equal("http://www.elravex.example/l/?e=ann@example.com&v=" & Settings.Version & "&vp=" & Settings.VersionPremium &
                     "&n=Ann+Lee&cid=" & New License().GetUniqueId() & "&p=MYBD" & vbLf, File.ReadAllText(log))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("not a licence")>
    Public Sub RegisterRefusesEmptyOrWrongLicence(licence As String)
        ' A blank saved licence plus different typed details lets the asserts after the click show
        ' that a refused licence saves none of them.
        SaveCustomer("Ann Lee", "ann@example.com", "")
        OpenRegister(Sub(dialog)
                         dialog.txtFullname.Text = "Bob Roe"
                         dialog.txtEmail.Text = "bob@example.com"
                         dialog.TxtLicense.Text = licence
                         Dim closed As Boolean = False
                         AddHandler dialog.FormClosing, Sub() closed = True
                         dialog.btnRegister.PerformClick()
                         ' A refused licence keeps the dialog open, so it is check's Finally in
                         ' OpenRegister that closes it.
                         Assert.False(closed)
                     End Sub)
        Assert.Equal("Ann Lee", Settings.LicenseCustomerFullname)
        Assert.Equal("ann@example.com", Settings.LicenseCustomerEmail)
        Assert.Equal("", Settings.LicenseCustomerLicense)
        ' Nothing was registered, so the main window's register label stays enabled.
        Assert.True(Forms.MainMyBD.lblRegister.Enabled)
    End Sub

End Class
