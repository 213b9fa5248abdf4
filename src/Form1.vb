Imports System
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports System.Security.Principal

''' <summary>
''' Runs a login form that checks a user against SQL Server stored procedures and, on success, opens
''' the chosen browser at a server-supplied URL carrying the user's ID and machine details. Load
''' picks a reachable server with NetWorkPing and fills the module, connection and browser lists. It
''' also gathers the computer name, IPv4 addresses, MAC addresses and Windows user name into fields,
''' and pre-fills saved credentials from the registry. Route, run from the login button, checks the
''' version, validates the user, registers or compares the MAC address, logs the attempt and
''' launches the browser. Connection strings and IP lists are held in the form EncryptDecrypt
''' produces and are passed through it again at each use.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Shared scratch buffer for SQL text; Route reuses it for each query and briefly for the
    ''' version the server returns.
    ''' </summary>
    Dim str As String = ""
    Dim computernameUser As String = ""
    Dim ipaddressUser As String = ""
    Dim macaddressUser As String = ""
    Dim winUserName As String = ""
    ''' <summary>
    ''' Set by GetMACAddress to the first adapter address with a trailing semicolon; Route sends it
    ''' when a user has no registered MAC yet, so GetMACAddress must have run first, which Load
    ''' ensures.
    ''' </summary>
    Dim macaddressUserFirst As String = ""

    ''' <summary>
    ''' Route compares this to what spGetSecTokenSetup returns; any difference closes the form as an
    ''' expired version.
    ''' </summary>
    Dim VersionToken As String = "5.1"
    ''' <summary>
    ''' All connection strings and IP lists here are stored transformed; each use passes them
    ''' through EncryptDecrypt with key 300 first.
    ''' </summary>
    Dim strConnectionString As String = "şŉŞŚŉŞđĝĕĞĂĝĚĔĂĝĔĂĘęĀĝĚęĘėťłŅŘŅōŀČůōŘōŀŃŋđŶũŸŭėżŉŞşŅşŘČſŉŏřŞŅŘŕČťłŊŃđŸŞřŉėŹşŉŞČťŨđūōŘŉŻōŕėżōşşśŃŞňđŶŉŘŬŇńŬłĝė"
    Dim strConnectionStringLive As String = "şŉŞŚŉŞđĝĜğĂĞĞęĂĞĞĞĂĝěĕĀĝĚęĘėťłŅŘŅōŀČůōŘōŀŃŋđŶũŸŭėżŉŞşŅşŘČſŉŏřŞŅŘŕČťłŊŃđŸŞřŉėŹşŉŞČťŨđūōŘŉŻōŕėżōşşśŃŞňđŶŉŘŬŇńŬłĝė"
    Dim strConnectionStringLocal As String = "şŉŞŚŉŞđĝĕĞĂĝĚĔĂĝĂĘęĀĝĚęĘėťłŅŘŅōŀČůōŘōŀŃŋđŶũŸŭėżŉŞşŅşŘČſŉŏřŞŅŘŕČťłŊŃđŸŞřŉėŹşŉŞČťŨđūōŘŉŻōŕėżōşşśŃŞňđŶŉŘŬŇńŬłĝė"

    Dim LiveIP As String = "ĝĜğĂĞĞęĂĞĞĞĂĝěĕ"
    Dim IP As String = "ĝĕĞĂĝĚĔĂĝĔĂĘę"
    Dim LocalIP As String = "ĝĕĞĂĝĚĔĂĝĂĘę"
    ''' <summary>
    ''' After EncryptDecrypt this becomes a comma-separated list that NetWorkPing walks in order, so
    ''' the first reachable entry decides the server.
    ''' </summary>
    Dim AllIP As String = "ĝĕĞĂĝĚĔĂĝĔĂĘęĀĝĕĞĂĝĚĔĂĝĂĘęĀĝĜğĂĞĞęĂĞĞĞĂĝěĕ"

    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        Application.Exit()
    End Sub

    Private Sub cmdlogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlogin.Click
        Try
            ' SelectedValue is the VID of the chosen module; any exception in Route, including an
            ' empty query result, ends up in the message box below.
            Route(ComboBox2.SelectedValue)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            lblVersion.Text = "Security Token Generator Ver :" & VersionToken

            loadbrowserdropdown()

            ' Config values go through EncryptDecrypt before being stored, and each later use
            ' reverses it, so they are used exactly as written in the config file. Main and live
            ' strings are made equal, so NetWorkPing's choice between them no longer matters.
            If ConfigurationManager.AppSettings("ServerIP") <> "" Then
                IP = EncryptDecrypt(ConfigurationManager.AppSettings("ServerIP"), 300)
                AllIP = IP
                strConnectionString = EncryptDecrypt(ConfigurationManager.AppSettings("ConnectionString"), 300)
                strConnectionStringLive = strConnectionString
            End If

            ' Replaces the main connection string with whichever one NetWorkPing chose; if no
            ' address answers it is empty and the queries below fail and show their errors.
            strConnectionString = NetWorkPing()

            ComboBox2.DataSource = GetDataTable("EXEC spGetSecModule", EncryptDecrypt(strConnectionString, 300))
            ComboBox2.DisplayMember = "VName"
            ComboBox2.ValueMember = "VID"
            ' Preselects the module whose VID is 2, if the procedure returned one.
            ComboBox2.SelectedValue = 2


            textBox1.Focus()

            computernameUser = ""
            ipaddressUser = ""
            macaddressUser = ""
            ' Gathered once at load and reused by every login attempt.
            computernameUser = GetComputerName()
            ipaddressUser = GetIPAddress()
            macaddressUser = GetMACAddress()

            winUserName = GetUserName()


            With cmdlogin
                .TabStop = False
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderSize = 0
                .FlatAppearance.BorderColor = Color.FromArgb(0, 255, 255, 255)
            End With

            With cmdclose
                .TabStop = False
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderSize = 0
                .FlatAppearance.BorderColor = Color.FromArgb(0, 255, 255, 255)
            End With

            comboBox1.Items.Clear()


            comboBox1.DataSource = GetDataTable("EXEC spGetSecConnection", EncryptDecrypt(strConnectionString, 300))
            comboBox1.DisplayMember = "VName"
            comboBox1.ValueMember = "VID"


            ' Fills the user and password boxes from the registry when both saved values are
            ' present.
            GetPwd()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each failure path shows a message, and most also close the form; only an unreachable URL or
    ''' wrong credentials leave it open for another try.
    ''' </summary>
    Sub Route(ByVal ModuleType As Integer)
        Dim username As String = ""
        Dim pwd As String = ""
        Dim UserID As String = ""
        Dim Usersecflage As String = ""
        Dim Macaddress As String = ""
        Dim Computername As String = ""
        Dim Windowloginname As String = ""

        username = textBox1.Text
        pwd = textBox2.Text

        Dim dtuser As DataTable
        Dim conURL As String = ""
        Dim conurlnew As String = ""

        Dim SqlStrSecUser As String = "EXEC spGetSecURL " & ModuleType & ", " & comboBox1.SelectedValue
        ' Fetches the launch URL for the chosen module and connection before any user check; the
        ' first column of the first row is used, so an empty result raises an exception.
        conURL = GetDataTable(SqlStrSecUser, EncryptDecrypt(strConnectionString, 300)).Rows(0).Item(0).ToString

        str = " EXEC spGetSecTokenSetup '" & VersionToken & "'"
        'Access Control start
        str = GetDataTable(str, EncryptDecrypt(strConnectionString, 300)).Rows(0).Item(0).ToString
        ' The server returns the version it accepts; a mismatch stops here before credentials are
        ' checked.
        If str <> VersionToken Then
            MessageBox.Show("Software Has been Expired. Please Contact IT Department for new Version", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Else
            'Access Control end And User Validation.

            str = " EXEC spGetSecUserByID '" & SqlText(username) & "', '" & SqlText(pwd) & "'"
            dtuser = GetDataTable(str, EncryptDecrypt(strConnectionString, 300))

            ' A returned row means the user name and password matched.
            If dtuser.Rows.Count > 0 Then
                ' hh is the 12-hour clock, so tt is kept to tell AM from PM; for 2:07:09 in the
                ' afternoon the time part becomes 020709PM once the space is removed. The same
                ' stamp goes into the URL and the login status record.
                Dim tmedate As String = DateTime.Now.ToString("ddMMyyyy-hhmmss tt").Replace(" ", "")
                conURL = conURL & dtuser.Rows(0)("UserID") & "&Macaddress=" & macaddressUser.Replace(".", "").Replace(" ", "") & "&Computername=" & computernameUser.Replace(".", "").Replace(" ", "") & "&Windowloginname=" & winUserName.Replace(".", "").Replace(" ", "") & "&IPAddress=" & ipaddressUser.Replace(".", "").Replace(" ", "") & "&DateTime=" & tmedate

                UserID = dtuser.Rows(0)("UserID").ToString.Trim
                Usersecflage = dtuser.Rows(0)("Usersecflage").ToString.Trim
                Macaddress = dtuser.Rows(0)("Macaddress").ToString.Trim
                Computername = dtuser.Rows(0)("Computername").ToString.Trim
                Windowloginname = dtuser.Rows(0)("Windowloginname").ToString.Trim

                ' Only a flag of exactly two characters is accepted; '00' later also requires the
                ' MAC check.
                If (Usersecflage.Length <> 2) Then
                    MessageBox.Show("User is not configured for online access-S", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                Else
                    ' A stored MAC shorter than 10 characters counts as unregistered: the first
                    ' local adapter address is saved with the credentials and the user must log in
                    ' again.
                    If (Macaddress.Length < 10) Then
                        str = " EXEC spSecUserInsertUpdate '" & SqlText(macaddressUserFirst) & "', '" & SqlText(username) & "', '" & SqlText(pwd) & "'"
                        ExecuteNonQry(str, EncryptDecrypt(strConnectionString, 300))

                        MessageBox.Show("Wellcome to the Security Login. Please Re-Login.!", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                    Else
                        ' URLs for one particular host are checked by pinging a fixed address
                        ' instead of the host named in the URL; the browser still opens conURL
                        ' itself.
                        If (conURL.Contains("portal.example")) Then
                            conurlnew = "http://203.0.113.10"
                        Else
                            conurlnew = conURL
                        End If
                        ' Only the host is pinged, with a one-second timeout; no HTTP request is
                        ' made.
                        If URLPing(conurlnew) = False Then
                            MessageBox.Show("Please Select Valid Connection.!", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else

                            ' Recorded for every user who reaches this point, before the MAC
                            ' decision below.
                            str = " EXEC spSecUserLoginInsertUpdate '" & SqlText(UserID) & "' "
                            ExecuteNonQry(str, EncryptDecrypt(strConnectionString, 300))

                            Dim browserExe = ComboBox3.SelectedValue.ToString()

                            If Usersecflage = "00" Then

                                ' Substring test: the registered address only has to appear
                                ' somewhere in this machine's semicolon-joined adapter list.
                                If macaddressUser.Contains(Macaddress) Then


                                    str = " EXEC spSecUserLoginStatusInsertUpdate '" & SqlText(UserID) & "','" & SqlText(ipaddressUser) & "','" & SqlText(macaddressUser) & "','" & SqlText(computernameUser) & "', '" & SqlText(winUserName) & "', '" & SqlText(Usersecflage) & "', '" & SqlText(Macaddress) & "', '" & tmedate & "'"
                                    ExecuteNonQry(str, EncryptDecrypt(strConnectionString, 300))


                                    MessageBox.Show("Security Token Generate Successfully.", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The cache is cleared before the browser starts;
                                    ' Process.Start then passes the URL as the browser's
                                    ' command-line argument.
                                    ClearBrowserCache(ComboBox3.SelectedItem)
                                    Process.Start(browserExe, conURL)
                                    Me.Close()

                                Else

                                    ' The status column receives 'UnAuthorize Access' in place of
                                    ' the flag, so the server records the refused machine.
                                    str = " EXEC spSecUserLoginStatusInsertUpdate '" & SqlText(UserID) & "','" & SqlText(ipaddressUser) & "','" & SqlText(macaddressUser) & "','" & SqlText(computernameUser) & "', '" & SqlText(winUserName) & "', '" & "UnAuthorize Access" & "', '" & SqlText(Macaddress) & "', '" & tmedate & "'"
                                    ExecuteNonQry(str, EncryptDecrypt(strConnectionString, 300))

                                    MessageBox.Show("For this Computer Security Token Cannot be Generate. Because it is genrated by another system.", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Me.Close()
                                End If
                            Else

                                ' Any two-character flag other than '00' skips the MAC comparison.
                                str = " EXEC spSecUserLoginStatusInsertUpdate '" & SqlText(UserID) & "','" & SqlText(ipaddressUser) & "','" & SqlText(macaddressUser) & "','" & SqlText(computernameUser) & "', '" & SqlText(winUserName) & "', '" & SqlText(Usersecflage) & "', '" & SqlText(Macaddress) & "', '" & tmedate & "'"
                                ExecuteNonQry(str, EncryptDecrypt(strConnectionString, 300))


                                MessageBox.Show("Security Token Generate Successfully.", "Security Token Ganerator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ClearBrowserCache(ComboBox3.SelectedItem)
                                Process.Start(browserExe, conURL)
                                Me.Close()

                            End If

                        End If
                    End If
                End If
            Else
                MessageBox.Show("Inavlid User/Password")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    Private Function GetComputerName() As String
        Dim sComputerName As String
        Try
            sComputerName = Environment.MachineName
        Catch
            sComputerName = ""
        End Try
        Return sComputerName
    End Function

    Private Function GetIPAddress() As String
        Dim sIPAddress As String
        Dim sReturnIP As String = ""
        Try
            Dim HostEntry As Net.IPHostEntry
            HostEntry = Dns.GetHostEntry(Dns.GetHostName)
            For Each hostIP As IPAddress In HostEntry.AddressList
                If hostIP.AddressFamily = AddressFamily.InterNetwork Then
                    sReturnIP = sReturnIP & "; " & hostIP.ToString
                End If
            Next
            sIPAddress = sReturnIP
        Catch
            sIPAddress = ""
        End Try
        Return sIPAddress
    End Function

    Public Function GetUserName() As String
        ' The name includes a domain or machine prefix and a backslash, which Route does not
        ' strip.
        Dim windowsID As WindowsIdentity = WindowsIdentity.GetCurrent
        Dim userName As String = windowsID.Name
        Return userName
    End Function

    Private Function GetMACAddress() As String
        Dim sMacAddress As String
        Dim sReturnMAC As String = ""
        ' Reset first so a later call cannot keep an address from an earlier one.
        macaddressUserFirst = ""
        Try
            Dim nics() As NetworkInterface
            Dim intLoop As Integer
            nics = NetworkInterface.GetAllNetworkInterfaces()
            For intLoop = 0 To nics.Length - 1
                If Not nics(intLoop).GetPhysicalAddress Is Nothing Then
                    ' Adapters with no hardware address, such as loopback, give an empty string
                    ' and are skipped.
                    If nics(intLoop).GetPhysicalAddress.ToString.Trim <> "" Then
                        ' Duplicates are dropped with a substring test on the list built so far;
                        ' each kept address is hex digits without separators followed by ';'.
                        If Not sReturnMAC.Contains(nics(intLoop).GetPhysicalAddress.ToString.Trim) Then
                            sReturnMAC = sReturnMAC & nics(intLoop).GetPhysicalAddress.ToString.Trim & ";"
                            If macaddressUserFirst = "" Then
                                macaddressUserFirst = nics(intLoop).GetPhysicalAddress.ToString.Trim & ";"
                            End If
                        End If
                    End If
                End If
            Next intLoop
            sMacAddress = sReturnMAC
        Catch
            sMacAddress = ""
        End Try
        Return sMacAddress
    End Function

    ''' <summary>
    ''' XORs each character with the key; applying it twice with the same key returns the input, so
    ''' one function does both directions. For example 'A' (65) XOR 300 gives 365, and 365 XOR 300
    ''' gives 65 again. An empty input returns an empty string.
    ''' </summary>
    Public Function EncryptDecrypt(ByVal szPlainText As String, ByVal encryptionKey As Integer) As String

        Dim outputText As New StringBuilder(szPlainText.Length)

        Dim character As Char


        For i As Integer = 0 To szPlainText.Length - 1
            character = szPlainText(i)
            character = ChrW(AscW(character) Xor encryptionKey)
            outputText.Append(character)
        Next

        Return outputText.ToString()
    End Function

    ''' <summary>
    ''' Returns the chosen connection string still in stored form, which the caller decodes on use;
    ''' if no address answers it returns an empty string.
    ''' </summary>
    Private Function NetWorkPing()
        Dim connString As String = ""
        For Each pingIP As String In split(AllIP)
            If My.Computer.Network.Ping(pingIP) Then
                ' Reaching the main address is not enough: a test query runs, and only a
                ' network-level SQL error switches to the live string.
                If pingIP = EncryptDecrypt(IP, 300) Then
                    Dim connectionError As String = GetSqlConnectionError("EXEC spGetSecModule", EncryptDecrypt(strConnectionString, 300))
                    If connectionError = "" Then
                        connString = strConnectionString
                    Else
                        connString = strConnectionStringLive
                    End If
                    Exit For
                ElseIf pingIP = EncryptDecrypt(LocalIP, 300) Then
                    connString = strConnectionStringLive
                    Exit For
                ElseIf pingIP = EncryptDecrypt(LiveIP, 300) Then
                    connString = strConnectionStringLive
                    Exit For
                End If
            End If

        Next
        Return connString
    End Function

    Private Function split(ByVal ip As String) As String()
        ' Decodes the stored list and splits on commas; a single address yields a one-element
        ' array.
        split = EncryptDecrypt(ip, 300).Split(",")
    End Function

    Private Function URLPing(ByVal URL As String) As Boolean
        Dim urlParts As String() = URL.Split("/")

        If My.Computer.Network.Ping(urlParts(2), 1000) Then
            Return True
        End If

        URLPing = False
    End Function

    Friend Function GetSystemDefaultBrowser() As String
        Dim name As String = String.Empty
        Try
            ' Reads the per-user ProgId chosen for http links, then the open command registered
            ' for that ProgId.
            Using regKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\Shell\Associations\UrlAssociations\http\UserChoice")
                If regKey IsNot Nothing Then
                    Dim progId = CStr(regKey.GetValue("ProgId", String.Empty))

                    If Not String.IsNullOrEmpty(progId) Then
                        Using shellKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(progId & "\shell\open\command")

                            If shellKey IsNot Nothing Then
                                ' Lowercased with quotes removed, then cut just after the last
                                ' '.exe' to drop trailing arguments, leaving the bare path in the
                                ' same form loadbrowserdropdown stores, so SelectedValue can find
                                ' it.
                                name = CStr(shellKey.GetValue(Nothing, String.Empty)).ToLower().Replace("""", "")
                                If Not name.EndsWith("exe") Then name = name.Substring(0, name.LastIndexOf(".exe") + 4)
                            End If
                        End Using
                    End If
                End If
            End Using
        Catch ex As Exception
            ' On failure the text starts with 'ERROR:', which matches no browser entry.
            name = String.Format("ERROR: {0} - {1}", ex.Message, ex.StackTrace)
        End Try

        Return name
    End Function

    ''' <summary>
    ''' Filled once at load and bound to ComboBox3; ClearBrowserCache receives its items.
    ''' </summary>
    Dim Browsers = New List(Of Browser)
    Private Function loadbrowserdropdown()

        Dim NODE_NAME As String = "SOFTWARE\Clients\StartMenuInternet"
        ' Falls back to the 32-bit registry view when the main key is missing; if neither exists
        ' NodeKey is Nothing and the loop throws, which Load's handler reports.
        If Microsoft.Win32.Registry.LocalMachine.OpenSubKey(NODE_NAME) Is Nothing Then
            NODE_NAME = "SOFTWARE\WOW6432Node\Clients\StartMenuInternet"
        End If

        Using NodeKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(NODE_NAME)
            For Each SubKey As String In NodeKey.GetSubKeyNames()
                Using SubKey_Key As Microsoft.Win32.RegistryKey = NodeKey.OpenSubKey(SubKey)
                    Dim BrowserName As String = SubKey_Key.GetValue(String.Empty)

                    ' Entries whose display name is exactly 'Microsoft Edge' are left out of the
                    ' list.
                    If BrowserName = "Microsoft Edge" Then Continue For

                    Using EXE_Key As Microsoft.Win32.RegistryKey = SubKey_Key.OpenSubKey("shell\open\command")
                        Dim ExePath As String = EXE_Key.GetValue(String.Empty)
                        ' Quotes are trimmed and the path lowercased to match the form
                        ' GetSystemDefaultBrowser returns.
                        Browsers.Add(New Browser With {.Name = BrowserName, .Exe = ExePath.Trim("""").ToLower()})
                    End Using
                End Using
            Next
        End Using

        ComboBox3.DataSource = Browsers
        ComboBox3.DisplayMember = "Name"
        ComboBox3.ValueMember = "Exe"
        Dim d = GetSystemDefaultBrowser()
        ' Selects the default browser when its path equals one entry's Exe.
        ComboBox3.SelectedValue = d

    End Function

    Private Sub ClearBrowserCache(ByVal browser As Browser)
        Try
            ' The browser is chosen by a substring of its executable path; an unmatched browser
            ' clears nothing, and any error is swallowed so the launch still happens.
            If browser.Exe.Contains("chrome.exe") Then
                ' Chrome browser
                Dim chromeCachePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Google\Chrome\User Data\Default\Cache")
                DeleteFilesInDirectory(chromeCachePath)
            ElseIf browser.Exe.Contains("firefox.exe") Then
                ' Firefox browser
                Dim firefoxProfilesPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Mozilla\Firefox\Profiles")
                ' Every Firefox profile folder gets its cache2 folder cleared.
                Dim profileDirectories As String() = Directory.GetDirectories(firefoxProfilesPath)
                For Each profileDirectory As String In profileDirectories
                    Dim firefoxCachePath As String = Path.Combine(profileDirectory, "cache2")
                    DeleteFilesInDirectory(firefoxCachePath)
                Next
            ElseIf browser.Exe.Contains("msedge.exe") Then
                ' Microsoft Edge browser
                Dim edgeCachePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft\Edge\User Data\Default\Cache")
                DeleteFilesInDirectory(edgeCachePath)
            ElseIf browser.Exe.Contains("iexplore.exe") Then
                ' Internet Explorer browser
                Dim ieCachePath As String = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
                DeleteFilesInDirectory(ieCachePath)
            Else
                ' Unsupported browser
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes files and then whole subfolders but keeps the folder itself; each item that fails,
    ''' for example a file in use, is skipped without stopping the rest.
    ''' </summary>
    Private Sub DeleteFilesInDirectory(ByVal directoryPath As String)
        If Directory.Exists(directoryPath) Then
            For Each filePath As String In Directory.GetFiles(directoryPath)
                Try
                    File.Delete(filePath)
                Catch ex As Exception
                End Try
            Next

            For Each dir As String In Directory.GetDirectories(directoryPath)
                Try
                    Directory.Delete(dir, True)
                Catch ex As Exception
                End Try
            Next
        Else
            ' Directory doesn't exist
        End If
    End Sub

    Public Function GetPwd()
        Dim reg As RegistryKey

        ' Reads saved credentials from the current user's hive; when the key exists both values
        ' must too, because a missing one makes ToString throw, which Load reports.
        reg = Registry.CurrentUser.OpenSubKey("SYSTEM\CurrentControlSet\Token")

        If Not (reg Is Nothing) Then
            ' Both boxes are filled only when both values are non-empty.
            If reg.GetValue("pwd").ToString <> "" And reg.GetValue("usr").ToString <> "" Then
                textBox2.Text = reg.GetValue("pwd").ToString
                textBox1.Text = reg.GetValue("usr").ToString
            End If
            reg.Close()
        End If
        ' Always returns Nothing; Load ignores the result.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the message only for a SQL network or instance error; other SQL errors count as a
    ''' working connection and return an empty string, and non-SQL errors are shown and also return
    ''' empty.
    ''' </summary>
    Private Function GetSqlConnectionError(ByVal query As String, ByVal ConnectionString As String) As String
        Dim da As New SqlDataAdapter(query, ConnectionString)
        Dim ds As New DataSet()
        Try
            da.Fill(ds)
        Catch ex As SqlException
            If ex.Message.Contains("A network-related or instance-specific error occurred while establishing a connection to SQL Server.") Then
                Return ex.Message.ToString
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns the first result table, or Nothing after showing the error; callers read Rows(0)
    ''' directly, so a failed or empty query raises an exception there.
    ''' </summary>
    Private Function GetDataTable(ByVal query As String, ByVal ConnectionString As String) As DataTable
        Dim da As New SqlDataAdapter(query, ConnectionString)
        Dim ds As New DataSet()
        Try
            da.Fill(ds)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
        Return ds.Tables(0)
    End Function

    ''' <summary>
    ''' Opens a new connection per statement and closes it in Finally; exceptions still go to the
    ''' caller.
    ''' </summary>
    Private Sub ExecuteNonQry(ByVal SqlString As String, ByVal ConnectionString As String)
        Dim SqlConnection1 As New SqlConnection(ConnectionString)
        Dim comm As New SqlCommand(SqlString, SqlConnection1)
        Try
            comm.Connection.Open()
            comm.ExecuteNonQuery()
        Finally
            comm.Connection.Close()
        End Try
    End Sub

End Class
