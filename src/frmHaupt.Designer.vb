<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHaupt
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHaupt))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMacAddress = New HinweisTextBox()
        Me.btnWakeUp = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtComputerName = New HinweisTextBox()
        Me.btnSaveComputer = New System.Windows.Forms.Button()
        Me.lstComputers = New System.Windows.Forms.ListBox()
        Me.btnDeleteComputer = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuDatei = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrucken = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBeenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHilfeHTML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfoFenster = New System.Windows.Forms.ToolStripMenuItem()
        Me.pdListe = New System.Drawing.Printing.PrintDocument()
        Me.ppdPreview = New System.Windows.Forms.PrintPreviewDialog()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnNeu = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatusText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PictStartNetzwerk = New System.Windows.Forms.PictureBox()
        Me.btnNetzwerk = New System.Windows.Forms.Button()
        Me.txtSearch = New HinweisTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictStartNetzwerk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "MAC Adresse:"
        '
        'txtMacAddress
        '
        Me.txtMacAddress.Location = New System.Drawing.Point(124, 66)
        Me.txtMacAddress.Name = "txtMacAddress"
        Me.txtMacAddress.PlaceholderText = "Beispiel: 002dab103d"
        Me.txtMacAddress.Size = New System.Drawing.Size(178, 23)
        Me.txtMacAddress.TabIndex = 1
        '
        'btnWakeUp
        '
        Me.btnWakeUp.AccessibleRole = System.Windows.Forms.AccessibleRole.Grip
        Me.btnWakeUp.Location = New System.Drawing.Point(124, 95)
        Me.btnWakeUp.Name = "btnWakeUp"
        Me.btnWakeUp.Size = New System.Drawing.Size(178, 23)
        Me.btnWakeUp.TabIndex = 2
        Me.btnWakeUp.Text = "&Computer wecken"
        Me.btnWakeUp.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Computername:"
        '
        'txtComputerName
        '
        Me.txtComputerName.Location = New System.Drawing.Point(124, 36)
        Me.txtComputerName.Name = "txtComputerName"
        Me.txtComputerName.PlaceholderText = "Hardwarename..."
        Me.txtComputerName.Size = New System.Drawing.Size(178, 23)
        Me.txtComputerName.TabIndex = 0
        '
        'btnSaveComputer
        '
        Me.btnSaveComputer.Location = New System.Drawing.Point(212, 270)
        Me.btnSaveComputer.Name = "btnSaveComputer"
        Me.btnSaveComputer.Size = New System.Drawing.Size(83, 23)
        Me.btnSaveComputer.TabIndex = 6
        Me.btnSaveComputer.Text = "&Hinzufügen"
        Me.btnSaveComputer.UseVisualStyleBackColor = True
        '
        'lstComputers
        '
        Me.lstComputers.AllowDrop = True
        Me.lstComputers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstComputers.FormattingEnabled = True
        Me.lstComputers.ItemHeight = 15
        Me.lstComputers.Location = New System.Drawing.Point(124, 170)
        Me.lstComputers.Name = "lstComputers"
        Me.lstComputers.Size = New System.Drawing.Size(260, 94)
        Me.lstComputers.TabIndex = 6
        '
        'btnDeleteComputer
        '
        Me.btnDeleteComputer.Location = New System.Drawing.Point(301, 270)
        Me.btnDeleteComputer.Name = "btnDeleteComputer"
        Me.btnDeleteComputer.Size = New System.Drawing.Size(83, 23)
        Me.btnDeleteComputer.TabIndex = 7
        Me.btnDeleteComputer.Text = "&Löschen"
        Me.btnDeleteComputer.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 170)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 15)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Computer im Netz"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDatei, Me.mnuInfo})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(397, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuDatei
        '
        Me.mnuDatei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDrucken, Me.mnuBeenden})
        Me.mnuDatei.Name = "mnuDatei"
        Me.mnuDatei.Size = New System.Drawing.Size(46, 20)
        Me.mnuDatei.Text = "&Datei"
        '
        'mnuDrucken
        '
        Me.mnuDrucken.Name = "mnuDrucken"
        Me.mnuDrucken.Size = New System.Drawing.Size(120, 22)
        Me.mnuDrucken.Text = "D&rucken"
        '
        'mnuBeenden
        '
        Me.mnuBeenden.Name = "mnuBeenden"
        Me.mnuBeenden.Size = New System.Drawing.Size(120, 22)
        Me.mnuBeenden.Text = "&Beenden"
        '
        'mnuInfo
        '
        Me.mnuInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHilfeHTML, Me.mnuInfoFenster})
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Size = New System.Drawing.Size(40, 20)
        Me.mnuInfo.Text = "&Info"
        '
        'mnuHilfeHTML
        '
        Me.mnuHilfeHTML.Name = "mnuHilfeHTML"
        Me.mnuHilfeHTML.Size = New System.Drawing.Size(200, 22)
        Me.mnuHilfeHTML.Text = "&Hilfe (Anleitung)"
        '
        'mnuInfoFenster
        '
        Me.mnuInfoFenster.Name = "mnuInfoFenster"
        Me.mnuInfoFenster.Size = New System.Drawing.Size(200, 22)
        Me.mnuInfoFenster.Text = "Über dieses &Tool (Autor)"
        '
        'ppdPreview
        '
        Me.ppdPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ppdPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ppdPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.ppdPreview.Document = Me.pdListe
        Me.ppdPreview.Enabled = True
        Me.ppdPreview.Icon = CType(resources.GetObject("ppdPreview.Icon"), System.Drawing.Icon)
        Me.ppdPreview.Name = "ppdPreview"
        Me.ppdPreview.Visible = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "PelvoNix"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ÖffnenToolStripMenuItem, Me.BeendenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(121, 48)
        '
        'ÖffnenToolStripMenuItem
        '
        Me.ÖffnenToolStripMenuItem.Name = "ÖffnenToolStripMenuItem"
        Me.ÖffnenToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.ÖffnenToolStripMenuItem.Text = "Öffnen"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'btnNeu
        '
        Me.btnNeu.Location = New System.Drawing.Point(124, 270)
        Me.btnNeu.Name = "btnNeu"
        Me.btnNeu.Size = New System.Drawing.Size(83, 23)
        Me.btnNeu.TabIndex = 5
        Me.btnNeu.Text = "&Neueintrag"
        Me.btnNeu.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatusText})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 310)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(397, 22)
        Me.StatusStrip1.TabIndex = 14
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatusText
        '
        Me.lblStatusText.Name = "lblStatusText"
        Me.lblStatusText.Size = New System.Drawing.Size(144, 17)
        Me.lblStatusText.Text = "Netzwerkping: Unbekannt"
        '
        'PictStartNetzwerk
        '
        Me.PictStartNetzwerk.Image = CType(resources.GetObject("PictStartNetzwerk.Image"), System.Drawing.Image)
        Me.PictStartNetzwerk.Location = New System.Drawing.Point(15, 188)
        Me.PictStartNetzwerk.Name = "PictStartNetzwerk"
        Me.PictStartNetzwerk.Size = New System.Drawing.Size(100, 76)
        Me.PictStartNetzwerk.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictStartNetzwerk.TabIndex = 15
        Me.PictStartNetzwerk.TabStop = False
        '
        'btnNetzwerk
        '
        Me.btnNetzwerk.Location = New System.Drawing.Point(15, 270)
        Me.btnNetzwerk.Name = "btnNetzwerk"
        Me.btnNetzwerk.Size = New System.Drawing.Size(102, 23)
        Me.btnNetzwerk.TabIndex = 4
        Me.btnNetzwerk.Text = "Durch&suchen"
        Me.btnNetzwerk.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(124, 141)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.PlaceholderText = "Computer suchen..."
        Me.txtSearch.Size = New System.Drawing.Size(178, 23)
        Me.txtSearch.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 141)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 15)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "In Liste suchen:"
        '
        'frmHaupt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 332)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.btnNetzwerk)
        Me.Controls.Add(Me.PictStartNetzwerk)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnNeu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnDeleteComputer)
        Me.Controls.Add(Me.lstComputers)
        Me.Controls.Add(Me.btnSaveComputer)
        Me.Controls.Add(Me.txtComputerName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnWakeUp)
        Me.Controls.Add(Me.txtMacAddress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmHaupt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PelvoNix"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictStartNetzwerk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtMacAddress As HinweisTextBox
    Friend WithEvents btnWakeUp As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txtComputerName As HinweisTextBox
    Friend WithEvents btnSaveComputer As Button
    Friend WithEvents lstComputers As ListBox
    Friend WithEvents btnDeleteComputer As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuDatei As ToolStripMenuItem
    Friend WithEvents mnuInfo As ToolStripMenuItem
    Friend WithEvents mnuDrucken As ToolStripMenuItem
    Friend WithEvents mnuBeenden As ToolStripMenuItem
    Friend WithEvents pdListe As Printing.PrintDocument
    Friend WithEvents ppdPreview As PrintPreviewDialog
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ÖffnenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnNeu As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatusText As ToolStripStatusLabel
    Friend WithEvents PictStartNetzwerk As PictureBox
    Friend WithEvents btnNetzwerk As Button
    Friend WithEvents mnuHilfeHTML As ToolStripMenuItem
    Friend WithEvents mnuInfoFenster As ToolStripMenuItem
    Friend WithEvents txtSearch As HinweisTextBox
    Friend WithEvents Label4 As Label
End Class
