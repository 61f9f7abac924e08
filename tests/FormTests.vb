Public Class FormTests
    ' The form as the program starts it: made, then shown, which loads it.
    Shared Function Started() As F_Main
        Dim form As New F_Main
        form.Show()
        Return form
    End Function

    <Fact>
    Sub StartShowsVersionStatusAndPorts()
        Dim form As F_Main = Started()
        Assert.Equal("JalmeNo v.1.07", form.L_Info.Text)
        Assert.Equal("Disconnected", form.L_Status.Text)
        Assert.Equal(Enumerable.Range(1, 14), form.C_Comport.Items.Cast(Of Integer)())
    End Sub

    <Fact>
    Sub ChosenPortAndSpeedAreShownAtTheNextStart()
        Dim form As F_Main = Started()
        form.C_Comport.SelectedItem = 7
        form.C_Baudrate.SelectedItem = "115200"
        form = Started()
        Assert.Equal("7", form.C_Comport.Text)
        Assert.Equal("115200", form.C_Baudrate.Text)

        ' The list ends at 14: a saved port of 15 or more shows 1.
        SaveSetting("Torvanor", "JalmeNo", "Commport", "15")
        Assert.Equal("1", Started().C_Comport.Text)
    End Sub
End Class
