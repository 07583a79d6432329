Imports BelneLio
Imports Xunit

Public Class HelpTests
    <Fact>
    Public Sub HelpOpensTheHelpFormAndItsButtonClosesIt()
        Dim help As String = Nothing
        Using user As New User
            ' The help button on the main dialog opens HelpDialogExt, whose steps follow.
            user.Does(Of OpenDialogLITE)(Sub(d) User.Part(d, "btn_Help").PerformClick())
            user.Does(Of HelpDialogExt)(
                Sub(h)
                    help = User.Part(h, "txtHelp").Text
                    User.Part(h, "btn_Close").PerformClick()
                End Sub)
            user.Does(Of OpenDialogLITE)(Sub(d) d.Close())
            StartTests.Host("MELMEVEX_XREFDialog")
            ' No step is left over and no message box appeared.
            Assert.Equal(0, user.Pending)
            Assert.Empty(user.Messages)
        End Using
        ' Checked once the User is disposed, against the five-reference limit that HelpDialogExt
        ' states last.
        Assert.Contains("five references", help)
    End Sub
End Class
