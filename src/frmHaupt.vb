' Keeps a list of computers as "MAC | name" lines, wakes a chosen one with a Wake-on-LAN magic
' packet and shows each computer's reachability as a coloured dot in an owner-drawn list box.
' masterComputerListe is the complete list and the only source written to the text file in
' Documents, while lstComputers.Items shows the subset matching the search box; every add, delete,
' drag and scan must update both. computerStatusDict maps computer names to "ONLINE" or "OFFLINE"
' and is filled by single pings, the initial parallel check and the periodic timer pass, then read
' by DrawItem. On load the file is read; if it gives no entries, the local subnet is scanned
' first, and InitialerStatusCheckAsync then pings everyone and starts the refresh timer.
Option Explicit On
Option Strict Off
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.Net.NetworkInformation

Public Class frmHaupt

    ''' <summary>
    ''' Row index where the drag insertion line is drawn; -1 means no line is drawn. DragOver sets
    ''' it, and DragDrop and DragLeave reset it.
    ''' </summary>
    Private _dragInsertIndex As Integer = -1
    ''' <summary>
    ''' Full list in file order, including lines hidden by the search filter. It must be kept in
    ''' step with lstComputers.Items, which may hold only a filtered part of it.
    ''' </summary>
    Private masterComputerListe As New List(Of String)

    ''' <summary>
    ''' Keyed by the name part after the "|", not by the whole line, so two entries with the same
    ''' name share one status dot.
    ''' </summary>
    Private computerStatusDict As New Dictionary(Of String, String)
    ''' <summary>
    ''' A Windows Forms timer (it has Tick and Interval), so its handler runs on the UI thread. It
    ''' is started only by InitialerStatusCheckAsync and is stopped during each of its own passes.
    ''' </summary>
    WithEvents refreshTimer As New Timer()

    ''' <summary>
    ''' The list file sits in the user's Documents folder and holds one "MAC | name" entry per line.
    ''' </summary>
    Private ReadOnly dateiPfad As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "computer_liste.txt")

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Win32 IP Helper call that sends an ARP request. It returns 0 on success and fills pMacAddr
    ''' with up to DestMacLen bytes of the hardware address.
    ''' </summary>
    <DllImport("iphlpapi.dll", EntryPoint:="SendARP", ExactSpelling:=True)>
    Private Shared Function SendARP(ByVal DestIP As Integer, ByVal SrcIP As Integer,
                                    ByVal pMacAddr() As Byte, ByRef DestMacLen As Integer) As Integer
    End Function

    ''' <summary>
    ''' Tries SendARP first, then the arp command's output. It returns the all-zero MAC as a "not
    ''' found" marker, which ScanNetworkAsync checks for. Any failure in either step is swallowed so
    ''' the next step runs.
    ''' </summary>
    Private Function GetMacAddress(uebergebeneIpAdresse As String) As String
        Try
            Dim teile() As String = uebergebeneIpAdresse.Split("."c)
            ' Only dotted IPv4 text with four parts is handed to SendARP. Other input, or an octet
            ' over 255 (Convert.ToByte throws), falls through to the arp command.
            If teile.Length = 4 Then
                Dim b1 As Byte = Convert.ToByte(teile(0))
                Dim b2 As Byte = Convert.ToByte(teile(1))
                Dim b3 As Byte = Convert.ToByte(teile(2))
                Dim b4 As Byte = Convert.ToByte(teile(3))
                ' The four octets go into the array in text order, so the integer's memory bytes
                ' are in network byte order, which SendARP expects for its address argument.
                Dim ipAlsInt32 As Int32 = BitConverter.ToInt32(New Byte() {b1, b2, b3, b4}, 0)
                Dim mac(5) As Byte
                Dim macLen As Integer = mac.Length
                If SendARP(ipAlsInt32, 0, mac, macLen) = 0 Then
                    Dim macListe As New List(Of String)
                    For k = 0 To 5
                        macListe.Add(mac(k).ToString("X2"))
                    Next
                    Dim macStr As String = String.Join(":", macListe)
                    ' A successful call can still yield an all-zero address. That case is treated
                    ' as a miss so the arp fallback gets a chance.
                    If macStr <> "00:00:00:00:00:00" Then
                        Return macStr
                    End If
                End If
            End If
        Catch
        End Try

        Try
            ' Second attempt: parse the system arp table. This path also runs when iphlpapi.dll
            ' cannot be loaded, because the resulting exception is caught above.
            Using arpProzess As New Process()
                arpProzess.StartInfo.FileName = "arp"
                arpProzess.StartInfo.Arguments = "-a " & uebergebeneIpAdresse
                arpProzess.StartInfo.UseShellExecute = False
                arpProzess.StartInfo.RedirectStandardOutput = True
                arpProzess.StartInfo.CreateNoWindow = True

                arpProzess.Start()
                ' Standard output is read to the end before WaitForExit, so the child process
                ' cannot block on a full output pipe while this code waits for it to exit.
                Dim arpAusgabe As String = arpProzess.StandardOutput.ReadToEnd()
                arpProzess.WaitForExit()

                ' Matches six hex pairs separated by "-" or ":"; only the first match in the
                ' output is used. For example, "aa-bb-cc-dd-ee-ff" is returned as
                ' "AA:BB:CC:DD:EE:FF".
                Dim macRegex As String = "([0-9a-fA-F]{2}[-:]){5}[0-9a-fA-F]{2}"
                Dim regex As New Regex(macRegex)
                Dim match As Match = regex.Match(arpAusgabe)
                If match.Success Then
                    Return match.Value.ToUpper().Replace("-", ":")
                End If
            End Using
        Catch
        End Try
        Return "00:00:00:00:00:00"
    End Function

    ''' <summary>
    ''' Startup sequence: read the file, switch the list box to owner drawing so status dots appear,
    ''' then check status or scan. The 30-second interval is set here, but the timer only starts at
    ''' the end of InitialerStatusCheckAsync, so it stays stopped when neither the file nor the scan
    ''' gives any entry.
    ''' </summary>
    Private Async Sub frmHaupt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LadeComputerListe()
        lstComputers.DrawMode = DrawMode.OwnerDrawFixed
        lstComputers.ItemHeight = 22
        refreshTimer.Interval = 30000
        If lstComputers.Items.Count > 0 Then
            ' Starting from no selection means that the move to index 0 at the end of
            ' InitialerStatusCheckAsync is a real change. That raises SelectedIndexChanged, which
            ' fills the text boxes and pings the first entry.
            lstComputers.SelectedIndex = -1
            Await InitialerStatusCheckAsync()
        Else
            lblStatusText.Text = "Status: Liste leer - Initialer Netzwerk-Scan läuft..."
            lblStatusText.ForeColor = Color.Blue
            ' The scan adds the hosts it finds to both lists and saves the file. The status check
            ' then runs only if the scan found at least one host.
            Await ScanNetworkAsync()
            If lstComputers.Items.Count > 0 Then
                Await InitialerStatusCheckAsync()
            Else
                txtMacAddress.Clear()
                txtComputerName.Clear()
                lblStatusText.Text = "Status: Keine Einträge vorhanden"
                lblStatusText.ForeColor = Color.Gray
            End If
        End If
    End Sub

    Private Async Sub btnWakeUp_Click(sender As Object, e As EventArgs) Handles btnWakeUp.Click
        ' Separators and spaces are removed first, so "AA:BB:CC:DD:EE:FF", "AA-BB-CC-DD-EE-FF" and
        ' "AABBCCDDEEFF" all reach the 12-character check in the same form.
        Dim mac As String = txtMacAddress.Text.Replace(":", "").Replace("-", "").Replace(" ", "")
        Dim ziel As String = txtComputerName.Text.Trim()
        If mac.Length <> 12 Then
            MessageBox.Show("Bitte geben Sie eine gültige MAC-Adresse ein (12-stellig).", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If String.IsNullOrEmpty(ziel) Then
            MessageBox.Show("Bitte wählen oder geben Sie einen Computernamen an.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Try
            Dim macBytes(5) As Byte
            For i = 0 To 5
                ' Each pair of characters is parsed as hex. For example, i = 2 takes the
                ' characters at positions 4 and 5, so "CC" becomes 204. A non-hex character throws
                ' here, and the Catch below reports it.
                macBytes(i) = Byte.Parse(mac.Substring(i * 2, 2), Globalization.NumberStyles.HexNumber)
            Next
            ' Magic packet layout: 6 bytes of 0xFF followed by the MAC repeated 16 times, 6 + 16 ×
            ' 6 = 102 bytes, which is why the upper bound is 101.
            Dim magicPacket(101) As Byte
            For i = 0 To 5
                magicPacket(i) = 255
            Next
            For i = 0 To 15
                Array.Copy(macBytes, 0, magicPacket, 6 + (i * 6), 6)
            Next
            Using udpClient As New UdpClient()
                udpClient.EnableBroadcast = True
                Dim endpoint As New Net.IPEndPoint(Net.IPAddress.Broadcast, 9)
                udpClient.Send(magicPacket, magicPacket.Length, endpoint)
            End Using
            lblStatusText.Text = $"Status: Signal gesendet. Warte auf {ziel}..."
            lblStatusText.ForeColor = Color.Blue
            ' Continuous mode keeps pinging the name every few seconds until it answers or two
            ' minutes have passed. The label shows the countdown meanwhile.
            Await PruefeOnlineStatusAsync(ziel, True)
        Catch ex As Exception
            MessageBox.Show("Fehler beim Senden: " & ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on both selection change and click, so clicking the already selected row still
    ''' refreshes its status. It expects exactly "MAC | name"; any other line shape leaves the text
    ''' boxes and the label unchanged.
    ''' </summary>
    Private Async Sub AktualisiereAuswahlUndPing(sender As Object, e As EventArgs) Handles lstComputers.SelectedIndexChanged, lstComputers.Click
        If lstComputers.SelectedIndex >= 0 AndAlso lstComputers.SelectedItem IsNot Nothing Then
            Dim ausgewaehlteZeile = lstComputers.SelectedItem.ToString()
            If ausgewaehlteZeile.Contains("|") Then
                Dim teile() As String = ausgewaehlteZeile.Split("|"c)
                If teile.Length = 2 Then
                    Dim name As String = teile(1).Trim()
                    Dim mac As String = teile(0).Trim()
                    txtComputerName.Text = name
                    txtMacAddress.Text = mac
                    lblStatusText.Text = "Status: Prüfe " & name & "..."
                    lblStatusText.ForeColor = Color.Blue
                    ' Only one ping is sent here. Its result also updates computerStatusDict and
                    ' repaints that row's dot.
                    Await PruefeOnlineStatusAsync(name, False)
                End If
            End If
        End If
    End Sub

    Private Sub btnSaveComputer_Click(sender As Object, e As EventArgs) Handles btnSaveComputer.Click
        Dim name As String = txtComputerName.Text.Trim()
        Dim mac As String = txtMacAddress.Text.Trim()

        If name = "" OrElse mac = "" Then
            MessageBox.Show("Bitte geben Sie sowohl einen Namen als auch eine MAC-Adresse ein.", "Eingabe fehlt", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' This " | " format is the one that every parser in this form splits on: the MAC or IP
        ' before the bar, the name after it.
        Dim eintrag As String = $"{mac} | {name}"
        lstComputers.Items.Add(eintrag)
        masterComputerListe.Add(eintrag)

        txtComputerName.Clear()
        txtMacAddress.Clear()

        SpeichereComputerListe()

        SpeichereComputerListe()

        If lstComputers.Items.Count > 0 Then
            ' Resetting to -1 before 0 forces SelectedIndexChanged even when row 0 was already
            ' selected. This refills the text boxes that were just cleared and pings the first
            ' entry.
            lstComputers.SelectedIndex = -1
            lstComputers.SelectedIndex = 0
        Else
            txtMacAddress.Clear()
            txtComputerName.Clear()
            lblStatusText.Text = "Status: Keine Einträge vorhanden"
            lblStatusText.ForeColor = Color.Gray
        End If

    End Sub

    Private Sub btnDeleteComputer_Click(sender As Object, e As EventArgs) Handles btnDeleteComputer.Click

        If lstComputers.SelectedIndex <> -1 Then
            ' The text is captured before RemoveAt, because SelectedItem changes once the row is
            ' gone. List.Remove then deletes only the first master line with equal text.
            Dim zuLoeschendeZeile As String = lstComputers.SelectedItem.ToString()
            lstComputers.Items.RemoveAt(lstComputers.SelectedIndex)

            masterComputerListe.Remove(zuLoeschendeZeile)

            SpeichereComputerListe()

            If lstComputers.Items.Count > 0 Then
                ' After a delete, selection jumps to the first row, which triggers its ping. An
                ' empty list clears the inputs instead.
                lstComputers.SelectedIndex = 0
            Else
                txtMacAddress.Clear()
                txtComputerName.Clear()
                lblStatusText.Text = "Status: Keine Einträge vorhanden"
                lblStatusText.ForeColor = Color.Gray
            End If
        Else
            MessageBox.Show("Bitte wählen Sie zuerst einen Eintrag aus der Liste aus.", "Hinweis", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The file is written from masterComputerListe, so lines hidden by the search stay, and is
    ''' overwritten completely.
    ''' </summary>
    Private Sub SpeichereComputerListe()
        Try
            File.WriteAllLines(dateiPfad, masterComputerListe)
        Catch ex As Exception
            MessageBox.Show("Status: Fehler beim Speichern der Liste " & ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lines are kept exactly as stored in the file and are not checked for the "MAC | name" shape;
    ''' blank or whitespace-only lines are skipped. When the file does not exist, both lists are
    ''' left untouched.
    ''' </summary>
    Private Sub LadeComputerListe()
        Try
            If File.Exists(dateiPfad) Then
                Dim zeilen() As String = File.ReadAllLines(dateiPfad)
                lstComputers.Items.Clear()
                masterComputerListe.Clear()

                For Each zeile As String In zeilen
                    If zeile.Trim() <> "" Then
                        lstComputers.Items.Add(zeile)
                        masterComputerListe.Add(zeile)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Status: Fehler beim Laden der Liste " & ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuBeenden_Click(sender As Object, e As EventArgs) Handles mnuBeenden.Click
        Application.Exit()
    End Sub

    Private Sub mnuDrucken_Click(sender As Object, e As EventArgs) Handles mnuDrucken.Click
        ppdPreview.WindowState = FormWindowState.Maximized
        ppdPreview.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Prints only what the list box currently shows, so an active search filter also limits the
    ''' printout. It produces a single page: the loop stops before a row would cross the bottom
    ''' margin, and HasMorePages stays False.
    ''' </summary>
    Private Sub pdListe_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles pdListe.PrintPage

        Dim titelFont As New Font("Arial", 16, FontStyle.Bold)
        Dim textFont As New Font("Arial", 12, FontStyle.Regular)

        Dim linksRand As Single = e.MarginBounds.Left
        Dim oberesRand As Single = e.MarginBounds.Top
        Dim zeilenHoehe As Single = textFont.GetHeight(e.Graphics)

        e.Graphics.DrawString("PelvoNix - Computerliste", titelFont, Brushes.Black, linksRand, oberesRand)
        ' The title takes two text line heights, measured with the 12-point font, before the rule
        ' is drawn. One more line height follows before the first entry.
        oberesRand += (zeilenHoehe * 2)

        e.Graphics.DrawLine(Pens.Black, linksRand, oberesRand, e.MarginBounds.Right, oberesRand)
        oberesRand += zeilenHoehe
        If lstComputers.Items.Count = 0 Then
            e.Graphics.DrawString("Status: Keine Computer in der Liste vorhanden.", textFont, Brushes.Gray, linksRand, oberesRand)
        Else
            For Each item In lstComputers.Items
                e.Graphics.DrawString(item.ToString(), textFont, Brushes.Black, linksRand, oberesRand)
                oberesRand += zeilenHoehe
                If oberesRand + zeilenHoehe > e.MarginBounds.Bottom Then
                    Exit For
                End If
            Next
        End If
        e.HasMorePages = False

    End Sub

    Private Sub mnuInfo_Click(sender As Object, e As EventArgs) Handles mnuInfo.Click

    End Sub

    ''' <summary>
    ''' Each mouse press on a selected row starts a drag carrying that row's text. DragDrop later
    ''' reads it back as StringFormat and finds the row again by that text.
    ''' </summary>
    Private Sub lstComputers_MouseDown(sender As Object, e As MouseEventArgs) Handles lstComputers.MouseDown
        If lstComputers.SelectedItem IsNot Nothing Then
            lstComputers.DoDragDrop(lstComputers.SelectedItem.ToString(), DragDropEffects.Move)
        End If
    End Sub

    Private Sub lstComputers_DragOver(sender As Object, e As DragEventArgs) Handles lstComputers.DragOver
        e.Effect = DragDropEffects.Move

        ' Drag event coordinates are in screen space and must be converted before IndexFromPoint.
        ' A point below the last row counts as the last row.
        Dim punkt = lstComputers.PointToClient(New Point(e.X, e.Y))
        Dim indexUnterDerMaus As Integer = lstComputers.IndexFromPoint(punkt)

        If indexUnterDerMaus = ListBox.NoMatches Then
            indexUnterDerMaus = lstComputers.Items.Count - 1
        End If

        ' The list is repainted only when the hovered row changes, not on every DragOver event,
        ' which fire continuously while the mouse moves.
        If _dragInsertIndex <> indexUnterDerMaus Then
            _dragInsertIndex = indexUnterDerMaus
            Me.lstComputers.Invalidate()
        End If
    End Sub

    Private Sub lstComputers_DragDrop(sender As Object, e As DragEventArgs) Handles lstComputers.DragDrop
        Dim punkt = lstComputers.PointToClient(New Point(e.X, e.Y))
        ' The target index is taken before the dragged row is removed. For example, with rows
        ' A,B,C,D,E, dragging B onto D (index 3) removes B, giving A,C,D,E, and inserting at 3
        ' gives A,C,D,B,E.
        Dim zielIndex As Integer = lstComputers.IndexFromPoint(punkt)

        If zielIndex = ListBox.NoMatches Then
            zielIndex = lstComputers.Items.Count - 1
        End If

        Dim daten As String = e.Data.GetData(DataFormats.StringFormat)

        If Not String.IsNullOrEmpty(daten) Then
            lstComputers.Items.Remove(daten)
            lstComputers.Items.Insert(zielIndex, daten)
            ' In the master list the line moves in front of the visible line now after it, or to
            ' the end, so lines hidden by the search stay.
            masterComputerListe.Remove(daten)
            If zielIndex + 1 < lstComputers.Items.Count Then
                ' Example with master A,B,C,D and the filter showing A,C,D: dragging D onto A
                ' gives visible D,A,C. D is removed from master, the next visible line A has
                ' master index 0, so master becomes D,A,B,C.
                masterComputerListe.Insert(masterComputerListe.IndexOf(lstComputers.Items(zielIndex + 1).ToString()), daten)
            Else
                masterComputerListe.Add(daten)
            End If

            File.WriteAllLines(dateiPfad, masterComputerListe)
            lstComputers.SelectedIndex = zielIndex
            ' The handler is also called directly because setting SelectedIndex to the index that
            ' is already selected raises no SelectedIndexChanged. This ensures the text boxes and
            ' the status update after every drop.
            AktualisiereAuswahlUndPing(lstComputers, EventArgs.Empty)

        End If

        _dragInsertIndex = -1
        lstComputers.Invalidate()
    End Sub

    ''' <summary>
    ''' Each row is drawn as a status dot followed by the line text. The dot colour comes from
    ''' computerStatusDict by computer name, and names with no entry, or any other status string,
    ''' stay gray.
    ''' </summary>
    Private Sub lstComputers_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstComputers.DrawItem
        If e.Index < 0 OrElse e.Index >= lstComputers.Items.Count Then Exit Sub
        e.DrawBackground()
        Dim textZeile As String = lstComputers.Items(e.Index).ToString()
        Dim computerName As String = ""
        If textZeile.Contains("|") Then
            computerName = textZeile.Split("|"c)(1).Trim()
        End If
        Dim aktuellerStatus As String = ""
        Dim statusFarbe As Color = Color.Gray
        If computerStatusDict.ContainsKey(computerName) Then
            aktuellerStatus = computerStatusDict(computerName)
            Select Case aktuellerStatus
                Case "ONLINE" : statusFarbe = Color.LimeGreen
                Case "OFFLINE" : statusFarbe = Color.Crimson
                Case "PRÜFE" : statusFarbe = Color.DodgerBlue
            End Select
        End If
        Using farbPinsel As New SolidBrush(statusFarbe)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The 10-pixel dot is centred vertically. With the 22-pixel item height, (22 − 10) \ 2
            ' puts it 6 pixels below the row top, and it starts 6 pixels from the left edge.
            e.Graphics.FillEllipse(farbPinsel, e.Bounds.X + 6, e.Bounds.Y + (e.Bounds.Height - 10) \ 2, 10, 10)
        End Using
        ' Selected rows use white text so it stays readable on the selection background painted by
        ' DrawBackground.
        Dim textFarbe As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, Color.White, e.ForeColor)
        Using textPinsel As New SolidBrush(textFarbe)
            Dim format As New StringFormat With {.LineAlignment = StringAlignment.Center}
            Dim textRechteck As New Rectangle(e.Bounds.X + 24, e.Bounds.Y, e.Bounds.Width - 24, e.Bounds.Height)
            e.Graphics.DrawString(textZeile, e.Font, textPinsel, textRechteck, format)
        End Using
        ' The insertion line goes on the top edge when the cursor is in the upper half of the row
        ' under it, and on the bottom edge otherwise. Cursor.Position is in screen coordinates,
        ' hence the conversion.
        If _dragInsertIndex = e.Index Then
            Using stift As New Pen(Color.FromArgb(255, 0, 86, 179), 2.0F)
                Dim punkt As Point = lstComputers.PointToClient(Cursor.Position)
                Dim zeilenRechteck As Rectangle = lstComputers.GetItemRectangle(e.Index)
                If punkt.Y < (zeilenRechteck.Top + (zeilenRechteck.Height / 2)) Then
                    e.Graphics.DrawLine(stift, e.Bounds.Left, e.Bounds.Top, e.Bounds.Right, e.Bounds.Top)
                Else
                    e.Graphics.DrawLine(stift, e.Bounds.Left, e.Bounds.Bottom, e.Bounds.Right, e.Bounds.Bottom)
                End If
            End Using
        End If
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Leaving the list during a drag removes the insertion line. The repaint is skipped when no
    ''' line was shown.
    ''' </summary>
    Private Sub lstComputers_DragLeave(sender As Object, e As EventArgs) Handles lstComputers.DragLeave
        If _dragInsertIndex <> -1 Then
            _dragInsertIndex = -1
            lstComputers.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Minimizing hides the window and its taskbar button and shows the tray icon with a two-second
    ''' balloon. The timer keeps running, so status checks continue in the background.
    ''' </summary>
    Private Sub frmHaupt_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
            Me.Hide()
            NotifyIcon1.Visible = True
            NotifyIcon1.ShowBalloonTip(2000, "PelvoNix", "Das Tool läuft im Hintergrund weiter.", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' The state is restored before Show: under Mono, showing a window that is still minimized
        ' can leave it hidden.
        Me.WindowState = FormWindowState.Normal
        Me.Show()
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click
        Application.Exit()
    End Sub
    Private Sub ÖffnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ÖffnenToolStripMenuItem.Click
        ' The state is restored before Show: under Mono, showing a window that is still minimized
        ' can leave it hidden.
        Me.WindowState = FormWindowState.Normal
        Me.Show()
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
    End Sub
    Private Function GetLocalSubnet() As String
        Try
            Dim hostName As String = System.Net.Dns.GetHostName()
            Dim meineIps() As System.Net.IPAddress = System.Net.Dns.GetHostEntry(hostName).AddressList
            For Each ipAdresse In meineIps
                If ipAdresse.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork AndAlso
                   Not System.Net.IPAddress.IsLoopback(ipAdresse) Then
                    Dim ipString As String = ipAdresse.ToString()
                    Dim letztePunktPosition As Integer = ipString.LastIndexOf("."c)
                    If letztePunktPosition > 0 Then
                        Return ipString.Substring(0, letztePunktPosition + 1)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("Fehler bei der automatischen Netzwerk-Ermittlung: " & ex.Message, "Netzwerkfehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return "192.168.0."
    End Function

    ''' <summary>
    ''' Resets the inputs for a new entry. Nothing is added to the list until the save button is
    ''' pressed.
    ''' </summary>
    Private Sub btnNeu_Click(sender As Object, e As EventArgs) Handles btnNeu.Click
        txtComputerName.Clear()
        txtMacAddress.Clear()
        txtComputerName.PlaceholderText = "z.B. Hardwarename"
        txtMacAddress.PlaceholderText = "z.B. 002d10ab5c"
        lblStatusText.Text = "Status: Unbekannt"
        lblStatusText.ForeColor = Color.Gray
        txtComputerName.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds the help page on each call, overwriting the same temp file, and opens it with the
    ''' system's default handler. The page states the 30-second refresh, 2-minute wake timeout and
    ''' 3-second retry, so its text must change if those values in the code change.
    ''' </summary>
    Private Sub mnuHilfeHTML_Click(sender As Object, e As EventArgs) Handles mnuHilfeHTML.Click
        Dim htmlPfad As String = Path.Combine(Path.GetTempPath(), "telrolia_wakeonlan_hilfe.html")
        Try
            Dim html As New System.Text.StringBuilder
            html.AppendLine("<!DOCTYPE html>")
            html.AppendLine("<html lang='de'>")
            html.AppendLine("<head>")
            html.AppendLine("    <meta charset='UTF-8'>")
            html.AppendLine("    <title>PelvoNix - Hilfe & Anleitung</title>")
            html.AppendLine("    <style>")
            html.AppendLine("        body { font-family: Arial, sans-serif; margin: 40px; line-height: 1.6; color: #333; background-color: #f9f9f9; }")
            html.AppendLine("        h1 { color: #0056b3; border-bottom: 2px solid #0056b3; padding-bottom: 10px; }")
            html.AppendLine("        h2 { color: #2c3e50; margin-top: 30px; }")
            html.AppendLine("        .status-green { color: green; font-weight: bold; }")
            html.AppendLine("        .status-red { color: red; font-weight: bold; }")
            html.AppendLine("        .status-blue { color: blue; font-weight: bold; }")
            html.AppendLine("        .card { background: white; padding: 20px; border-radius: 5px; box-shadow: 0 2px 5px rgba(0,0,0,0.1); margin-bottom: 20px; }")
            html.AppendLine("        a { color: #0056b3; text-decoration: none; font-weight: bold; }")
            html.AppendLine("        a:hover { text-decoration: underline; }")
            html.AppendLine("    </style>")
            html.AppendLine("</head>")
            html.AppendLine("<body>")
            html.AppendLine("    <h1>PelvoNix - Dokumentation & Hilfe</h1>")
            html.AppendLine("    <p>Willkommen in der Online-Hilfe des Tools. Hier finden Sie alle Funktionen kurz erklärt. Meine Webseite finden Sie unter <a href='https://www.beispielwerkstatt.example' target='_blank'>www.beispielwerkstatt.example</a></p>")
            html.AppendLine("    ")
            html.AppendLine("    <div class='card'>")
            html.AppendLine("        <h2>1. Visuelle Status-Lampen in der Liste</h2>")
            html.AppendLine("        <ul>")
            html.AppendLine("            <li><span class='status-green'>🟢 Grün (ONLINE):</span> Der Computer läuft und antwortet im Netzwerk.</li>")
            html.AppendLine("            <li><span class='status-red'>🔴 Rot (OFFLINE):</span> Der Computer ist ausgeschaltet oder blockiert Pings.</li>")
            html.AppendLine("            <li><span class='status-blue'>🔵 Blau (PRÜFE):</span> Der Status wird gerade ermittelt.</li>")
            html.AppendLine("        </ul>")
            html.AppendLine("        <p>Die Liste aktualisiert sich alle 30 Sekunden vollautomatisch im Hintergrund.</p>")
            html.AppendLine("    </div>")
            html.AppendLine("    ")
            html.AppendLine("    <div class='card'>")
            html.AppendLine("        <h2>2. Computer aus der Ferne wecken (Wake-on-LAN)</h2>")
            html.AppendLine("        <p>Wählen Sie den gewünschten Computer in der Liste aus und klicken Sie auf <strong>&quot;Computer wecken&quot;</strong>. Das Tool sendet ein Magic Packet (UDP-Port 9). Danach startet ein 2-Minuten-Countdown in der Statusleiste, während das Tool im 3-Sekunden-Takt prüft, ob das Gerät online geht.</p>")
            html.AppendLine("    </div>")
            html.AppendLine("    ")
            html.AppendLine("    <div class='card'>")
            html.AppendLine("        <h2>3. Liste sortieren (Drag-and-Drop)</h2>")
            html.AppendLine("        <p>Sie können die Einträge in der Liste ganz einfach mit gedrückter linker Maustaste verschieben, um die Reihenfolge nach Ihren Wünschen anzupassen. Die neue Sortierung wird sofort dauerhaft in Ihren Dokumenten gespeichert.</p>")
            html.AppendLine("    </div>")
            html.AppendLine("    <div class='card'>")
            html.AppendLine("        <h2>4. Suchfeld für Computername</h2>")
            html.AppendLine("        <p>In dem Suchfeld können sie einfach nach Namen suchen die dann in der Liste gesucht und separiert werden.</p>")
            html.AppendLine("    </div>")
            html.AppendLine("    <div class='card'>")
            html.AppendLine("        <h2>5. Speicherdatei</h2>")
            html.AppendLine("        <p>Die gespeicherte Datenliste finden sie im Dokumentenordner ihres Computer als Computer_Liste.txt. Sie kann mit jeden Editor eingesehen und verändert werden</p>")
            html.AppendLine("    </div>")
            html.AppendLine("</body>")
            html.AppendLine("</html>")
            File.WriteAllText(htmlPfad, html.ToString(), Encoding.UTF8)
            Dim prozessInfo As New ProcessStartInfo With {
            .FileName = htmlPfad,
            .UseShellExecute = True
        }
            ' Mono on Linux does not hand a document to its opener itself, so xdg-open is named there.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                prozessInfo.Arguments = $"""{htmlPfad}"""
                prozessInfo.FileName = "xdg-open"
            End If
            Process.Start(prozessInfo)
        Catch ex As Exception
            MessageBox.Show("Die Hilfeseite konnte nicht geöffnet werden: " & ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuInfoFenster_Click(sender As Object, e As EventArgs) Handles mnuInfoFenster.Click
        ' The info dialog is modal and disposed as soon as it closes.
        Using infoFenster As New frmInfo()
            infoFenster.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Reformats the MAC box as the user types: only hex digits are kept, at most 12, uppercased,
    ''' with a colon after every second digit. The handler detaches itself first, because setting
    ''' Text would otherwise re-enter this method.
    ''' </summary>
    Private Sub txtMacAddress_TextChanged(sender As Object, e As EventArgs) Handles txtMacAddress.TextChanged
        RemoveHandler txtMacAddress.TextChanged, AddressOf txtMacAddress_TextChanged

        Dim alteMarkerPosition As Integer = txtMacAddress.SelectionStart
        Dim alteLaenge As Integer = txtMacAddress.Text.Length
        Dim rohzeichen As String = Regex.Replace(txtMacAddress.Text, "[^a-fA-F0-9]", "")
        If rohzeichen.Length > 12 Then
            rohzeichen = rohzeichen.Substring(0, 12)
        End If
        Dim neuerText As New StringBuilder()
        For i = 0 To rohzeichen.Length - 1
            neuerText.Append(rohzeichen(i))
            ' A colon follows every second digit except at the end, so "aabbc" becomes "AA:BB:C"
            ' and not "AA:BB:C:".
            If (i + 1) Mod 2 = 0 AndAlso (i + 1) < rohzeichen.Length Then
                neuerText.Append(":")
            End If
        Next

        txtMacAddress.Text = neuerText.ToString().ToUpper()
        Dim laengenDifferenz As Integer = txtMacAddress.Text.Length - alteLaenge
        ' The caret shifts by how much the text grew or shrank. For example, typing "c" after
        ' "AA:BB" gives 6 characters with the caret at 6; the result "AA:BB:C" has 7, so the caret
        ' moves to 7. Positions out of range fall back to the end.
        Dim neueMarkerPosition As Integer = alteMarkerPosition + laengenDifferenz

        If neueMarkerPosition >= 0 AndAlso neueMarkerPosition <= txtMacAddress.Text.Length Then
            txtMacAddress.SelectionStart = neueMarkerPosition
        Else
            txtMacAddress.SelectionStart = txtMacAddress.Text.Length
        End If

        AddHandler txtMacAddress.TextChanged, AddressOf txtMacAddress_TextChanged
    End Sub

    ''' <summary>
    ''' Rebuilds the visible list from the master list on every keystroke. The match is a
    ''' case-insensitive substring search over the whole line, so MAC text matches as well as names,
    ''' and an empty search shows every entry.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Dim suchBegriff As String = txtSearch.Text.Trim().ToLower()

        ' The selection is cleared before the rebuild. The move to index 0 afterwards then fires
        ' SelectedIndexChanged and pings the first match.
        lstComputers.SelectedIndex = -1

        lstComputers.Items.Clear()

        For Each eintrag As String In masterComputerListe
            If String.IsNullOrEmpty(suchBegriff) OrElse eintrag.ToLower().Contains(suchBegriff) Then
                lstComputers.Items.Add(eintrag)
            End If
        Next

        If lstComputers.Items.Count > 0 Then

            lstComputers.SelectedIndex = 0
        Else

            txtComputerName.Clear()
            txtMacAddress.Clear()
            lblStatusText.Text = "Status: Kein Suchergebnis"
            lblStatusText.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub frmHaupt_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        Using stift As New Pen(Color.Black, 1)
            ' Fixed pixel coordinates; the line does not follow the form's width when it is
            ' resized.
            e.Graphics.DrawLine(stift, 1, 25, 395, 25)
        End Using
    End Sub

    ''' <summary>
    ''' With fortlaufendPruefen False, one ping with a 1-second timeout is sent. With True, the loop
    ''' repeats until a reply arrives or 120 seconds have passed since the start. Successful and
    ''' failed replies update computerStatusDict, but an exception only changes the label.
    ''' </summary>
    Private Async Function PruefeOnlineStatusAsync(computerName As String, Optional fortlaufendPruefen As Boolean = False) As Task
        Dim antwortErhalten As Boolean = False
        Dim stoppuhr As New Stopwatch()
        stoppuhr.Start()

        Using ping As New Net.NetworkInformation.Ping()
            Do

                Try
                    Dim antwort = Await ping.SendPingAsync(computerName, 1000)

                    If antwort.Status = Net.NetworkInformation.IPStatus.Success Then

                        lblStatusText.Text = "Status: ONLINE"
                        lblStatusText.ForeColor = Color.Green
                        antwortErhalten = True
                        computerStatusDict(computerName) = "ONLINE"
                        lstComputers.Invalidate()
                    Else

                        lblStatusText.Text = "Status: OFFLINE"
                        lblStatusText.ForeColor = Color.Red
                        computerStatusDict(computerName) = "OFFLINE"
                        lstComputers.Invalidate()
                    End If
                Catch
                    lblStatusText.Text = "Status: OFFLINE (Nicht erreichbar)"
                    lblStatusText.ForeColor = Color.Blue
                End Try

                Dim zeitLimit As Integer = 120
                ' The limit is checked after each ping, so the timeout message can appear up to
                ' one ping timeout after the 120 seconds. A reply ends the loop with "ONLINE" left
                ' on the label.
                If fortlaufendPruefen AndAlso Not antwortErhalten Then
                    If stoppuhr.ElapsedMilliseconds > zeitLimit * 1000 Then
                        lblStatusText.Text = $"Status: {computerName} reagiert nicht (Timeout 2 Min.)"
                        lblStatusText.ForeColor = Color.Blue
                        Exit Do
                    Else

                        ' Elapsed seconds are rounded to the nearest whole number. For example,
                        ' 47.6 s rounds to 48, so the label shows 72s. Each cycle is a ping of up
                        ' to 1 s plus a 3 s wait.
                        Dim restZeit As Integer = zeitLimit - Convert.ToInt32(stoppuhr.Elapsed.TotalSeconds)
                        lblStatusText.Text = $"Status: Warte auf {computerName}... ({restZeit}s)"
                        lblStatusText.ForeColor = Color.Blue

                        Await Task.Delay(3000)
                    End If
                End If
            Loop While fortlaufendPruefen AndAlso Not antwortErhalten
        End Using
        stoppuhr.Stop()
    End Function


    ''' <summary>
    ''' Pings hosts .1 to .254 of the local prefix all at once, then handles the replies one by one
    ''' on the calling context. Responding hosts not yet in the master list by MAC (or by IP when no
    ''' MAC was found) are added to both lists, and the file is saved once at the end.
    ''' </summary>
    Private Async Function ScanNetworkAsync() As Task
        Dim startSubnet As String = GetLocalSubnet()
        If String.IsNullOrEmpty(startSubnet) Then
            lblStatusText.Text = "Status: Netzwerk-Scan abgebrochen kein Subnetz ermittelt."
            lblStatusText.ForeColor = Color.Blue
            Exit Function
        End If

        Dim taskListe As New List(Of Task(Of Tuple(Of Net.NetworkInformation.PingReply, Net.NetworkInformation.Ping, String)))
        For i As Integer = 1 To 254
            Dim zielIp As String = startSubnet & i
            ' Each address gets its own Ping object, because one Ping instance cannot run a second
            ' asynchronous request while one is still pending. Each object travels with its result
            ' so it can be disposed later.
            Dim ping As New Net.NetworkInformation.Ping()

            Dim pingAufgabe = ping.SendPingAsync(zielIp, 800).ContinueWith(
            Function(t As Task(Of Net.NetworkInformation.PingReply))
                ' A faulted ping gives no reply, so that host counts as silent.
                Return Tuple.Create(If(t.IsFaulted, Nothing, t.Result), ping, zielIp)
            End Function)
            taskListe.Add(pingAufgabe)
        Next

        ' WhenAll waits for all 254 continuations. Because faulted pings were turned into Nothing
        ' replies, a single failing address does not fault the whole wait.
        Dim ergebnisse As Tuple(Of Net.NetworkInformation.PingReply, Net.NetworkInformation.Ping, String)() = Await Task.WhenAll(taskListe)

        For Each ergebnis In ergebnisse
            Dim antwort As Net.NetworkInformation.PingReply = ergebnis.Item1
            Dim pingObjekt As Net.NetworkInformation.Ping = ergebnis.Item2
            Dim gefundenerIp As String = ergebnis.Item3

            Try
                If antwort IsNot Nothing AndAlso antwort.Status = Net.NetworkInformation.IPStatus.Success Then
                    Dim cleanName As String = "Status:Unbekannt"

                    Try
                        ' Reverse DNS and the MAC lookup run synchronously, one responding host at
                        ' a time. Only the part of the host name before the first dot is kept.
                        Dim hostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(gefundenerIp)
                        If Not String.IsNullOrEmpty(hostEntry.HostName) Then
                            cleanName = hostEntry.HostName.Split("."c)(0)
                        End If
                    Catch
                        cleanName = "Gerät-" & gefundenerIp.Split("."c)(3)
                    End Try

                    Dim echteMacAdresse As String = GetMacAddress(gefundenerIp)

                    If echteMacAdresse = "00:00:00:00:00:00" OrElse String.IsNullOrEmpty(echteMacAdresse) Then
                        ' Without a MAC, the IP address fills the first field. This keeps the
                        ' entry in the "X | name" shape, and duplicate checks then compare against
                        ' that IP.
                        echteMacAdresse = gefundenerIp
                    End If
                    Dim finalerEintrag As String = $"{echteMacAdresse} | {cleanName}"

                    Dim istSchonInListe As Boolean = False
                    For Each item In masterComputerListe
                        ' The duplicate check runs against the master list, so hosts hidden by the
                        ' current search are not added again.
                        If item.Split("|"c)(0).Trim() = echteMacAdresse Then
                            istSchonInListe = True
                            Exit For
                        End If
                    Next

                    If Not istSchonInListe Then
                        lstComputers.Items.Add(finalerEintrag)
                        masterComputerListe.Add(finalerEintrag)
                    End If

                End If
            Finally

                ' The Finally disposes every scan Ping, including those whose ping failed or whose
                ' reply was not a success.
                pingObjekt.Dispose()
            End Try

        Next

        SpeichereComputerListe()
    End Function

    Private Async Sub btnNetzwerk_Click(sender As Object, e As EventArgs) Handles btnNetzwerk.Click
        If MessageBox.Show("Möchten Sie das gesamte Netzwerk jetzt manuell neu einlesen?", "Netzwerk neu einlesen",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The button stays disabled until the scan finishes, so two scans cannot add entries
            ' at the same time.
            btnNetzwerk.Enabled = False
            lblStatusText.Text = "Status: Manueller Scan läuft..."
            lblStatusText.ForeColor = Color.Blue

            Await ScanNetworkAsync()

            lblStatusText.Text = "Status: Manueller Scan abgeschlossen."
            lblStatusText.ForeColor = Color.Blue
            btnNetzwerk.Enabled = True
        End If
    End Sub

    Private Async Sub refreshTimer_Tick(sender As Object, e As EventArgs) Handles refreshTimer.Tick
        ' The timer is stopped for the whole awaited pass so ticks cannot overlap. The 30-second
        ' interval therefore counts from the end of one pass to the start of the next.
        refreshTimer.Stop()
        ' The visible rows are copied first, because the search box or a drag can change
        ' lstComputers.Items while this method is paused at an Await. Only the currently visible
        ' entries are refreshed.
        Dim listeKopie As New List(Of String)
        For Each item In lstComputers.Items
            listeKopie.Add(item.ToString())
        Next
        Dim pingObjekt As New Ping()
        Try
            For Each zeile In listeKopie
                If Not zeile.Contains("|") Then Continue For
                Dim computerName As String = zeile.Split("|"c)(1).Trim()
                Try
                    ' Pings run one after another on a single Ping object with a 500 ms timeout.
                    ' The list repaints after each one, so dots change progressively; a thrown
                    ' ping counts as OFFLINE.
                    Dim antwort = Await pingObjekt.SendPingAsync(computerName, 500)
                    If antwort IsNot Nothing AndAlso antwort.Status = Net.NetworkInformation.IPStatus.Success Then
                        computerStatusDict(computerName) = "ONLINE"
                    Else
                        computerStatusDict(computerName) = "OFFLINE"
                    End If
                Catch
                    computerStatusDict(computerName) = "OFFLINE"
                End Try
                lstComputers.Invalidate()
            Next
        Finally
            pingObjekt.Dispose()
        End Try
        refreshTimer.Start()
    End Sub

    ''' <summary>
    ''' Pings every visible name in parallel, with one Ping per name and an 800 ms timeout. When all
    ''' have finished, it records each result, selects the first row (which triggers its own ping)
    ''' and starts the refresh timer.
    ''' </summary>
    Private Async Function InitialerStatusCheckAsync() As Task
        lblStatusText.Text = "Status: Suche im Netzwerk läuft... Bitte warten..."
        lblStatusText.ForeColor = Color.Orange

        Dim computerNamen As New List(Of String)
        For Each item In lstComputers.Items
            Dim text As String = item.ToString()
            If text.Contains("|") Then
                computerNamen.Add(text.Split("|"c)(1).Trim())
            End If
        Next

        Dim aufgabenListe As New List(Of Task(Of Tuple(Of PingReply, Ping, String)))

        For Each computerName In computerNamen
            Dim threadPing As New Ping()
            ' Exceptions are caught inside each task and turned into a Nothing reply, so WhenAll
            ' never faults and a Nothing reply is recorded as OFFLINE.
            Dim aufgabe = Task.Run(Async Function()
                                       Dim antwort As PingReply = Nothing
                                       Try
                                           antwort = Await threadPing.SendPingAsync(computerName, 800)
                                       Catch
                                       End Try
                                       Return Tuple.Create(antwort, threadPing, computerName)
                                   End Function)
            aufgabenListe.Add(aufgabe)
        Next

        Dim ergebnisse = Await Task.WhenAll(aufgabenListe)

        ' The dictionary is written only here, after the Await has resumed on the calling context,
        ' so the pool threads running the pings never touch it. With duplicate names, the last
        ' result written wins.
        For Each erg In ergebnisse
            Dim antwort As PingReply = erg.Item1
            Dim threadPing As Ping = erg.Item2
            Dim origName As String = erg.Item3

            Try
                If antwort IsNot Nothing AndAlso antwort.Status = Net.NetworkInformation.IPStatus.Success Then
                    computerStatusDict(origName) = "ONLINE"
                Else
                    computerStatusDict(origName) = "OFFLINE"
                End If
            Catch
                computerStatusDict(origName) = "OFFLINE"
            Finally
                threadPing.Dispose()
            End Try
        Next
        lstComputers.Invalidate()

        If lstComputers.Items.Count > 0 Then
            lstComputers.SelectedIndex = 0
        End If

        refreshTimer.Start()
    End Function
End Class
