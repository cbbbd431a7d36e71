Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
''' <summary>
''' Every method here reports its outcome as a string: an empty string or a success text when it
''' works, and a text starting with "Erro" when it fails, which callers detect with InStr. The three
''' helper instances are created with the class and reused by every call.
''' </summary>
Public Class MOD_Atualizacao

    Dim modiPDV As New MOD_PDV
    Dim modiDB As New MOD_DB
    Dim ARQ As New MOD_Arquivos
    ''' <summary>
    ''' Shared status text that each method overwrites with the result of its latest helper call
    ''' before testing it for "Erro"; a nested or recursive call therefore replaces the caller's
    ''' previous value.
    ''' </summary>
    Dim Mensagem As String


    ''' <summary>
    ''' URLVersao is read as "[version]address". The method downloads the package, unzips it into
    ''' Temp, optionally backs up the database and copies the database DLL, then copies the package
    ''' over the install folder and saves the new version. It returns "" on success or when
    ''' URLVersao is empty, "AbreTerminal" when the download or unzip reports an error, and an
    ''' "Erro" text for backup, copy or exception failures.
    ''' </summary>
    Public Function AtualizaSistema(ByVal URLVersao As String, Optional ByVal msn As Label = Nothing, _
                                    Optional ByVal ArquivoLocal As String = "", Optional ByVal PBForm As ProgressBar = Nothing) As String
        'Objetivo: Atualizar a versão do Sistema
        Try
            ' Throwaway controls stand in for missing ones, so every later status or progress
            ' update can run without null checks.
            If msn Is Nothing Then msn = New Label
            If PBForm Is Nothing Then PBForm = New ProgressBar
            Dim versao As String = ""
            Dim urlDownload As String = ""
            Dim Destino As String = ""
            If URLVersao <> "" Then
                msn.Text = "Baixando Atualizações..."
                Application.DoEvents()

                ' For "[2.1.0]pkg.zip", InStr finds "]" at 7, so Mid(…, 2, 5) gives "2.1.0" and
                ' Mid(…, 8) gives "pkg.zip". Without a "]", the length becomes -2, Mid throws, and
                ' the Catch returns "Erro: …".
                versao = Mid(URLVersao, 2, InStr(URLVersao, "]") - 2)
                urlDownload = Mid(URLVersao, InStr(URLVersao, "]") + 1)

                modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, "Baixando Versão: " & versao)

                Mensagem = ARQ.DownloadViaHTTP(urlDownload, msn, PBForm, "", "", "", "", "")
                ' InStr returns a position, and any nonzero value counts as True, so "Erro"
                ' anywhere in the message is treated as a failed download.
                If InStr(Mensagem, "Erro") Then
                    modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, Mensagem)

                    Return "AbreTerminal"
                Else
                    modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, "Download completo Versão: " & versao)
                    modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, "Atualizando sistema Versão: " & versao)
                End If

                ' Rebuilds the local package path from the last segment of the download address.
                ' Removing "\Old_Version" makes every path resolve to the same base folder whether
                ' the program runs from that subfolder or from its parent.
                Destino = My.Computer.FileSystem.GetName(urlDownload)
                Destino = My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Download\" & Destino


                If PBForm Is Nothing Then PBForm = New ProgressBar
                PBForm.Maximum = 100
                PBForm.Value = 5
                Application.DoEvents()
                msn.Text = "Descompactando versão: " & versao
                Application.DoEvents()

                ' Temp is always recreated empty, so files left by an earlier package cannot be
                ' copied along with this one.
                If Not Directory.Exists(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp") Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp")
                Else
                    Directory.Delete(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp", True)
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp")
                End If

                Mensagem = ARQ.DescompactaZIP(Destino, My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp")
                If InStr(Mensagem, "Erro") Then
                    modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, Mensagem)

                    Return "AbreTerminal"
                End If


                ' Progress is set by fixed steps (5, 10, 30, 60, 80, 100), not from measured work.
                PBForm.Value = 10
                Application.DoEvents()
                'Verificação das bases de dados
                If modiPDV.Configuracao.AtualizarBanco Then


                    msn.Text = "Realizando Backup do banco de Dados Local"
                    Application.DoEvents()
                    ' Backs up the local database as a zip before any files are replaced. On
                    ' failure, the backup's own message is returned instead of "AbreTerminal".
                    Mensagem = GeraBackupSQL("", "", "", True)
                    If InStr(Mensagem, "Erro") Then
                        Return Mensagem
                    End If

                    PBForm.Value = 30
                    Application.DoEvents()

                    msn.Text = "Copiando arquivo da versão do Banco de Dados " & modiPDV.Configuracao.BaseDados
                    Application.DoEvents()

                    ' The existing DLL is deleted before the copy from Temp. If the package lacks
                    ' the DLL, File.Copy throws and the Catch turns it into "Erro: …".
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\AtualizacaoDataBase.dll") Then
                        System.IO.File.Delete(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\AtualizacaoDataBase.dll")
                    End If
                    System.IO.File.Copy(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp\AtualizacaoDataBase.dll", _
                        My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\AtualizacaoDataBase.dll", True)
                End If

                PBForm.Value = 60
                Application.DoEvents()
                msn.Text = "Atualizando Arquivos do Sistema"
                Application.DoEvents()


                ' Kill throws if the executable is missing or cannot be deleted, which ends the
                ' update through the Catch before any package file is copied.
                Kill(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Jalritor.ERP.PDV.exe")

                ' The source path ends with "\" because CopiaArquivosVersao appends names to it
                ' directly.
                Mensagem = CopiaArquivosVersao(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") & "\Temp\", My.Application.Info.DirectoryPath.Replace("\Old_Version", ""))
                If InStr(Mensagem, "Erro") Then
                    Return Mensagem
                End If

                PBForm.Value = 80
                Application.DoEvents()

                'Salva Configuração
                modiPDV.Configuracao.Versao = versao
                ' The version is stored only after all files are copied, so an earlier failure
                ' leaves the previous version number in the configuration.
                modiPDV.SalvaConfiguracao(modiPDV.Configuracao)


                PBForm.Value = 100
                Application.DoEvents()
                msn.Text = "Atualização do Terminal Concluída com Sucesso!"
                modiPDV.WS.GravaLogAtualizacao(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, "Sistema atualizado com sucesso Versão: " & versao)

                Return ""
            End If


        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
        ' Reached only when URLVersao is empty, since every path inside the If returns.
        Return ""
    End Function
    ''' <summary>
    ''' Backs up the database named by Banco, or by the configured one, to Local with WITH INIT.
    ''' With Compacta, it zips the .bak file and deletes the original. It returns the final file
    ''' path when RetornaNomeArquivo is set, otherwise a success or "Erro" message.
    ''' </summary>
    Public Function GeraBackupSQL(Optional ByVal Banco As String = "", Optional ByVal Local As String = "", _
                               Optional ByVal NomeBackup As String = "", Optional ByVal Compacta As Boolean = False, _
                               Optional ByVal RetornaNomeArquivo As Boolean = False, Optional ByVal EnviarBackupSuporte As Boolean = False, Optional lblStatus As Label = Nothing) As String

        'Objeto: Gerar o backup do arquivo SQL
        If Local = "" Then
            ' The default Local uses the directory path as is, without the "\Old_Version" removal
            ' used during updates.
            Local = My.Application.Info.DirectoryPath & "\Backup"
            If Not IO.Directory.Exists(Local) Then
                System.IO.Directory.CreateDirectory(Local)
            End If
        End If

        If lblStatus Is Nothing Then lblStatus = New Label
        If Local = "" Then
            Mensagem = "Erro: Local não especificado para backup! Acesse a configuração e informe."
            Return Mensagem
        End If

        If Not System.IO.Directory.Exists(Local) Then
            Mensagem = "Erro: O local especificado para backup não existe! Verifique."
            Return Mensagem
        End If

        ' Ensures a trailing "\" so the file name can be appended directly.
        If Mid(Local, Len(Local), 1) <> "\" Then
            Local = Local & "\"
        End If

        If Banco = "" Then
            Banco = modiPDV.Configuracao.BaseDados
        End If

        If NomeBackup = "" Then
            ' The name ends in digits for year, month, day, hour and minute, with no separators.
            ' Two backups in the same minute get the same name, and WITH INIT then overwrites the
            ' first.
            NomeBackup = "DB_" & Banco & " BackUp" & Format(Now, "yyyy") & Format(Now, "MM") & Format(Now, "dd") & Format(Now, "HH") & Format(Now, "mm")
        End If

        Try
            ' The database name is bracketed through NomeSQL, and single quotes in the path and
            ' name are doubled so they stay inside the N'…' literals. SQL Server writes the file,
            ' so the path must be valid for the server instance.
            Mensagem = modiDB.ExecutaSQLDBLocal("BACKUP DATABASE " & NomeSQL(Banco) & " TO  DISK = N'" & (Local & NomeBackup).Replace("'", "''") & "' WITH  INIT ,  NOUNLOAD ,  NAME = N'" & NomeBackup.Replace("'", "''") & "',  SKIP ,  STATS = 10,  NOFORMAT")
            If InStr(Mensagem, "Erro") Then
                Return Mensagem
            End If

        Catch ex As Exception
            Mensagem = "Erro: O backup não foi realizado." & "[" & ex.Message & "]"
            Return Mensagem
        End Try

        Mensagem = "Backup Realizado com Sucesso!! [" & Local & NomeBackup & "]"

        ' Holds the path actually left on disk: the .bak file, or its .zip once compressed.
        Dim NomeBackupCompactado As String = Local & NomeBackup
        If Compacta Then
            ARQ.compactaArquivo(Local & NomeBackup, Local & NomeBackup & ".zip")
            Kill(Local & NomeBackup)
            NomeBackupCompactado = Local & NomeBackup & ".zip"
        End If

        Mensagem = "Backup gerado com sucesso!"
        If RetornaNomeArquivo Then
            Return NomeBackupCompactado
        Else
            Return Mensagem
        End If

    End Function

    ''' <summary>
    ''' Copies the tree under DirOrigem into DirDestino, overwriting files. DirOrigem must already
    ''' end with "\" because names are concatenated onto it; DirDestino gets one added when missing.
    ''' </summary>
    Public Function CopiaArquivosVersao(ByVal DirOrigem As String, ByVal DirDestino As String) As String

        Try
            ' Right takes a length, and the string "1" is converted to 1 here.
            If Right(DirDestino, "1") <> "\" Then DirDestino &= "\"

            Dim DI As New IO.DirectoryInfo(DirOrigem)
            Dim DIO As IO.DirectoryInfo
            Dim DIF As IO.FileInfo

            ' Subfolders are handled first through the recursive CriarDiretorios, then the
            ' top-level files. The first subfolder error stops the copy.
            For Each DIO In DI.GetDirectories
                Mensagem = CriarDiretorios(DirOrigem & DIO.Name & "\", DirDestino & DIO.Name & "\")
                If InStr(Mensagem, "Erro:") Then Return Mensagem
            Next
            For Each DIF In DI.GetFiles

                Try
                    ' Deleting the target first is best effort: a missing file throws and is
                    ' ignored, and File.Copy with overwrite True replaces anything that remains.
                    Kill(DirDestino & DIF.Name)
                Catch ex As Exception
                End Try
                File.Copy(DirOrigem & DIF.Name, DirDestino & DIF.Name, True)
            Next
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' Recursive copy used by CopiaArquivosVersao. It creates DirDestino, descends into each
    ''' subfolder, then copies the files. With no declared return type it returns an Object holding
    ''' "" or "Erro: …".
    ''' </summary>
    Protected Function CriarDiretorios(ByVal DirOrigem As String, ByVal DirDestino As String)
        Try
            If Not Directory.Exists(DirDestino) Then
                Directory.CreateDirectory(DirDestino)
            End If


            Dim DI As New IO.DirectoryInfo(DirOrigem)
            Dim DIO As IO.DirectoryInfo
            Dim DIF As IO.FileInfo

            For Each DIO In DI.GetDirectories
                Mensagem = CriarDiretorios(DirOrigem & DIO.Name & "\", DirDestino & DIO.Name & "\")
                If InStr(Mensagem, "Erro") Then Return Mensagem
            Next
            For Each DIF In DI.GetFiles

                Try
                    Kill(DirDestino & DIF.Name)
                Catch ex As Exception
                End Try
                File.Copy(DirOrigem & DIF.Name, DirDestino & DIF.Name, True)
            Next
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Verifica os indices que estão com uma fragmentação acima do tolerado, e corrige os indices.
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Function VerificaIndicesFragmentados() As String
        Try
            Dim SQL As String = ""

            SQL = "  DECLARE "
            SQL &= " @database_id INT = DB_ID();"
            SQL &= " SELECT DB_NAME(ddips.database_id) AS DatabaseName, "
            SQL &= " s.name as SchemaName, "
            SQL &= " t.name as TableName, "
            SQL &= " i.name AS IndexName, "
            SQL &= " ddips.avg_fragmentation_in_percent "
            ' Passing NULL for object, index, partition and mode scans every index of the current
            ' database in the default LIMITED mode.
            SQL &= " FROM sys.dm_db_index_physical_stats(@database_id, NULL, NULL, NULL, NULL) AS ddips "
            SQL &= " INNER JOIN sys.indexes AS i ON ddips.index_id = i.index_id and ddips.object_id = i.object_id "
            SQL &= " INNER JOIN sys.tables AS t ON t.object_id = ddips.object_id "
            SQL &= " INNER JOIN sys.schemas AS s ON s.schema_id = t.schema_id "
            ' Only indexes above 5% fragmentation are returned. Between 5 and 30% they are
            ' reorganized; above 30% they are rebuilt, so 12% reorganizes and 42% rebuilds.
            SQL &= " Where  ddips.avg_fragmentation_in_percent > 5 "
            SQL &= " Order By OBJECT_NAME(ddips.object_id) "

            Dim dt As New DataTable
            dt = modiDB.GeraTabela(SQL, "Indices")

            If dt IsNot Nothing Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Heaps have no index name in sys.indexes and are skipped here.
                    If Not IsDBNull(dt.Rows(i)("IndexName")) And Not IsDBNull(dt.Rows(i)("TableName")) Then
                        If dt.Rows(i)("avg_fragmentation_in_percent") > 30 Then

                            SQL = " IF EXISTS (Select * from sys.indexes "
                            ' Index types 5 and 6 are the clustered and nonclustered columnstore
                            ' kinds, which are rebuilt without the extra options. The EXISTS test
                            ' matches by name alone, across all tables.
                            SQL &= "            Where name = '" & CStr(dt.Rows(i)("IndexName")).Replace("'", "''") & "' And type in(5,6)) "
                            SQL &= " 	Alter index " & NomeSQL(dt.Rows(i)("IndexName")) & " on " & NomeSQL(dt.Rows(i)("SchemaName")) & "." & NomeSQL(dt.Rows(i)("TableName")) & " rebuild "
                            SQL &= " Else "
                            SQL &= " 	Alter index " & NomeSQL(dt.Rows(i)("IndexName")) & " on " & NomeSQL(dt.Rows(i)("SchemaName")) & "." & NomeSQL(dt.Rows(i)("TableName")) & " rebuild WITH (FILLFACTOR = 95, SORT_IN_TEMPDB = ON, STATISTICS_NORECOMPUTE = ON) "

                        Else
                            SQL = String.Format("Alter index {0} on {1}.{2} reorganize", NomeSQL(dt.Rows(i)("IndexName")), NomeSQL(dt.Rows(i)("SchemaName")), NomeSQL(dt.Rows(i)("TableName")))
                        End If
                        ' The result of each ALTER is not checked, so a failure on one index does
                        ' not stop the others.
                        modiDB.ExecutaSQLDBLocal(SQL)
                    End If
                Next

                ' Statistics are refreshed once, after all indexes are processed.
                modiDB.ExecutaSQLDBLocal("SP_UPDATESTATS")

            End If

        Catch ex As Exception
            Dim ErroGerado As String = ex.Message.ToString
            Return "Erro: " & ErroGerado
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Executa a redução do arquivo ldf. (Log de transações do Banco de Dados)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RedimencionarArquivoLog() As String
        ' Sets the configured database to SIMPLE recovery, which it stays in afterwards, then
        ' shrinks the log file toward 1 MB. The file is found by a logical name ending in "_Log",
        ' and in LIKE the "_" matches any single character.
        Dim retorno As String = ""
        Try
            Dim SQL As String = ""
            SQL = " USE " & NomeSQL(modiPDV.Configuracao.BaseDados)
            SQL &= " Declare @BancoName varchar(max); "
            SQL &= " Select @BancoName = (SELECT Name FROM sysfiles Where Name Like '%_Log') "
            SQL &= " ALTER DATABASE " & NomeSQL(modiPDV.Configuracao.BaseDados)
            SQL &= " SET RECOVERY SIMPLE "
            SQL &= " DBCC SHRINKFILE (@BancoName, 1) "
            Mensagem = modiDB.ExecutaSQLDBLocal(SQL)
            If InStr(Mensagem, "Erro") Then
                retorno = Mensagem
                ' Exit Try skips to the final Return with the error text already stored.
                Exit Try
            End If
        Catch ex As Exception
            Dim ErroGerado As String = ex.Message.ToString
            retorno = "Erro: " & ErroGerado
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any "]", so "a]b" becomes "[a]]b]" and the name cannot
    ''' close the identifier early.
    ''' </summary>
    Private Function NomeSQL(ByVal Nome As Object) As String
        Return "[" & CStr(Nome).Replace("]", "]]") & "]"
    End Function
End Class
