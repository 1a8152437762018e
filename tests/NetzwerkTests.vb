Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The network jobs on the test network: 10.77.0.1 is this side, wecker-pc (10.77.0.2, MAC
''' 02:00:00:77:00:02) answers, leer-9 (10.77.0.9) is named but silent, buero-pc has no name.
''' </summary>
Public Class NetzwerkTests
    Private ReadOnly eigeneZeile As String = "10.77.0.1 | " & Dns.GetHostName()
    Private Const Wecker As String = "02:00:00:77:00:02 | wecker-pc"

    <Fact>
    Public Sub Start_MitLeererListe_ScanntUndPrueftStatus()
        Dim form = Starte()
        ' With no list file the form scans the network at start; the wait of up to 90 s ends once
        ' both hosts found have a status and the first row is selected.
        Warte(Function() Status(form).Count = 2 AndAlso form.lstComputers.SelectedIndex = 0, 90)
        Assert.Equal({eigeneZeile, Wecker}, Eintraege(form))
        Assert.Equal({eigeneZeile, Wecker}, Datei())
        Assert.Equal("ONLINE", Status(form)("wecker-pc"))
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Durchsuchen_NeinLaesstListe_JaFuegtNurNeuesHinzu()
        Dim form = Starte(Wecker)
        Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
        ' Answering No to the "Netzwerk neu einlesen" box leaves the list and the file unchanged.
        Assert.Equal("Netzwerk neu einlesen", Box(Sub() form.btnNetzwerk.PerformClick(), DialogResult.No))
        Assert.Equal({Wecker}, Eintraege(form))
        Assert.Equal({Wecker}, Datei())

        ' A host without a route makes its ping throw; the scan still ends and adds the rest.
        Process.Start("ip", "route add unreachable 10.77.0.200/32").WaitForExit()
        Try
            ' Answering Yes disables the button while the scan runs, and its re-enabling marks the
            ' end; the route is removed in Finally, so a failed wait does not leave it set.
            Box(Sub() form.btnNetzwerk.PerformClick(), DialogResult.Yes)
            Assert.False(form.btnNetzwerk.Enabled)
            Warte(Function() form.btnNetzwerk.Enabled, 90)
        Finally
            Process.Start("ip", "route del unreachable 10.77.0.200/32").WaitForExit()
        End Try
        ' Only this host is new, so it is added after Wecker; wecker-pc is already listed and is
        ' not added twice.
        Assert.Equal({Wecker, eigeneZeile}, Eintraege(form))
        Assert.Equal({Wecker, eigeneZeile}, Datei())
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Auswahl_FuelltFelderUndPingt()
        Dim form = Starte(Wecker, "02:00:00:77:00:09 | leer-9", "02:00:00:77:00:0A | buero-pc")
        Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
        form.lstComputers.SelectedIndex = 1
        ' Selecting a row fills the name and MAC at once, but the status comes later from the
        ' ping, hence the waits.
        Assert.Equal("leer-9", form.txtComputerName.Text)
        Assert.Equal("02:00:00:77:00:09", form.txtMacAddress.Text)
        Warte(Function() form.lblStatusText.Text = "Status: OFFLINE")
        form.lstComputers.SelectedIndex = 2
        ' buero-pc has no name that resolves, which gives the "(Nicht erreichbar)" variant, unlike
        ' leer-9, which resolves but stays silent.
        Warte(Function() form.lblStatusText.Text = "Status: OFFLINE (Nicht erreichbar)")
        form.lstComputers.SelectedIndex = 0
        Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Wecken_SendetMagicPacket_FehlerSendenNichts()
        ' The receiver binds UDP port 9, so it catches the wake packet the form sends.
        Using empfaenger As New UdpClient(9)
            Dim form = Starte(Wecker)
            Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
            ' A MAC of only five pairs and, after it, an empty name each raise a "Fehler" box, and
            ' neither sends a packet.
            form.txtMacAddress.Text = "02:00:00:77:00"
            Assert.Equal("Fehler", Box(Sub() form.btnWakeUp.PerformClick()))
            form.txtMacAddress.Text = "02:00:00:77:00:02"
            form.txtComputerName.Text = ""
            Assert.Equal("Fehler", Box(Sub() form.btnWakeUp.PerformClick()))
            Assert.Equal(0, empfaenger.Available)

            form.txtComputerName.Text = "wecker-pc"
            form.btnWakeUp.PerformClick()
            Dim absender As IPEndPoint = Nothing
            Dim paket = empfaenger.Receive(absender)
            ' The expected packet is six 0xFF bytes followed by the MAC 02:00:00:77:00:02 sixteen
            ' times, 102 bytes in all.
            Dim erwartet As New List(Of Byte)({255, 255, 255, 255, 255, 255})
            For i = 1 To 16
                erwartet.AddRange({2, 0, 0, &H77, 0, 2})
            Next
            Assert.Equal(erwartet.ToArray(), paket)
            Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
            ' One valid click must send exactly one packet.
            Assert.Equal(0, empfaenger.Available)
            Schliesse(form)
        End Using
    End Sub

    <Fact>
    Public Sub Aktualisierung_SetztJedenStatusNeu()
        Dim form = Starte(Wecker, "02:00:00:77:00:09 | leer-9")
        Warte(Function() form.lblStatusText.Text = "Status: ONLINE")
        Dim uhr = Zeitgeber(form)
        uhr.Stop()
        ' With the timer stopped, both entries are set to the opposite of the truth, so only the
        ' direct tick call can put them right.
        Status(form)("wecker-pc") = "OFFLINE"
        Status(form)("leer-9") = "ONLINE"
        Rufe(form, "refreshTimer_Tick", uhr, EventArgs.Empty)
        ' The tick has finished once the timer is enabled again, and only then are the statuses
        ' checked.
        Warte(Function() uhr.Enabled)
        Assert.Equal("ONLINE", Status(form)("wecker-pc"))
        Assert.Equal("OFFLINE", Status(form)("leer-9"))
        Schliesse(form)
    End Sub
End Class
