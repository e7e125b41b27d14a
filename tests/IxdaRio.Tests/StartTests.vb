Public Class StartTests
    <Fact>
    Public Sub NoticeHandsOverToTitleAndMenu()
        Start(New Notice)
        Press(Keys.Enter)
        Assert.Equal({"TitleScreen", "MainMenu"}, Names())
    End Sub
End Class
