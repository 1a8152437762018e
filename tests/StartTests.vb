''' <summary>
''' Starts the form with two list lines, waits until the first row is selected and shows ONLINE,
''' then checks the list, each host's status entry and the filled name and MAC fields.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_LaedtListeUndPrueftStatus()
        Dim form = Starte("02:00:00:77:00:02 | wecker-pc", "02:00:00:77:00:09 | buero-pc")
        Warte(Function() form.lstComputers.SelectedIndex = 0 AndAlso form.lblStatusText.Text = "Status: ONLINE")
        Assert.Equal({"02:00:00:77:00:02 | wecker-pc", "02:00:00:77:00:09 | buero-pc"}, Eintraege(form))
        Assert.Equal("ONLINE", Status(form)("wecker-pc"))
        Assert.Equal("OFFLINE", Status(form)("buero-pc"))
        Assert.Equal("wecker-pc", form.txtComputerName.Text)
        Assert.Equal("02:00:00:77:00:02", form.txtMacAddress.Text)
        Schliesse(form)
    End Sub
End Class
