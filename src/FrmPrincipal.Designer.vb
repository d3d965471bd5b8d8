Partial Class FrmPrincipal
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents OleDbConnection1 As System.Data.OleDb.OleDbConnection
	Friend WithEvents ChkBackup As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents OpenFileBD As System.Windows.Forms.OpenFileDialog
	Friend WithEvents TxtCaminhoBanco As System.Windows.Forms.TextBox
	Friend WithEvents BtAtualizar As System.Windows.Forms.Button
	Friend WithEvents BtSelBanco As System.Windows.Forms.Button
	Friend WithEvents BtFechar As System.Windows.Forms.Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.TxtCaminhoBanco = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.BtSelBanco = New System.Windows.Forms.Button()
		Me.BtFechar = New System.Windows.Forms.Button()
		Me.BtAtualizar = New System.Windows.Forms.Button()
		Me.OpenFileBD = New System.Windows.Forms.OpenFileDialog()
		Me.ChkBackup = New System.Windows.Forms.CheckBox()
		Me.OleDbConnection1 = New System.Data.OleDb.OleDbConnection()
		Me.SuspendLayout()
		'
		'TxtCaminhoBanco
		'
		Me.TxtCaminhoBanco.Location = New System.Drawing.Point(8, 24)
		Me.TxtCaminhoBanco.Name = "TxtCaminhoBanco"
		Me.TxtCaminhoBanco.Size = New System.Drawing.Size(350, 20)
		Me.TxtCaminhoBanco.TabIndex = 0
		Me.TxtCaminhoBanco.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(160, 16)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Selecionar Banco de Dados:"
		'
		'BtSelBanco
		'
		Me.BtSelBanco.Location = New System.Drawing.Point(368, 24)
		Me.BtSelBanco.Name = "BtSelBanco"
		Me.BtSelBanco.Size = New System.Drawing.Size(40, 20)
		Me.BtSelBanco.TabIndex = 2
		Me.BtSelBanco.Text = "..."
		'
		'BtFechar
		'
		Me.BtFechar.Location = New System.Drawing.Point(328, 96)
		Me.BtFechar.Name = "BtFechar"
		Me.BtFechar.Size = New System.Drawing.Size(80, 24)
		Me.BtFechar.TabIndex = 3
		Me.BtFechar.Text = "Fechar"
		'
		'BtAtualizar
		'
		Me.BtAtualizar.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.BtAtualizar.Location = New System.Drawing.Point(240, 96)
		Me.BtAtualizar.Name = "BtAtualizar"
		Me.BtAtualizar.Size = New System.Drawing.Size(80, 24)
		Me.BtAtualizar.TabIndex = 4
		Me.BtAtualizar.Text = "Atualizar"
		'
		'OpenFileBD
		'
		Me.OpenFileBD.FileName = "base.mdb"
		Me.OpenFileBD.Filter = "Microsoft Access File(*.mdb)|*.mdb"
		'
		'ChkBackup
		'
		Me.ChkBackup.Location = New System.Drawing.Point(8, 48)
		Me.ChkBackup.Name = "ChkBackup"
		Me.ChkBackup.Size = New System.Drawing.Size(176, 24)
		Me.ChkBackup.TabIndex = 7
		Me.ChkBackup.Text = "Manter Backup do Banco"
		'
		'OleDbConnection1
		'
		Me.OleDbConnection1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Password="""";User ID=Admin;Data Source=C:\ZALLAVIO20" & _
		"04\oem\QC\Dados\Mdb\BASE.mdb;Mode=ReadWrite|Share Deny None;Extended Properties="""";Je" & _
		"t OLEDB:System database="""";Jet OLEDB:Registry Path="""";Jet OLEDB:Database Password=""""" & _
		";Jet OLEDB:Engine Type=5;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Global Partial " & _
		"Bulk Ops=2;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:New Database Password="""";J" & _
		"et OLEDB:Create System Database=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:D" & _
		"on't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;J" & _
		"et OLEDB:SFP=False"
		'
		'FrmPrincipal
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(418, 127)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ChkBackup, Me.BtAtualizar, Me.BtFechar, Me.BtSelBanco, Me.Label1, Me.TxtCaminhoBanco})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "FrmPrincipal"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)

	End Sub

End Class
