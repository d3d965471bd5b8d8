''' <summary>
''' Runs the built program as a user does, in text mode and in the window, on databases made here.
''' </summary>
Public Class PrincipalTests

	<Fact>
	Public Sub TextModeCreatesTheTablesInAnEmptyDatabase()
		Dim StrDb As String = Path.Combine(NewDir(), "base.mdb")
		File.WriteAllBytes(StrDb, {})
		Run(StrDb)
		Assert.Equal("BDCABO|CABO_KEY|Char(6)" & vbLf & "BDCABO|CABO_BLINDADO|Char(1)" & vbLf & "BDCABO|CABO_KEY_TAG|Char(6)" & vbLf &
			"BDCFORMA|CABO_KEY|Char(6)" & vbLf & "BDCFORMA|WIRE_KEY|Char(6)" & vbLf & "BDCFORMA|WIRE_QTD|Char(10)" & vbLf & "BDCFORMA|WIRE_DESCR|Char(255)" & vbLf &
			"BDCMENUS|CMENU_NIVEL|Char(6)" & vbLf & "BDCMENUS|CMENU_KEY|Char(6)" & vbLf & "BDCMENUS|CMENU_DESCR|Char(80)",
			Sqlite(StrDb, "select m.name, p.name, p.type from sqlite_master m, pragma_table_info(m.name) p order by m.name, p.cid"))
	End Sub

	<Fact>
	Public Sub TextModeWithBackupKeepsTheRowsOfOldTables()
		Dim StrDir As String = NewDir()
		Dim StrDb As String = Path.Combine(StrDir, "base.mdb")
		Sqlite(StrDb, "create table BDCABO (CABO_KEY Char(6), CABO_BLINDADO Char(1), CABO_QTD Integer); insert into BDCABO values ('A1', 'S', 3), ('B2', 'N', 4);" &
			"create table BDCFORMA (CABO_KEY Char(6), WIRE_KEY Char(6), WIRE_QTD Char(10)); insert into BDCFORMA values ('A1', 'W1', '3'), ('B2', 'W2', '4')")
		Dim ArrOld As Byte() = File.ReadAllBytes(StrDb)

		Run(StrDb & " -b")
		Assert.Equal("A1|S|3|-1" & vbLf & "B2|N|4|-1" & vbLf & "A1|W1|3||text" & vbLf & "B2|W2|4||text" & vbLf & "BDCMENUS",
			Sqlite(StrDb, "select * from BDCABO; select *, typeof(WIRE_DESCR) from BDCFORMA; select name from sqlite_master where name = 'BDCMENUS'"))
		Assert.Equal(ArrOld, File.ReadAllBytes(Path.Combine(StrDir, "base.bck")))

		Dim StrSecond As String = Run(StrDb)
		Assert.DoesNotContain("Atualizando", StrSecond)
		Assert.DoesNotContain("Criando", StrSecond)
	End Sub

	<Fact>
	Public Sub AFailedRebuildLeavesTheTableWithItsRows()
		Dim StrDb As String = Path.Combine(NewDir(), "base.mdb")
		' The create fails on the column name, after the drop.
		Sqlite(StrDb, "create table BDCABO (CABO_KEY Char(6), [CABO-COR] Char(6)); insert into BDCABO values ('A1', 'AZUL'), ('B2', 'VERDE')")
		Answer(Sub() UpdateDB(StrDb))
		Assert.Equal("A1|AZUL" & vbLf & "B2|VERDE", Sqlite(StrDb, "select * from BDCABO"))
	End Sub

	<Fact>
	Public Sub APathThatDoesNotExistOpensTheWindow()
		Dim StrDb As String = Path.Combine(NewDir(), "nada.mdb")
		Dim ObjProcess As Process = Start(StrDb)
		Try
			Assert.EndsWith("Caminho Inválido", ObjProcess.StandardOutput.ReadLine)
			Assert.False(ObjProcess.WaitForExit(2000))
		Finally
			ObjProcess.Kill()
		End Try

		' Confirmed with the box still empty and the backup asked for, the window changes nothing.
		Console.SetIn(New StringReader(""))
		Answer(Sub() Principal.Main({StrDb, "-b"}))
		Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(StrDb)))
	End Sub

	<Fact>
	Public Sub AtualizarEndsTheWindowWithOK()
		Dim ObjForm As New FrmPrincipal
		' Closing after the click ends the dialog with Cancel if the click did not end it.
		AddHandler ObjForm.Shown, Sub()
			CType(ObjForm.Controls("BtAtualizar"), Button).PerformClick()
			ObjForm.Close()
		End Sub
		Assert.Equal(DialogResult.OK, ObjForm.ShowDialog)
		Assert.Equal("SistemaManutBancoQCPro - Versão: 1.0.0", ObjForm.Text)
	End Sub

	''' <summary>Runs the action, clicking Atualizar in the main window and closing each message box.</summary>
	Shared Sub Answer(ByVal pAction As Action)
		Dim ObjIdle As EventHandler = Sub()
			For Each ObjForm As Form In Application.OpenForms.Cast(Of Form).ToArray
				If TypeOf ObjForm Is FrmPrincipal Then
					CType(ObjForm, FrmPrincipal).BtAtualizar.PerformClick()
				ElseIf ObjForm.Visible Then
					ObjForm.Close()
				End If
			Next
		End Sub
		AddHandler Application.Idle, ObjIdle
		Try
			pAction()
		Finally
			RemoveHandler Application.Idle, ObjIdle
		End Try
	End Sub

	Shared Function NewDir() As String
		NewDir = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
		Directory.CreateDirectory(NewDir)
	End Function

	''' <summary>Starts the program with the given arguments, its input closed.</summary>
	Shared Function Start(ByVal pStrArgs As String) As Process
		Dim ObjInfo As New ProcessStartInfo("mono", """" & GetType(ClsR_Banco).Assembly.Location & """ " & pStrArgs)
		ObjInfo.UseShellExecute = False
		ObjInfo.RedirectStandardInput = True
		ObjInfo.RedirectStandardOutput = True
		ObjInfo.StandardOutputEncoding = Text.Encoding.UTF8
		ObjInfo.EnvironmentVariables("LANG") = "C.UTF-8"
		Start = Process.Start(ObjInfo)
		Start.StandardInput.Close()
	End Function

	''' <summary>Runs the program in text mode and returns what it prints; a message box would wait for a click, so it is ended after a minute.</summary>
	Shared Function Run(ByVal pStrArgs As String) As String
		Dim ObjProcess As Process = Start(pStrArgs)
		If Not ObjProcess.WaitForExit(60000) Then ObjProcess.Kill()
		Return ObjProcess.StandardOutput.ReadToEnd
	End Function

	''' <summary>Runs the sqlite3 command on the file and returns what it prints.</summary>
	Shared Function Sqlite(ByVal pStrDb As String, ByVal pStrSql As String) As String
		Dim ObjInfo As New ProcessStartInfo("sqlite3", """" & pStrDb & """ """ & pStrSql & """")
		ObjInfo.UseShellExecute = False
		ObjInfo.RedirectStandardOutput = True
		Using ObjProcess As Process = Process.Start(ObjInfo)
			Return ObjProcess.StandardOutput.ReadToEnd.Trim
		End Using
	End Function

End Class
