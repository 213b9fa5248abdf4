''' <summary>
''' Checks what Form1 shows once loaded by running a real window through Window.Run and reading the
''' texts, list items and message boxes it recorded. Each test first rewrites the database rows and
''' the registered browsers through Given, so no test depends on what another left behind.
''' </summary>
Public Class LoadTests

    <Fact>
    Public Sub BrowserListComesFromTheRegistryWithoutEdgeAndTheDefaultSelected()
        Database("5.1")
        Browsers(Node, "Firefox", "Google Chrome")
        Dim window As Window = Window.Run()
        ' Browsers also registers Microsoft Edge, so two items here means Edge was left out;
        ' OrderBy keeps the check independent of the registry's key order.
        Assert.Equal({"Firefox", "Google Chrome"}, window.Items("ComboBox3").OrderBy(Function(name) name))
        Assert.Equal("Firefox", window.Texts("ComboBox3"))
        Assert.Empty(window.Messages)

        ' Browsers deletes both nodes first, so Opera exists only under the WOW6432Node view; as
        ' the only name it is also the default.
        Browsers("SOFTWARE\WOW6432Node\Clients\StartMenuInternet", "Opera")
        window = Window.Run()
        Assert.Equal({"Opera"}, window.Items("ComboBox3"))
        Assert.Equal("Opera", window.Texts("ComboBox3"))
    End Sub

    <Fact>
    Public Sub ListsComeFromTheDatabaseWithApplicationTwoSelected()
        Database("5.1")
        Browsers(Node, "Firefox")
        Dim window As Window = Window.Run()
        Assert.Equal("Security Token Generator Ver :5.1", window.Texts("lblVersion"))
        Assert.Equal({"SALES", "ERP", "HR"}, window.Items("ComboBox2"))
        ' Database gave ERP the ID 2 and put it second, so this shows the selection is not simply
        ' the first item.
        Assert.Equal("ERP", window.Texts("ComboBox2"))
        Assert.Equal({"Head Office", "Plant"}, window.Items("comboBox1"))
        Assert.Empty(window.Messages)
    End Sub

    <Fact>
    Public Sub RememberedUserAndPasswordFillTheBoxes()
        Database("5.1")
        Browsers(Node, "Firefox")
        Using token As RegistryKey = Registry.CurrentUser.CreateSubKey("SYSTEM\CurrentControlSet\Token")
            token.SetValue("usr", "ann")
            token.SetValue("pwd", "secret")
        End Using
        Dim window As Window = Window.Run()
        ' The keys are deleted before the asserts so that a failing assertion cannot leave
        ' remembered values for later tests.
        Registry.CurrentUser.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Token")
        Assert.Equal("ann", window.Texts("textBox1"))
        Assert.Equal("secret", window.Texts("textBox2"))
    End Sub

    <Fact>
    Public Sub LoadFailureShowsItsMessageAndTheWindowStays()
        Database("5.1")
        Browsers(Node, "Firefox")
        Registry.LocalMachine.DeleteSubKeyTree(Node)
        Dim window As Window = Window.Run()
        ' Browsers cleared the WOW6432Node key too, so no registration remains anywhere, and the
        ' load fails with a null reference.
        Assert.StartsWith("Object reference not set to an instance of an object", Assert.Single(window.Messages))
        Assert.False(window.ClosedItself)
        Assert.Empty(window.Items("ComboBox3"))
    End Sub

    <Fact>
    Public Sub EscapeOrTheCloseButtonEndsTheProgram()
        Database("5.1")
        Browsers(Node, "Firefox")
        ' ClosedItself stays true only if the form closed before the stepper found nothing left to
        ' do and closed it.
        Assert.True(Window.Run(Sub(form) Process.Start("xdotool", "key Escape").WaitForExit()).ClosedItself)
        Assert.True(Window.Run(Sub(form) CType(form.Controls("cmdclose"), Button).PerformClick()).ClosedItself)
    End Sub
End Class
