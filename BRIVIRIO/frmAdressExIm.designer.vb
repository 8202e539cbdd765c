<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdressExIm
    Inherits DevExpress.XtraEditors.XtraForm

    'Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdressExIm))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.btnCSpeichern = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCTesten = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCDBoeffnen = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.txtCPasswort = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.txtCUser = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.txtCDatenbank = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.cbCTyp = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtCServer = New DevExpress.XtraEditors.TextEdit()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.icbFFirma = New DevExpress.XtraEditors.ImageComboBoxEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.btnFSpeichern = New DevExpress.XtraEditors.SimpleButton()
        Me.btnFTesten = New DevExpress.XtraEditors.SimpleButton()
        Me.btnFDBoeffnen = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.txtFPasswort = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.txtFUser = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.txtFDatenbank = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbFTyp = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.txtFServer = New DevExpress.XtraEditors.TextEdit()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStart = New DevExpress.XtraEditors.SimpleButton()
        Me.lblStatus2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblStatus1 = New DevExpress.XtraEditors.LabelControl()
        Me.pbStatus = New DevExpress.XtraEditors.ProgressBarControl()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.txtCPasswort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCDatenbank.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbCTyp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.icbFFirma.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFPasswort.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFDatenbank.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFTyp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.pbStatus.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.Controls.Add(Me.GroupControl3)
        Me.GroupControl1.Controls.Add(Me.GroupControl2)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupControl1.Location = New System.Drawing.Point(0, 71)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(772, 313)
        Me.GroupControl1.TabIndex = 1
        Me.GroupControl1.Text = "Datenbank-Zugangsdaten"
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.btnCSpeichern)
        Me.GroupControl3.Controls.Add(Me.btnCTesten)
        Me.GroupControl3.Controls.Add(Me.btnCDBoeffnen)
        Me.GroupControl3.Controls.Add(Me.LabelControl7)
        Me.GroupControl3.Controls.Add(Me.txtCPasswort)
        Me.GroupControl3.Controls.Add(Me.LabelControl8)
        Me.GroupControl3.Controls.Add(Me.txtCUser)
        Me.GroupControl3.Controls.Add(Me.LabelControl9)
        Me.GroupControl3.Controls.Add(Me.txtCDatenbank)
        Me.GroupControl3.Controls.Add(Me.LabelControl10)
        Me.GroupControl3.Controls.Add(Me.LabelControl11)
        Me.GroupControl3.Controls.Add(Me.cbCTyp)
        Me.GroupControl3.Controls.Add(Me.txtCServer)
        Me.GroupControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl3.Location = New System.Drawing.Point(384, 27)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(386, 284)
        Me.GroupControl3.TabIndex = 1
        Me.GroupControl3.Text = "CRM/WWS-Datenbank"
        '
        'btnCSpeichern
        '
        Me.btnCSpeichern.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCSpeichern.Appearance.Options.UseFont = True
        Me.btnCSpeichern.Image = CType(resources.GetObject("btnCSpeichern.Image"), System.Drawing.Image)
        Me.btnCSpeichern.Location = New System.Drawing.Point(260, 218)
        Me.btnCSpeichern.Name = "btnCSpeichern"
        Me.btnCSpeichern.Size = New System.Drawing.Size(100, 50)
        Me.btnCSpeichern.TabIndex = 12
        Me.btnCSpeichern.Text = "Speichern"
        '
        'btnCTesten
        '
        Me.btnCTesten.Image = CType(resources.GetObject("btnCTesten.Image"), System.Drawing.Image)
        Me.btnCTesten.Location = New System.Drawing.Point(108, 218)
        Me.btnCTesten.Name = "btnCTesten"
        Me.btnCTesten.Size = New System.Drawing.Size(100, 50)
        Me.btnCTesten.TabIndex = 11
        Me.btnCTesten.Text = "Testen"
        '
        'btnCDBoeffnen
        '
        Me.btnCDBoeffnen.Location = New System.Drawing.Point(335, 92)
        Me.btnCDBoeffnen.Name = "btnCDBoeffnen"
        Me.btnCDBoeffnen.Size = New System.Drawing.Size(25, 20)
        Me.btnCDBoeffnen.TabIndex = 6
        Me.btnCDBoeffnen.Text = "..."
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(25, 145)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl7.TabIndex = 9
        Me.LabelControl7.Text = "DB-Kennwort:"
        '
        'txtCPasswort
        '
        Me.txtCPasswort.Location = New System.Drawing.Point(108, 142)
        Me.txtCPasswort.Name = "txtCPasswort"
        Me.txtCPasswort.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCPasswort.Size = New System.Drawing.Size(252, 20)
        Me.txtCPasswort.TabIndex = 10
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(25, 120)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(64, 13)
        Me.LabelControl8.TabIndex = 7
        Me.LabelControl8.Text = "DB-Benutzer:"
        '
        'txtCUser
        '
        Me.txtCUser.Location = New System.Drawing.Point(108, 117)
        Me.txtCUser.Name = "txtCUser"
        Me.txtCUser.Size = New System.Drawing.Size(252, 20)
        Me.txtCUser.TabIndex = 8
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(25, 95)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl9.TabIndex = 4
        Me.LabelControl9.Text = "Datenbank:"
        '
        'txtCDatenbank
        '
        Me.txtCDatenbank.Location = New System.Drawing.Point(108, 92)
        Me.txtCDatenbank.Name = "txtCDatenbank"
        Me.txtCDatenbank.Size = New System.Drawing.Size(220, 20)
        Me.txtCDatenbank.TabIndex = 5
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(25, 70)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl10.TabIndex = 2
        Me.LabelControl10.Text = "Servername:"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(25, 45)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(39, 13)
        Me.LabelControl11.TabIndex = 0
        Me.LabelControl11.Text = "DB-Typ:"
        '
        'cbCTyp
        '
        Me.cbCTyp.EditValue = "Microsoft SQL Server"
        Me.cbCTyp.Location = New System.Drawing.Point(108, 42)
        Me.cbCTyp.Name = "cbCTyp"
        Me.cbCTyp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbCTyp.Properties.Items.AddRange(New Object() {"Microsoft SQL Server", "Microsoft Access"})
        Me.cbCTyp.Size = New System.Drawing.Size(252, 20)
        Me.cbCTyp.TabIndex = 1
        '
        'txtCServer
        '
        Me.txtCServer.Location = New System.Drawing.Point(108, 67)
        Me.txtCServer.Name = "txtCServer"
        Me.txtCServer.Size = New System.Drawing.Size(252, 20)
        Me.txtCServer.TabIndex = 3
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.LabelControl13)
        Me.GroupControl2.Controls.Add(Me.icbFFirma)
        Me.GroupControl2.Controls.Add(Me.LabelControl12)
        Me.GroupControl2.Controls.Add(Me.btnFSpeichern)
        Me.GroupControl2.Controls.Add(Me.btnFTesten)
        Me.GroupControl2.Controls.Add(Me.btnFDBoeffnen)
        Me.GroupControl2.Controls.Add(Me.LabelControl6)
        Me.GroupControl2.Controls.Add(Me.txtFPasswort)
        Me.GroupControl2.Controls.Add(Me.LabelControl5)
        Me.GroupControl2.Controls.Add(Me.txtFUser)
        Me.GroupControl2.Controls.Add(Me.LabelControl4)
        Me.GroupControl2.Controls.Add(Me.txtFDatenbank)
        Me.GroupControl2.Controls.Add(Me.LabelControl3)
        Me.GroupControl2.Controls.Add(Me.LabelControl2)
        Me.GroupControl2.Controls.Add(Me.cbFTyp)
        Me.GroupControl2.Controls.Add(Me.txtFServer)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupControl2.Location = New System.Drawing.Point(2, 27)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(382, 284)
        Me.GroupControl2.TabIndex = 0
        Me.GroupControl2.Text = "FIBAU-Datenbank"
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(103, 190)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(229, 13)
        Me.LabelControl13.TabIndex = 13
        Me.LabelControl13.Text = "(Auswahl wird nach Verbindungstest verfügbar)"
        '
        'icbFFirma
        '
        Me.icbFFirma.Enabled = False
        Me.icbFFirma.Location = New System.Drawing.Point(103, 167)
        Me.icbFFirma.Name = "icbFFirma"
        Me.icbFFirma.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.icbFFirma.Size = New System.Drawing.Size(252, 20)
        Me.icbFFirma.TabIndex = 12
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(20, 170)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl12.TabIndex = 11
        Me.LabelControl12.Text = "Firma:"
        '
        'btnFSpeichern
        '
        Me.btnFSpeichern.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFSpeichern.Appearance.Options.UseFont = True
        Me.btnFSpeichern.Image = CType(resources.GetObject("btnFSpeichern.Image"), System.Drawing.Image)
        Me.btnFSpeichern.Location = New System.Drawing.Point(255, 218)
        Me.btnFSpeichern.Name = "btnFSpeichern"
        Me.btnFSpeichern.Size = New System.Drawing.Size(100, 50)
        Me.btnFSpeichern.TabIndex = 15
        Me.btnFSpeichern.Text = "Speichern"
        '
        'btnFTesten
        '
        Me.btnFTesten.Image = CType(resources.GetObject("btnFTesten.Image"), System.Drawing.Image)
        Me.btnFTesten.Location = New System.Drawing.Point(103, 218)
        Me.btnFTesten.Name = "btnFTesten"
        Me.btnFTesten.Size = New System.Drawing.Size(100, 50)
        Me.btnFTesten.TabIndex = 14
        Me.btnFTesten.Text = "Testen"
        '
        'btnFDBoeffnen
        '
        Me.btnFDBoeffnen.Location = New System.Drawing.Point(330, 92)
        Me.btnFDBoeffnen.Name = "btnFDBoeffnen"
        Me.btnFDBoeffnen.Size = New System.Drawing.Size(25, 20)
        Me.btnFDBoeffnen.TabIndex = 6
        Me.btnFDBoeffnen.Text = "..."
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(20, 145)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl6.TabIndex = 9
        Me.LabelControl6.Text = "DB-Kennwort:"
        '
        'txtFPasswort
        '
        Me.txtFPasswort.Location = New System.Drawing.Point(103, 142)
        Me.txtFPasswort.Name = "txtFPasswort"
        Me.txtFPasswort.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFPasswort.Size = New System.Drawing.Size(252, 20)
        Me.txtFPasswort.TabIndex = 10
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(20, 120)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(64, 13)
        Me.LabelControl5.TabIndex = 7
        Me.LabelControl5.Text = "DB-Benutzer:"
        '
        'txtFUser
        '
        Me.txtFUser.Location = New System.Drawing.Point(103, 117)
        Me.txtFUser.Name = "txtFUser"
        Me.txtFUser.Size = New System.Drawing.Size(252, 20)
        Me.txtFUser.TabIndex = 8
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(20, 95)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl4.TabIndex = 4
        Me.LabelControl4.Text = "Datenbank:"
        '
        'txtFDatenbank
        '
        Me.txtFDatenbank.Location = New System.Drawing.Point(103, 92)
        Me.txtFDatenbank.Name = "txtFDatenbank"
        Me.txtFDatenbank.Size = New System.Drawing.Size(220, 20)
        Me.txtFDatenbank.TabIndex = 5
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(20, 70)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Servername:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(20, 45)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(39, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "DB-Typ:"
        '
        'cbFTyp
        '
        Me.cbFTyp.EditValue = "Microsoft SQL Server"
        Me.cbFTyp.Location = New System.Drawing.Point(103, 42)
        Me.cbFTyp.Name = "cbFTyp"
        Me.cbFTyp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbFTyp.Properties.Items.AddRange(New Object() {"Microsoft SQL Server", "Microsoft Access"})
        Me.cbFTyp.Size = New System.Drawing.Size(252, 20)
        Me.cbFTyp.TabIndex = 1
        '
        'txtFServer
        '
        Me.txtFServer.Location = New System.Drawing.Point(103, 67)
        Me.txtFServer.Name = "txtFServer"
        Me.txtFServer.Size = New System.Drawing.Size(252, 20)
        Me.txtFServer.TabIndex = 3
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(772, 71)
        Me.PanelControl1.TabIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl1.Location = New System.Drawing.Point(12, 13)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(447, 39)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Achtung: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese Funktion übernimmt nur die nötigsten Daten in die WWS-Datenb" & _
    "ank." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sie sollte nicht ausgeführt " & _
    "werden, wenn mit dem WWS regulär gearbeitet wird."
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.btnClose)
        Me.PanelControl2.Controls.Add(Me.btnStart)
        Me.PanelControl2.Controls.Add(Me.lblStatus2)
        Me.PanelControl2.Controls.Add(Me.lblStatus1)
        Me.PanelControl2.Controls.Add(Me.pbStatus)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 384)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(772, 129)
        Me.PanelControl2.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(644, 43)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 50)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Schließen"
        '
        'btnStart
        '
        Me.btnStart.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Appearance.ForeColor = System.Drawing.Color.Green
        Me.btnStart.Appearance.Options.UseFont = True
        Me.btnStart.Appearance.Options.UseForeColor = True
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.Location = New System.Drawing.Point(492, 43)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(100, 50)
        Me.btnStart.TabIndex = 3
        Me.btnStart.Text = "Start"
        '
        'lblStatus2
        '
        Me.lblStatus2.Location = New System.Drawing.Point(38, 90)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(12, 13)
        Me.lblStatus2.TabIndex = 2
        Me.lblStatus2.Text = "---"
        '
        'lblStatus1
        '
        Me.lblStatus1.Location = New System.Drawing.Point(38, 19)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(147, 13)
        Me.lblStatus1.TabIndex = 0
        Me.lblStatus1.Text = "Keine Datenbankverbindung..."
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(38, 50)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Properties.ShowTitle = True
        Me.pbStatus.Size = New System.Drawing.Size(438, 34)
        Me.pbStatus.TabIndex = 1
        '
        'frmAdressExIm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 513)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.PanelControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(780, 540)
        Me.Name = "frmAdressExIm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Adress-Export-Import"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.txtCPasswort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCDatenbank.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbCTyp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        CType(Me.icbFFirma.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFPasswort.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFDatenbank.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFTyp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.pbStatus.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnCSpeichern As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCTesten As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCDBoeffnen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtCPasswort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtCUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtCDatenbank As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbCTyp As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtCServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnFSpeichern As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFTesten As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFDBoeffnen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFPasswort As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFDatenbank As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbFTyp As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtFServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblStatus2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblStatus1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pbStatus As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents icbFFirma As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
End Class
