Imports System.Drawing.Printing
Imports System.IO

''' <summary>
''' The list, menu and tray jobs. The names in these lists have no address, so their pings fail at once.
''' </summary>
Public Class ListeTests
    ''' <summary>
    ''' Each line is a MAC and a name joined by " | "; A and B share the MAC prefix AA:00 and C and
    ''' D share BB:00, so a search can show two of the four.
    ''' </summary>
    Private Const A As String = "AA:00:00:00:00:01 | a-pc"
    Private Const B As String = "AA:00:00:00:00:02 | b-pc"
    Private Const C As String = "BB:00:00:00:00:03 | c-pc"
    Private Const D As String = "BB:00:00:00:00:04 | d-pc"

    ''' <summary>
    ''' Tests act only once the status label begins with "Status: OFFLINE", so the startup ping has
    ''' already come back and cannot overwrite a later status check.
    ''' </summary>
    Private Function StarteGeladen(ParamArray zeilen() As String) As frmHaupt
        Dim form = Starte(zeilen)
        Warte(Function() form.lblStatusText.Text.StartsWith("Status: OFFLINE"))
        Return form
    End Function

    <Fact>
    Public Sub Hinzufuegen_HaengtZeileAn_OhneNamenKeineAenderung()
        ' An empty name must raise a box captioned "Eingabe fehlt" and leave both the shown list
        ' and the file unchanged.
        Dim form = StarteGeladen(A)
        form.txtComputerName.Text = ""
        Assert.Equal("Eingabe fehlt", Box(Sub() form.btnSaveComputer.PerformClick()))
        Assert.Equal({A}, Eintraege(form))
        Assert.Equal({A}, Datei())

        ' With both fields filled, the click writes "AA:00:00:00:00:02 | b-pc", which is exactly
        ' B, at the end of the list and of the file.
        form.txtComputerName.Text = "b-pc"
        form.txtMacAddress.Text = "AA:00:00:00:00:02"
        form.btnSaveComputer.PerformClick()
        Assert.Equal({A, B}, Eintraege(form))
        Assert.Equal({A, B}, Datei())
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Loeschen_EntferntAuswahl_OhneAuswahlHinweis()
        Dim form = StarteGeladen(A, B, C)
        ' With no selected row, the delete button answers with a "Hinweis" box and the file keeps
        ' all three lines.
        form.lstComputers.SelectedIndex = -1
        Assert.Equal("Hinweis", Box(Sub() form.btnDeleteComputer.PerformClick()))
        Assert.Equal({A, B, C}, Datei())

        ' The line hidden by the search stays in the file.
        form.txtSearch.Text = "aa:00"
        ' The filter "aa:00" shows only A and B, so visible row 1 is B; deleting it leaves A
        ' shown, while the file holds A and C.
        form.lstComputers.SelectedIndex = 1
        form.btnDeleteComputer.PerformClick()
        Assert.Equal({A}, Eintraege(form))
        Assert.Equal({A, C}, Datei())
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Neueintrag_LeertFelderMitHinweisen()
        Dim form = StarteGeladen(A)
        ' The new-entry button empties both fields, shows their gray hints, resets the status to
        ' "Unbekannt" and puts the focus in the name field.
        form.btnNeu.PerformClick()
        Assert.Equal("", form.txtComputerName.Text)
        Assert.Equal("", form.txtMacAddress.Text)
        Assert.Equal("z.B. Hardwarename", form.txtComputerName.PlaceholderText)
        Assert.Equal("z.B. 002d10ab5c", form.txtMacAddress.PlaceholderText)
        Assert.Equal("Status: Unbekannt", form.lblStatusText.Text)
        Assert.True(form.txtComputerName.Focused)
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub MacFeld_FormatiertHexPaare()
        Dim form = StarteGeladen(A)
        ' Twelve hex digits become six upper-case pairs joined by colons.
        form.txtMacAddress.Text = "001a2b3c4d5e"
        Assert.Equal("00:1A:2B:3C:4D:5E", form.txtMacAddress.Text)
        ' Characters that are not hex digits, here the leading x and the dashes, are dropped, and
        ' the digits after the twelfth (ff) are cut off, so the result is the same as above.
        form.txtMacAddress.Text = "x00-1a-2b-3c-4d-5e-ff"
        Assert.Equal("00:1A:2B:3C:4D:5E", form.txtMacAddress.Text)
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Suche_FiltertMacUndName_OhneTrefferStatus()
        Dim form = StarteGeladen(A, B, C)
        ' A search with no match empties the list, sets the status to "Kein Suchergebnis" and
        ' clears both fields.
        form.txtSearch.Text = "nix"
        Assert.Empty(Eintraege(form))
        Assert.Equal("Status: Kein Suchergebnis", form.lblStatusText.Text)
        Assert.Equal("", form.txtComputerName.Text)
        Assert.Equal("", form.txtMacAddress.Text)
        ' Matching ignores case, so "B-PC" finds b-pc, and "aa:00" matches on the MAC part; an
        ' empty search shows every line again.
        form.txtSearch.Text = "B-PC"
        Assert.Equal({B}, Eintraege(form))
        form.txtSearch.Text = "aa:00"
        Assert.Equal({A, B}, Eintraege(form))
        form.txtSearch.Text = ""
        Assert.Equal({A, B, C}, Eintraege(form))
        Schliesse(form)
    End Sub

    ''' <summary>Drops the line on the middle of the visible row zielIndex, as the mouse would.</summary>
    Private Sub LegeAb(form As frmHaupt, zeile As String, zielIndex As Integer)
        ' GetItemRectangle gives list client coordinates, but DragEventArgs carries screen
        ' coordinates, so the point five pixels in and halfway down the row is converted with
        ' PointToScreen.
        Dim rechteck = form.lstComputers.GetItemRectangle(zielIndex)
        Dim punkt = form.lstComputers.PointToScreen(New Point(rechteck.X + 5, rechteck.Y + rechteck.Height \ 2))
        Dim daten As New DataObject(DataFormats.StringFormat, zeile)
        ' No real drag takes place: the private drop handler is called directly, with the line as
        ' string data and Move as the effect.
        Rufe(form, "lstComputers_DragDrop", form.lstComputers, New DragEventArgs(daten, 0, punkt.X, punkt.Y, DragDropEffects.Move, DragDropEffects.Move))
    End Sub

    <Fact>
    Public Sub ZiehenUndAblegen_AAufC_ergibtBCAD()
        Dim form = StarteGeladen(A, B, C, D)
        ' Dropping A onto row 2, which holds C, takes A out of the first place and puts it right
        ' after C: A, B, C, D becomes B, C, A, D in both the list and the file.
        LegeAb(form, A, 2)
        Assert.Equal({B, C, A, D}, Eintraege(form))
        Assert.Equal({B, C, A, D}, Datei())

        ' With the search showing C and D, dropping D on C keeps the hidden lines.
        form.txtSearch.Text = "bb:00"
        ' With the filter showing C at row 0 and D at row 1, dropping D on row 0 shows D, C; in
        ' the file D moves ahead of C, so B, C, A, D becomes B, D, C, A.
        LegeAb(form, D, 0)
        Assert.Equal({D, C}, Eintraege(form))
        Assert.Equal({B, D, C, A}, Datei())
        Schliesse(form)
    End Sub

    ''' <summary>Bands of rows holding ink on a page, each as its darkest value (0 black, 255 white).</summary>
    Private Function Zeilenbaender(seite As Bitmap) As List(Of Integer)
        Dim baender As New List(Of Integer)
        Dim imBand = False
        ' Each pixel row is reduced to its darkest pixel; GetBrightness runs from 0 to 1 and is
        ' scaled to 0–255.
        For y = 0 To seite.Height - 1
            Dim dunkelste = 255
            For x = 0 To seite.Width - 1
                dunkelste = Math.Min(dunkelste, CInt(seite.GetPixel(x, y).GetBrightness() * 255))
            Next
            ' A row darker than 200 is ink. Consecutive ink rows form one band that keeps their
            ' minimum, and a lighter row ends the band: rows of 30, 10, 255 and 120 give the bands
            ' [10, 120].
            If dunkelste < 200 Then
                If imBand Then baender(baender.Count - 1) = Math.Min(baender.Last(), dunkelste) Else baender.Add(dunkelste)
            End If
            imBand = dunkelste < 200
        Next
        Return baender
    End Function

    Private Function DruckeSeite(form As frmHaupt) As List(Of Integer)
        ' The page is drawn into a white 850 by 1100 bitmap, so only the printed ink is counted.
        Using seite As New Bitmap(850, 1100), g = Graphics.FromImage(seite)
            g.Clear(Color.White)
            ' The margin bounds lie 100 pixels inside the full page bounds on the left and top.
            Dim args As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), New PageSettings())
            ' HasMorePages starts as True, so the assertion after the call proves the handler set
            ' it to False, meaning the page is the last.
            args.HasMorePages = True
            Rufe(form, "pdListe_PrintPage", form.pdListe, args)
            Assert.False(args.HasMorePages)
            Return Zeilenbaender(seite)
        End Using
    End Function

    <Fact>
    Public Sub Drucken_VorschauZeigtTitelLinieUndJedeZeile()
        Dim form = StarteGeladen(A, B, C)
        Dim seiten = 0
        ' Counts the PrintPage calls, so the test can tell whether the preview has rendered
        ' anything.
        AddHandler form.pdListe.PrintPage, Sub() seiten += 1
        Dim vorschau = Modal(Sub() form.mnuDrucken.PerformClick(), "PrintPreviewDialog",
                             Sub(f)
                                 ' The dialog is closed only after a page has been rendered, so
                                 ' the count checked below does not depend on timing.
                                 Warte(Function() seiten > 0)
                                 f.Close()
                             End Sub)
        ' The window that opened must be the form's own ppdPreview, and three lines must fit on
        ' exactly one page.
        Assert.Same(form.ppdPreview, vorschau)
        Assert.Equal(1, seiten)

        ' Title, rule, three lines, all black.
        Dim baender = DruckeSeite(form)
        ' There are five ink bands, and each must be darker than 60, near black.
        Assert.Equal(5, baender.Count)
        Assert.All(baender, Sub(b) Assert.True(b < 60))

        ' Empty list: title, rule and the gray "Keine Computer" line.
        form.lstComputers.Items.Clear()
        ' Only the shown items are cleared, not the file, so the printed page follows
        ' lstComputers.
        baender = DruckeSeite(form)
        Assert.Equal(3, baender.Count)
        ' The third band's darkest value of 100 or more tells the gray line apart from the black
        ' bands under 60.
        Assert.True(baender(2) >= 100)
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Hilfe_SchreibtSeiteUndOeffnetSie()
        Dim form = StarteGeladen(A)
        Dim ordner = Path.Combine(Dokumente, "opener")
        Directory.CreateDirectory(ordner)
        ' A shell script named xdg-open, placed in a folder at the front of PATH, writes the
        ' argument it receives into the file geoeffnet.
        Dim oeffner = Path.Combine(ordner, "xdg-open")
        File.WriteAllText(oeffner, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & ordner & "/geoeffnet""" & vbLf)
        ' WaitForExit makes sure the script is executable before the click runs.
        Process.Start("chmod", "+x " & oeffner).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", ordner & ":" & Environment.GetEnvironmentVariable("PATH"))

        ' The help item opens no message box, so Box returns Nothing.
        Assert.Null(Box(Sub() form.mnuHilfeHTML.PerformClick()))
        Dim seite = Path.Combine(Path.GetTempPath(), "telrolia_wakeonlan_hilfe.html")
        Assert.Contains("<h1>PelvoNix - Dokumentation & Hilfe</h1>", File.ReadAllText(seite))
        ' The opener runs as a separate process, so the test waits for its output, then checks
        ' that it received the page's full path.
        Warte(Function() File.Exists(Path.Combine(ordner, "geoeffnet")))
        Assert.Equal(seite, File.ReadAllText(Path.Combine(ordner, "geoeffnet")).Trim())
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Info_OeffnetModalUndSchliesstMitOK()
        Dim form = StarteGeladen(A)
        Dim warModal = False
        Dim info = Modal(Sub() form.mnuInfoFenster.PerformClick(), "frmInfo",
                         Sub(f)
                             ' The check runs while the dialog is open, where Modal and Owner show
                             ' how it was shown.
                             warModal = f.Modal AndAlso f.Owner Is form
                             CType(f, frmInfo).btnOK.PerformClick()
                         End Sub)
        Assert.True(warModal)
        ' After OK the window must be disposed, not merely hidden.
        Assert.True(info.IsDisposed)
        Schliesse(form)
    End Sub

    <Fact>
    Public Sub Tray_MinimierenVersteckt_OeffnenZeigt_BeendenSchliesst()
        Dim form = StarteGeladen(A)
        form.WindowState = FormWindowState.Minimized
        ' The wait pumps the queue until the tray icon shows; the hidden form is checked only
        ' after that.
        Warte(Function() form.NotifyIcon1.Visible)
        Assert.False(form.Visible)
        ' The tray menu's open item shows the form again at Normal size and hides the icon.
        form.ÖffnenToolStripMenuItem.PerformClick()
        Assert.True(form.Visible)
        Assert.Equal(FormWindowState.Normal, form.WindowState)
        Assert.False(form.NotifyIcon1.Visible)

        form.WindowState = FormWindowState.Minimized
        Warte(Function() form.NotifyIcon1.Visible)
        ' A double-click on the icon must do the same; the handler is called directly with a
        ' two-click left-button event.
        Rufe(form, "NotifyIcon1_MouseDoubleClick", form.NotifyIcon1, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.True(form.Visible)
        Assert.False(form.NotifyIcon1.Visible)

        ' Beendet starts a fresh form of its own for each exit item, so this form is closed first;
        ' both the tray's exit item and the menu's must end the program.
        Schliesse(form)
        Beendet(Sub(f) f.BeendenToolStripMenuItem.PerformClick())
        Beendet(Sub(f) f.mnuBeenden.PerformClick())
    End Sub

    ''' <summary>
    ''' Runs a form as the main form, as the program does, and clicks the item from inside its loop. The
    ''' program has ended when Application.Run returns before the watchdog closes the form.
    ''' </summary>
    Private Sub Beendet(klick As Action(Of frmHaupt))
        Dim form = StarteGeladen(A)
        ' The refresh timer is stopped at once, so only the click timer and the watchdog tick
        ' inside Application.Run.
        Zeitgeber(form).Stop()
        Dim abgelaufen = False
        ' The click comes 100 ms into the loop, from inside the running message loop as in the
        ' program; the watchdog closes the form after 10 s if the click has not ended it.
        Dim klickUhr As New System.Windows.Forms.Timer With {.Interval = 100}
        Dim wachhund As New System.Windows.Forms.Timer With {.Interval = 10000}
        AddHandler klickUhr.Tick, Sub()
                                      klickUhr.Stop()
                                      klick(form)
                                  End Sub
        AddHandler wachhund.Tick, Sub()
                                      abgelaufen = True
                                      form.Close()
                                  End Sub
        klickUhr.Start()
        wachhund.Start()
        Application.Run(form)
        wachhund.Stop()
        ' abgelaufen is True only if the watchdog had to close the form, which means the exit item
        ' did not end the program.
        Assert.False(abgelaufen)
    End Sub
End Class
