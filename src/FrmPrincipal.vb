''' <summary>
''' Main window of the tool. One button lets the user pick a database file and copies its path into
''' the text box. Another ends the whole application at once. Loading the form sets the title to the
''' product name and version.
''' </summary>
Public Class FrmPrincipal

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#Region "Eventos"

	Private Sub BtSelBanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSelBanco.Click
		If OpenFileBD.ShowDialog = DialogResult.OK Then
			TxtCaminhoBanco.Text = OpenFileBD.FileName
		End If
	End Sub

	Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFechar.Click
		End
	End Sub

	Private Sub BtAtualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAtualizar.Click

	End Sub

	Private Sub FrmPrincipal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Text = Application.ProductName & " - " & "Versão: " & Application.ProductVersion
	End Sub

#End Region

#Region "Propriedades"


#End Region

End Class
