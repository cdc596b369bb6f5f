<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub StoredAccountOpensTheMainMenu()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            Assert.True(form.HelpPnl.Visible And form.choicePnl.Visible)
            Assert.Equal("Authentification successfull.", form.AutSt.Text)
            Assert.Empty(app.Seen)
        End Using
    End Sub
End Class
