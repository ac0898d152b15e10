Public Class ModApiTests
    Inherits DesktopTest

    <Fact>
    Public Sub ParseWindowControls_TakesTheTextBoxesOfThatWindowOnly()
        Const Edit As String = "WindowsForms10.EDIT.app.0.218f99c"
        File.WriteAllLines(Path.Combine(Folder, "windows"), {
            "100" & vbTab & "0" & vbTab & "WindowsForms10.Window.8.app.0.218f99c" & vbTab & "Login",
            "101" & vbTab & "100" & vbTab & Edit & vbTab & "jimbo",
            "102" & vbTab & "100" & vbTab & "WindowsForms10.BUTTON.app.0.218f99c" & vbTab & "OK",
            "103" & vbTab & "100" & vbTab & Edit & vbTab & "secret",
            "200" & vbTab & "0" & vbTab & "WindowsForms10.Window.8.app.0.218f99c" & vbTab & "Other",
            "201" & vbTab & "200" & vbTab & Edit & vbTab & "not me"})
        ParseWindowControls("Other")
        ParseWindowControls("Login")
        Assert.Equal(New Object() {"jimbo", "secret"}, TextBoxStrings.ToArray())
    End Sub
End Class
