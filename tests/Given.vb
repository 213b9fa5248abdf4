' What each test records before it runs the window: its rows in PostgreSQL, behind the SQL Server stand-in,
' and the host's registry values.
Public Module Given
    Public Const BrowserDir As String = "/tmp/selretro-tests"
    Public Const Node As String = "SOFTWARE\Clients\StartMenuInternet"

    ' Runs one statement on the database behind the stand-in, the values as its parameters $1, $2, ...;
    ' returns the first value of the first row.
    Public Function Sql(ByVal text As String, ByVal ParamArray values As Object()) As Object
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Username=selretro;Password=selretro;Database=selretro_tests")
            connection.Open()
            Dim command As New NpgsqlCommand(text, connection)
            For Each value As Object In values
                command.Parameters.AddWithValue(value)
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ' The lists and a URL for each ERP connection; the current version, when one is given.
    Public Sub Database(ByVal version As String)
        Sql("TRUNCATE SecModule, SecConnection, SecURL, SecTokenSetup, SecUser, SecUserLogin, SecUserLoginStatus RESTART IDENTITY CASCADE")
        Sql("INSERT INTO SecModule VALUES (1, 'SALES'), (2, 'ERP'), (3, 'HR')")
        Sql("INSERT INTO SecConnection VALUES (1, 'Head Office'), (2, 'Plant')")
        Sql("INSERT INTO SecURL VALUES (2, 1, 'http://localhost/erp/1?UserID='), (2, 2, 'http://localhost/erp/2?UserID=')")
        If version IsNot Nothing Then Sql("INSERT INTO SecTokenSetup VALUES ($1)", version)
    End Sub

    Public Sub User(ByVal name As String, ByVal password As String, ByVal flag As String, ByVal mac As String)
        Sql("INSERT INTO SecUser (UserName, Password, Usersecflage, Macaddress) VALUES ($1, $2, $3, $4)", name, password, flag, mac)
    End Sub

    ' Types the user name and password and presses LOGIN.
    Public Function Login(ByVal user As String, ByVal password As String) As Action(Of Form1)
        Return Sub(form)
                   form.Controls("textBox1").Text = user
                   form.Controls("textBox2").Text = password
                   CType(form.Controls("cmdlogin"), Button).PerformClick()
               End Sub
    End Function

    Public Function BrowserPath(ByVal name As String) As String
        Return Path.Combine(BrowserDir, name.ToLower().Replace(" ", ""), If(name.Contains("Chrome"), "chrome.exe", "browser.exe"))
    End Function

    ' Registers the browsers under the node, and "Microsoft Edge" too, the first as the default browser.
    Public Sub Browsers(ByVal node As String, ByVal ParamArray names As String())
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Clients\StartMenuInternet", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\WOW6432Node\Clients\StartMenuInternet", False)
        For Each name As String In names.Concat({"Microsoft Edge"})
            Directory.CreateDirectory(Path.GetDirectoryName(BrowserPath(name)))
            File.Copy("../../../../stubs/browser.exe", BrowserPath(name), True)
            File.Delete(Opened(name))
            Host.RegisterBrowser(node, name, BrowserPath(name))
        Next
        Host.SetDefaultBrowser(names(0), BrowserPath(names(0)))
    End Sub

    ' Where the stand-in browser records the URLs it was asked to open.
    Public Function Opened(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(BrowserPath(name)), "opened.txt")
    End Function

    ' The URL that the browser was asked to open, once it has recorded it; "" when it opened none.
    Public Function OpenedUrl(ByVal name As String) As String
        For wait As Integer = 1 To 30
            If File.Exists(Opened(name)) Then Return File.ReadAllText(Opened(name)).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function
End Module
