' Stand-in for the Windows host's data: writes, through Microsoft.Win32.Registry (files under Mono), the browser
' registration that a Windows machine holds, and the user's default-browser choice.
' Usage: mono Host.exe <browser name> <browser path ending in .exe>
Imports Microsoft.Win32

Public Module Host

    Sub Main(ByVal args As String())
        RegisterBrowser("SOFTWARE\Clients\StartMenuInternet", args(0), args(1))
        SetDefaultBrowser(args(0), args(1))
    End Sub

    Public Sub RegisterBrowser(ByVal node As String, ByVal name As String, ByVal exe As String)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(node & "\" & name)
            key.SetValue("", name)
            key.CreateSubKey("shell\open\command").SetValue("", """" & exe & """")
        End Using
    End Sub

    Public Sub SetDefaultBrowser(ByVal name As String, ByVal exe As String)
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\Shell\Associations\UrlAssociations\http\UserChoice").SetValue("ProgId", name & "URL")
        Registry.ClassesRoot.CreateSubKey(name & "URL\shell\open\command").SetValue("", """" & exe & """ ""%1""")
    End Sub
End Module
