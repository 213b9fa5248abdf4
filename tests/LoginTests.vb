''' <summary>
''' Presses LOGIN through Given.Login and checks, for each mix of stored version, password, user
''' flag and MAC, the message boxes shown, whether the window closed itself, the rows the login
''' wrote and the URL the default browser received. Each test starts from the rows written by
''' Database and User, so Recorded can compare the whole login state as a single string.
''' </summary>
Public Class LoginTests
    Private Const Url As String = "http://localhost/erp/1?UserID="
    ''' <summary>
    ''' Kept in the form the first login writes (twelve upper-case hex digits and a semicolon), so
    ''' that only the value differs from this machine's.
    ''' </summary>
    Private Const OtherMac As String = "FFFFFFFFFFF0;"

    ' Logins, statuses (id, status, registered MAC) and the users' MACs, as recorded.
    Private Function Recorded() As String
        ' Joins three parts with "|": the SecUserLogin count, each status as "UserID Status MAC"
        ' joined by commas, and the users' MACs ordered by UserID. string_agg gives NULL for no
        ' rows, which %s turns into nothing. One login by user 1 with flag 00 and MAC m therefore
        ' reads "1|1 00 m|m".
        Return Sql("SELECT format('%s|%s|%s', (SELECT count(*) FROM SecUserLogin), (SELECT string_agg(UserID || ' ' || Status || ' ' || UserMacaddress, ',') FROM SecUserLoginStatus), (SELECT string_agg(Macaddress, ',' ORDER BY UserID) FROM SecUser))")
    End Function

    <Fact>
    Public Sub WithNoCurrentVersionTheSoftwareHasExpired()
        Database(Nothing)
        User("ann", "pw", "00", "")
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run(Login("ann", "pw"))
        Assert.Equal({"Software Has been Expired. Please Contact IT Department for new Version"}, window.Messages)
        Assert.True(window.ClosedItself)
        ' Without a SecTokenSetup row nothing is written, and ann's empty MAC stays empty, hence
        ' "0||".
        Assert.Equal("0||", Recorded())
    End Sub

    <Fact>
    Public Sub WrongPasswordOrFlagNotTwoCharactersLong()
        Database("5.1")
        User("ann", "pw", "00", OtherMac)
        User("bob", "pw", "0", OtherMac)
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run(Login("ann", "wrong"))
        Assert.Equal({"Inavlid User/Password"}, window.Messages)
        ' A wrong password leaves the window open for another try, while a one-character flag
        ' below closes it.
        Assert.False(window.ClosedItself)
        window = Window.Run(Login("bob", "pw"))
        Assert.Equal({"User is not configured for online access-S"}, window.Messages)
        Assert.True(window.ClosedItself)
        ' Neither refusal writes a login or status row, and both stored MACs stay as given.
        Assert.Equal("0||" & OtherMac & "," & OtherMac, Recorded())
    End Sub

    <Fact>
    Public Sub FirstLoginRecordsThisMachinesMacThenTheNextOpensTheBrowser()
        Database("5.1")
        User("ann", "pw", "00", "")
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run(Login("ann", "pw"))
        Assert.Equal({"Wellcome to the Security Login. Please Re-Login.!"}, window.Messages)
        Assert.True(window.ClosedItself)
        Dim mac As String = Sql("SELECT Macaddress FROM SecUser")
        Assert.Matches("^[0-9A-F]{12};$", mac)
        ' OpenedUrl waits up to 30 times 100 ms for the record before giving "", so this costs
        ' about three seconds.
        Assert.Equal("", OpenedUrl("Firefox"))

        window = Window.Run(Login("ann", "pw"))
        Assert.Equal({"Security Token Generate Successfully."}, window.Messages)
        Assert.True(window.ClosedItself)
        ' RESTART IDENTITY in Database makes this first login's user ID 1, and the status row
        ' carries the MAC the first login stored.
        Assert.Equal("1|1 00 " & mac & "|" & mac, Recorded())
        ' This is SecURL's entry for application 2 and connection 1, with the user ID 1 appended.
        Assert.StartsWith(Url & "1&Macaddress=" & mac, OpenedUrl("Firefox"))
        Assert.Contains("&Computername=" & Environment.MachineName & "&Windowloginname=", OpenedUrl("Firefox"))
    End Sub

    <Fact>
    Public Sub AnotherMachinesMacIsRefused()
        Database("5.1")
        User("ann", "pw", "00", OtherMac)
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run(Login("ann", "pw"))
        Assert.Equal({"For this Computer Security Token Cannot be Generate. Because it is genrated by another system."}, window.Messages)
        Assert.True(window.ClosedItself)
        ' Even a refusal writes a login and a status row, and the stored MAC is left unchanged.
        Assert.Equal("1|1 UnAuthorize Access " & OtherMac & "|" & OtherMac, Recorded())
        Assert.Equal("", OpenedUrl("Firefox"))
    End Sub

    <Fact>
    Public Sub OtherFlagSkipsTheMacCheckAndClearsTheBrowsersCache()
        Database("5.1")
        ' The same foreign MAC that is refused under flag 00 succeeds under 01.
        User("ann", "pw", "01", OtherMac)
        Browsers(Node, "Google Chrome")
        Dim cache As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Google/Chrome/User Data/Default/Cache")
        ' A subdirectory and a file go into the cache so that the empty check below covers both
        ' kinds of entry.
        Directory.CreateDirectory(Path.Combine(cache, "index"))
        File.WriteAllText(Path.Combine(cache, "data_0"), "cached")
        Dim window As Window = Window.Run(Login("ann", "pw"))
        Assert.Equal({"Security Token Generate Successfully."}, window.Messages)
        Assert.True(window.ClosedItself)
        Assert.Equal("1|1 01 " & OtherMac & "|" & OtherMac, Recorded())
        Assert.StartsWith(Url & "1&Macaddress=", OpenedUrl("Google Chrome"))
        Assert.Empty(Directory.GetFileSystemEntries(cache))
    End Sub

    <Fact>
    Public Sub NoUrlForTheApplicationAndConnectionShowsTheErrorAndStays()
        Database("5.1")
        User("ann", "pw", "00", OtherMac)
        Sql("DELETE FROM SecURL WHERE ConnectionID = 1")
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run(Login("ann", "pw"))
        ' The expected "0||" shows that the missing URL stops the login before any login or status
        ' row is written.
        Assert.Equal({"There is no row at position 0."}, window.Messages)
        Assert.False(window.ClosedItself)
        Assert.Equal("0||" & OtherMac, Recorded())
    End Sub
End Class
