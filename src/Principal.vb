Module Principal
    'Variável global com o mode de execução, texto ou visual
    Public IntRunMode As ShowMode

    ''' <summary>
    ''' Modo de execução do utilitário
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ShowMode
        ''' <summary>
        ''' Modo console, usado para automação via arquivo bat
        ''' </summary>
        ''' <remarks></remarks>
        TextMode = 0
        ''' <summary>
        ''' Modo de janela do windows
        ''' </summary>
        ''' <remarks></remarks>
        VisualMode = 1
    End Enum

    ''' <summary>
    ''' Rotina do inicio do programa, a execução é determinada pela linha de
    ''' comando:
    '''     -v - Exibição visual
    '''     -b - Gerar backup
    ''' </summary>
    ''' <param name="CmdArgs">Parâmetros da linha de comando</param>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Sub Main(ByVal CmdArgs() As String)
        IntRunMode = ShowMode.TextMode
        Dim BoolBackup As Boolean
        Dim StrDBPath As String
        Dim StrMsgErro As String

        If CmdArgs.Length = 0 Then
            IntRunMode = ShowMode.VisualMode
        Else
            ' The first argument is always the database path. Switches are read only from the
            ' second argument on, and unknown ones are ignored.
            StrDBPath = CmdArgs(0)
            BoolBackup = False
            For i As Integer = 1 To CmdArgs.Length - 1
                Select Case CmdArgs(i)
                    Case "-v"
                        IntRunMode = ShowMode.VisualMode
                    Case "-b"
                        BoolBackup = True
                End Select
            Next

            'Caminho deve ser válido
            If Dir(StrDBPath, FileAttribute.Archive) = "" Then
                'Se for modo tela, mostra a mensagem
                IntRunMode = ShowMode.VisualMode
                ' A path that does not exist forces the window so the user can pick another. The
                ' box starts empty and the error is printed.
                StrDBPath = ""
                StrMsgErro = "Caminho Inválido"
            End If
        End If

        'Mostrar nome do software e informações de versão
        Console.Write(System.Windows.Forms.Application.ProductName & " - Versão: " & System.Windows.Forms.Application.ProductVersion)

        If IntRunMode = ShowMode.VisualMode Then
            Dim clsLocAtuDB As New FrmPrincipal
            'Passa as informações da linha de comando
            If BoolBackup Then clsLocAtuDB.ChkBackup.Checked = True
            clsLocAtuDB.TxtCaminhoBanco.Text = StrDBPath
            Console.WriteLine(StrMsgErro)

            'Se a caixa de diálogo terminou com sucesso, pega o caminho do banco
            ' A blank path, or one that names no file, changes nothing, neither backup nor update.
            If clsLocAtuDB.ShowDialog = Windows.Forms.DialogResult.OK AndAlso IO.File.Exists(clsLocAtuDB.TxtCaminhoBanco.Text) Then
                StrDBPath = clsLocAtuDB.TxtCaminhoBanco.Text
                ' The backup is taken before UpdateDB, so the copy holds the database as it was
                ' before any change.
                If clsLocAtuDB.ChkBackup.Checked Then MakeBackup(StrDBPath)
                UpdateDB(StrDBPath)
            End If
        Else
            ' In text mode the path is known to exist, because an invalid one switched to visual
            ' mode above.
            If BoolBackup Then MakeBackup(StrDBPath)
            UpdateDB(StrDBPath)
        End If
        ' Waits for Enter in both modes, so the console stays open after the messages.
        Console.ReadLine()
    End Sub

    ''' <summary>
    ''' Realiza as melhorias no Banco de Dados
    ''' </summary>
    ''' <param name="pStrPathDB">Caminho completo do banco</param>
    ''' <remarks></remarks>
    Public Sub UpdateDB(ByVal pStrPathDB As String)
        ' A blank path skips every change.
        If pStrPathDB.Trim <> "" Then
            Dim clsACC As New ClsR_Banco(pStrPathDB)

            Dim LstFields As Collection
            Dim fieldA As ClsR_Field

            'Tabela BDCABO, recebeu novo campo, o CABO_KEY_TAG
            LstFields = New Collection
            ' An existing table only gains the missing column, and the other columns are left
            ' untouched.
            If clsACC.ThereIsTable("BDCABO") Then
                If Not clsACC.ThereIsField("BDCABO", "CABO_KEY_TAG") Then
                    fieldA = New ClsR_Field("CABO_KEY_TAG", 6, ClsR_Field.Types.Text)
                    fieldA.Value = "-1"
                    LstFields.Add(fieldA)
                    Console.WriteLine("Atualizando a tabela BDCABO...")
                    clsACC.UpdateTable("BDCABO", LstFields)
                End If
            Else
                fieldA = New ClsR_Field("CABO_KEY", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("CABO_BLINDADO", 1, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("CABO_KEY_TAG", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                Console.WriteLine("Criando a tabela BDCABO...")
                clsACC.CreateTable("BDCABO", LstFields)
            End If

            'Tabela BDCFORMA recebeu 1 novo campo
            LstFields = New Collection
            If clsACC.ThereIsTable("BDCFORMA") Then
                If Not clsACC.ThereIsField("BDCFORMA", "WIRE_DESCR") Then
                    fieldA = New ClsR_Field("WIRE_DESCR", 255, ClsR_Field.Types.Text)
                    fieldA.Value = ""
                    LstFields.Add(fieldA)
                    Console.WriteLine("Atualizando a tabela BDCFORMA...")
                    clsACC.UpdateTable("BDCFORMA", LstFields)
                End If
            Else
                fieldA = New ClsR_Field("CABO_KEY", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("WIRE_KEY", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("WIRE_QTD", 10, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("WIRE_DESCR", 255, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                Console.WriteLine("Criando a tabela BDCFORMA...")
                clsACC.CreateTable("BDCFORMA", LstFields)
            End If

            'Tabela BDCMENUS não estava sendo criada automaticamente
            LstFields = New Collection
            ' BDCMENUS is only created when absent. An existing one is never altered.
            If Not clsACC.ThereIsTable("BDCMENUS") Then
                fieldA = New ClsR_Field("CMENU_NIVEL", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("CMENU_KEY", 6, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                fieldA = New ClsR_Field("CMENU_DESCR", 80, ClsR_Field.Types.Text)
                LstFields.Add(fieldA)
                Console.WriteLine("Criando a tabela BDCMENUS...")
                clsACC.CreateTable("BDCMENUS", LstFields)
            End If

            Console.WriteLine("Atualização terminada!")
        End If
    End Sub

    ''' <summary>
    ''' Faz uma cópia em backup do Banco de Dados
    ''' </summary>
    ''' <param name="pStrPathDB">Caminho completo do banco</param>
    ''' <remarks></remarks>
    Public Sub MakeBackup(ByVal pStrPathDB As String)
        Console.WriteLine("Gerando backup do Banco de Dados...")
        ' Derives the backup name by swapping the last three characters for "bck", so
        ' "C:\dados\qc.mdb" becomes "C:\dados\qc.bck". This assumes a three-letter extension, and
        ' a path shorter than three characters throws.
        FileCopy(pStrPathDB, pStrPathDB.Substring(0, pStrPathDB.Length - 3) & "bck")
    End Sub
End Module
