' Drives card payments through an external TEF client that trades files in C:\ATEF. Each request
' is a pipe-delimited command string passed to the native ProcessaTransacao export, and each reply
' is read back from files the client drops in that folder. IniciaTransacao sends the sale, waits
' for result.txt, then ProcessaRetorno parses the CT and MODAL files and records installments
' through MOD_PDV. ConfirmaTransacao and the CancelaTransacao overloads resend each stored card
' parcel with flag "1" or "0", and CancelaTransacaoConfirmada reverses a sale that was already
' confirmed. Errors travel as strings containing "Erro:", and an empty string means success.
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.Integracoes.POS.Entidades
Imports Evvavex.Util

Public Class MOD_TEFAccipiens

    ''' <summary>
    ''' The TEF client writes this file when it finishes a request. Its first line is "0" on
    ''' success. Both wait loops poll for this file, so the folder must be emptied before a request
    ''' is sent.
    ''' </summary>
    Private _fileRerult As String = System.IO.Path.GetFullPath("C:\ATEF\result.txt")
    ''' <summary>
    ''' Holds the client's message text. CancelaTransacaoConfirmada reads it only to build an error
    ''' message.
    ''' </summary>
    Private _fileDisplay As String = System.IO.Path.GetFullPath("C:\ATEF\display.txt")
    Private _directoryAtef As String = System.IO.Path.GetFullPath("C:\ATEF\")
    ''' <summary>
    ''' Receipts are archived in this folder under the application directory before the ATEF folder
    ''' is wiped.
    ''' </summary>
    Private _directoryComprovantes As String = My.Application.Info.DirectoryPath & "\ComprovantesTEF\"
    ''' <summary>
    ''' Supplies terminal configuration and database access: field lookups, installment recording
    ''' and NFC-e cancellation.
    ''' </summary>
    Private modiPDV As New MOD_PDV
    ''' <summary>
    ''' Holds the status string of the latest step. It is shared by all methods and tested for
    ''' "Erro:" after each call.
    ''' </summary>
    Private Mensagem As String

    ''' <summary>
    ''' The native entry point takes one ANSI command string. The private ProcessaTransacao overload
    ''' below builds that string and then calls this Sub. Overload resolution picks by argument
    ''' count.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("tef.dll", EntryPoint:="ProcessaTransacao", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
    Public Shared Sub ProcessaTransacao(str As String)
    End Sub

    ''' <summary>
    ''' These values are the numeric codes found on the "131" line of the CT file. ProcessaRetorno
    ''' converts the code to a member and stores the member's Description text as the acquirer name.
    ''' </summary>
    Public Enum RedeAdquirinte
        <System.ComponentModel.Description("Outra, não definida")> Outra = 0
        <System.ComponentModel.Description("Tecban")> Tecban = 1
        <System.ComponentModel.Description("ITAÚ")> ITAU = 2
        <System.ComponentModel.Description("BRADESCO")> BRADESCO = 3
        <System.ComponentModel.Description("Visanet-Especificação 200001")> Visanet = 4
        <System.ComponentModel.Description("Redecard")> Redecard = 5
        <System.ComponentModel.Description("Amex")> Amex = 6
        <System.ComponentModel.Description("SOLLO")> SOLLO = 7
        <System.ComponentModel.Description("E CAPTURE")> E_CAPTURE = 8
        <System.ComponentModel.Description("Banrisul")> Banrisul = 21
        <System.ComponentModel.Description("Vidalink")> Vidalink = 25
        <System.ComponentModel.Description("Carrefour")> Carrefour = 28
        <System.ComponentModel.Description("Softway")> Softway = 29
        <System.ComponentModel.Description("Edenred")> Edenred = 41
        <System.ComponentModel.Description("EPAY GIFT")> EPAY_GIFT = 42
        <System.ComponentModel.Description("Parati")> Parati = 43
        <System.ComponentModel.Description("TOKORO")> TOKORO = 44
        <System.ComponentModel.Description("Coopercred")> Coopercred = 45
        <System.ComponentModel.Description("SERVCEL")> SERVCEL = 46
        <System.ComponentModel.Description("Sorocred")> Sorocred = 47
        <System.ComponentModel.Description("Policard")> Policard = 54
        <System.ComponentModel.Description("Telenet")> Telenet = 59
        <System.ComponentModel.Description("Epharma")> Epharma = 62
        <System.ComponentModel.Description("Portal Card")> Portal_Card = 78
        <System.ComponentModel.Description("Banpara")> Banpara = 79
        <System.ComponentModel.Description("SOFTNEX")> SOFTNEX = 80
        <System.ComponentModel.Description("GetNet")> GetNet = 82
        <System.ComponentModel.Description("CABAL")> CABAL = 94
        <System.ComponentModel.Description("GWCEL")> GWCEL = 106
        <System.ComponentModel.Description("Visanet(Cielo)")> Visanet_Cielo = 125
        <System.ComponentModel.Description("USECRED")> USECRED = 109
    End Enum

    ''' <summary>
    ''' Starts a sale on the TEF client. Returns an "Erro:" message on failure or an empty string
    ''' once installments are recorded.
    ''' </summary>
    Public Function IniciaTransacao(Valor As Decimal) As String
        Dim Venda As New Venda
        ' The current sale is loaded from its serialized file. Only its Cod is used, as the coupon
        ' number.
        Serializacao(Of Venda).Deserialize(Venda, Enumerados.pathArquivo.Venda)
        Dim modiRP As New MOD_RegrasPromocoes
        Dim QuantidadeParcelas As Integer = modiRP.RetornaQuantidadeParcelasRegrasPromocoes()
        ' Clears old result, CT and MODAL files, so the wait below can only end on this request's
        ' result.
        ApagaArquivosAtef()
        Dim Data As Date = Now()
        Dim Hora As String = Format(Now(), "HH:mm:ss")
        ' The restriction list gains code 28 only when the promotion rules allow a single
        ' installment. The codes are passed to the client unchanged.
        Dim ModalidadesPagamento As String = "[11;12;]"
        If QuantidadeParcelas = 1 Then
            ModalidadesPagamento = "[11;12;28;]"
        End If
        ' Function "0" with an empty flag. The installment count goes last, and it is left out of
        ' the command when it is 0.
        Mensagem = ProcessaTransacao("0", Venda.Cod.ToString, Data, Hora, Valor, ModalidadesPagamento, String.Empty, QuantidadeParcelas)
        If InStr(Mensagem, "Erro:") Then
            Return Mensagem
        End If
        ' Polls with no time limit until the client writes result.txt. DoEvents keeps the UI
        ' responsive while the client runs.
        Do
            If System.IO.File.Exists(_fileRerult) Then Exit Do
            Application.DoEvents()
        Loop
        Mensagem = ProcessaRetorno(Venda.Cod.ToString, Data, Hora, Valor)
        If InStr(Mensagem, "Erro:") Then
            Return Mensagem
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Resends every card parcel that used TEF with flag "1", then gathers the CTEF receipts. When
    ''' RetornaTexto is False, the receipts are printed and an empty list is returned. Otherwise the
    ''' receipt texts are returned. On the first error, a one-item list holding that message is
    ''' returned.
    ''' </summary>
    Public Function ConfirmaTransacao(Venda As Venda, Parcelas As List(Of ParcelasVenda), Optional RetornaTexto As Boolean = False) As List(Of String)
        For Each Parcela In Parcelas.Where(Function(x) x.UtilizaTef).ToList
            If Parcela.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão Then
                ' The date, time and value must be the ones stored when the transaction was made,
                ' so the client can match the pending transaction.
                Mensagem = ProcessaTransacao("0", Venda.Cod.ToString, Parcela.DataTransacaoTef, Parcela.HoraTransacaoTef, Parcela.Valor, "[11;12]", "1")
                If InStr(Mensagem, "Erro:") Then
                    Dim ListaMensagem As New List(Of String)
                    ListaMensagem.Add(Mensagem)
                    Return ListaMensagem
                End If
                ' Waits two seconds between commands, so the client can finish one before the next
                ' arrives.
                PausaProcessamento(2)
            End If
        Next
        Return ImprimeComprovante(RetornaTexto)
    End Function

    ''' <summary>
    ''' Cancels parcels one at a time and stops at the first "Erro:" message. Returns an empty
    ''' string if every parcel succeeds.
    ''' </summary>
    Public Function CancelaTransacao(Venda As Venda, Parcelas As List(Of ParcelasVenda))
        For Each Parcela In Parcelas
            Mensagem = CancelaTransacao(Venda, Parcela)
            If InStr(Mensagem, "Erro:") Then
                Return Mensagem
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Non-card parcels send nothing. Every parcel still gets the two-second pause and the ATEF
    ''' folder wipe.
    ''' </summary>
    Public Function CancelaTransacao(Venda As Venda, Parcela As ParcelasVenda)
        If Parcela.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão Then
            ' Same command as the confirmation, but with flag "0".
            Mensagem = ProcessaTransacao("0", Venda.Cod.ToString, Parcela.DataTransacaoTef, Parcela.HoraTransacaoTef, Parcela.Valor, "[11;12]", "0")
            If InStr(Mensagem, "Erro:") Then
                Return Mensagem
            End If
        End If
        PausaProcessamento(2)
        ApagaArquivosAtef()
        Return String.Empty
    End Function

    ''' <summary>
    ''' Cancels card transactions that were already confirmed, using function "200". Returns an
    ''' "Erro:" message or an empty string.
    ''' </summary>
    Public Function CancelaTransacaoConfirmada(cod As Integer, Parcelas As List(Of ParcelasVenda))
        ApagaArquivosAtef()
        ' Keeps card parcels that used TEF, then merges rows that match on every grouped field
        ' into one parcel whose Valor is the sum. For example, two rows of 50 with identical keys
        ' become a single cancel for 100.
        Parcelas = (From p In Parcelas
                    Where p.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And p.UtilizaTef
                    Group By p.ChequeNumero, p.CodBancos, p.CodBandeirasCartao, p.CodFormasPagamento, p.Data, p.DataTransacaoTef, p.DescricaoFormaPagamento, p.HoraTransacaoTef, p.IDTransacaoCartao, p.NSUCartao
                    Into Group Select New ParcelasVenda With {.CodBancos = CodBancos, .ChequeNumero = ChequeNumero, .CodBandeirasCartao = CodBandeirasCartao, .CodFormasPagamento = CodFormasPagamento, .Data = Data, .DataTransacaoTef = DataTransacaoTef, .HoraTransacaoTef = HoraTransacaoTef, .DescricaoFormaPagamento = String.Empty, .IDTransacaoCartao = IDTransacaoCartao, .NSUCartao = NSUCartao, .Valor = Group.Sum(Function(v) v.Valor)}).ToList
        Dim CodigoCupom As Integer
        ' In server network mode, cod is treated as a note number, and the coupon is the Cod of
        ' the matching TAB_PreVenda row. Otherwise cod is used directly as the coupon.
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            CodigoCupom = modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_PreVenda", "Cod", 0, "Select top 1 Cod From TAB_PreVenda Where CodNotas = " & cod, "Cod"))
        Else
            CodigoCupom = cod
        End If
        CodigoCupom = Format(CodigoCupom, "000000")
        For Each Parcela In Parcelas
            ' One command is sent per merged parcel. The flag is empty, and no installment count
            ' is included.
            Mensagem = ProcessaTransacao("200", CodigoCupom.ToString, Parcela.DataTransacaoTef, Parcela.HoraTransacaoTef, Parcela.Valor, "[11;12]", "")
            If InStr(Mensagem, "Erro: ") Then
                Return Mensagem
            End If
        Next
        ' Only one result.txt is awaited, after all commands have been sent.
        Do
            If System.IO.File.Exists(_fileRerult) Then Exit Do
            Application.DoEvents()
        Loop
        Dim Retorno As String = String.Empty
        Dim Arquio As New System.IO.StreamReader(_fileRerult)
        Retorno = Arquio.ReadLine
        ' On failure, the client's display.txt text becomes the error message. If that file is
        ' missing or empty, a fixed message is used instead.
        If Not Retorno.Trim = "0" Then
            Arquio.Close()
            If System.IO.File.Exists(_fileDisplay) Then
                Dim Display As New System.IO.StreamReader(_fileDisplay)
                Retorno = Display.ReadToEnd()
                Display.Close()
            Else
                Retorno = String.Empty
            End If
            If Not String.IsNullOrEmpty(Retorno) Then
                Return String.Format("Erro: {0}", Retorno)
            Else
                Return "Erro: Falha no cancelamento do TEF."
            End If
        End If
        ' The NFC-e payment records are cancelled only when at least one card TEF parcel existed.
        If Parcelas.Count > 0 Then
            modiPDV.CancelaTefFormasPagamentoNFCe(cod, "")
        End If
        ImprimeComprovante()
        Arquio.Close()
        Return String.Empty
    End Function

    ''' <summary>
    ''' Busy-waits for the given number of seconds while pumping UI messages. Every caller here
    ''' passes 2.
    ''' </summary>
    Private Sub PausaProcessamento(Optional Segundos As Integer = 10)
        Dim DataAtual As DateTime = Now()
        Do While DataAtual.AddSeconds(Segundos) > Now
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Returns the full paths of the ATEF files whose names contain "CTEF" (a case-sensitive
    ''' match). The paths are sorted, so receipts come out in name order.
    ''' </summary>
    Public Function RetornaArquivosCtef() As ArrayList
        Dim Arquivos As String() = System.IO.Directory.GetFiles(_directoryAtef)
        Array.Sort(Arquivos)
        Dim ArquivosCtef As New ArrayList
        For Each Arquivo As String In Arquivos
            If Arquivo.Contains("CTEF") Then
                ArquivosCtef.Add(Arquivo)
            End If
        Next
        Return ArquivosCtef
    End Function

    ''' <summary>
    ''' Archives every ATEF file whose name contains "CT" into the receipts folder, overwriting
    ''' older copies, then empties the ATEF folder.
    ''' </summary>
    Public Sub CopiaArquivos()
        If Not System.IO.Directory.Exists(_directoryComprovantes) Then
            System.IO.Directory.CreateDirectory(_directoryComprovantes)
        End If
        Dim Pasta As New System.IO.DirectoryInfo(_directoryAtef)
        Dim Arqs As System.IO.FileInfo
        For Each Arqs In Pasta.GetFiles
            If Arqs.Name.Contains("CT") Then
                System.IO.File.Copy(_directoryAtef & Arqs.Name, _directoryComprovantes & Arqs.Name, True)
            End If
        Next
        ApagaArquivosAtef()
    End Sub

    ''' <summary>
    ''' Deletes every file directly inside the ATEF folder. Subfolders are left alone.
    ''' </summary>
    Public Sub ApagaArquivosAtef()
        Dim Pasta As New System.IO.DirectoryInfo(_directoryAtef)
        Dim Arqs As System.IO.FileInfo
        For Each Arqs In Pasta.GetFiles
            System.IO.File.Delete(_directoryAtef & Arqs.Name)
        Next
    End Sub

    ''' <summary>
    ''' Reads the client's reply for a completed sale and records its installments. "Erro: Processo
    ''' Abortado" is returned when result.txt is not "0" or when CT&lt;coupon&gt;.txt is missing.
    ''' </summary>
    Private Function ProcessaRetorno(NumeroCupom As String, DataTransacao As Date, HoraTransacao As String, ValorTransacao As Decimal)
        Dim Retorno As String = String.Empty
        Dim Arquio As New System.IO.StreamReader(_fileRerult)
        Retorno = Arquio.ReadLine
        If Not Retorno.Trim = "0" Then
            Arquio.Close()
            Return "Erro: Processo Abortado"
        End If
        Dim Bandeira As String = String.Empty
        Dim NumeroDocumento As String = String.Empty
        Dim RedeAdquirinte As String = String.Empty
        Dim CodigoRetorno As String = String.Empty
        Dim ModalidadeCartao As Integer
        ' Coupon "45" becomes C:\ATEF\CT000045.txt, matching the padding applied when the command
        ' was sent.
        Dim CaminhoArquivo As String = String.Format("{0}CT{1}.txt", _directoryAtef, NumeroCupom.PadLeft(6, "0"))
        If Not System.IO.File.Exists(CaminhoArquivo) Then
            Return "Erro: Processo Abortado"
        End If
        Dim Arquivo = New System.IO.StreamReader(CaminhoArquivo)
        Do Until Arquivo.Peek() < 0
            Retorno = Arquivo.ReadLine
            ' Each line is matched on the field name it starts with. A "132" line replaces the brand
            ' from "107" unless the brand is PIX. NSUHOST and 131 keep their first match, and M01
            ' keeps its last.
            If Retorno.ToUpper.StartsWith("107") And String.IsNullOrEmpty(Bandeira) Then
                ' IndexOf is zero-based and Mid is one-based, so adding 2 starts the value right
                ' after "=". For "NSUHOST=123", "=" is at index 7, and Mid from position 9 gives
                ' "123".
                Bandeira = Mid(Retorno, Retorno.ToUpper.IndexOf("=") + 2).Trim
            ElseIf Retorno.ToUpper.StartsWith("132") And Not Bandeira = "PIX" Then
                Bandeira = Mid(Retorno, Retorno.ToUpper.IndexOf("=") + 2).Trim
            ElseIf Retorno.ToUpper.StartsWith("NSUHOST") And String.IsNullOrEmpty(NumeroDocumento) Then
                NumeroDocumento = Mid(Retorno, Retorno.ToUpper.IndexOf("=") + 2).Trim
            ElseIf Retorno.ToUpper.StartsWith("131") And String.IsNullOrEmpty(RedeAdquirinte) Then
                RedeAdquirinte = EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum(Of RedeAdquirinte)(ConversorHelper.Int(Mid(Retorno, Retorno.ToUpper.IndexOf("=") + 2).Trim)), True)
            ElseIf Retorno.ToUpper.StartsWith("M01") Then
                CodigoRetorno = Mid(Retorno, Retorno.ToUpper.IndexOf("=") + 2).Trim
            End If
        Loop
        Arquivo.Close()
        Arquio.Close()
        ' A PIX payment keeps ModalidadeCartao at 0. For other brands, an M01 value of "01" gives
        ' 0, and any other value, including none, gives 1.
        If Not Bandeira = "PIX" Then
            If CodigoRetorno = "01" Then
                ModalidadeCartao = 0
            Else
                ModalidadeCartao = 1
            End If
        End If
        Dim Cod As Integer = 0
        Dim Cod2 As String = String.Empty
        Dim CodRedeCartao As Boolean = False
        ' IdentificacaoTef holds pipe-delimited names, so the brand is searched as "|name|".
        ' Single quotes are doubled to keep the SQL literal intact.
        Cod = modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_BandeirasCartao", "Cod", 0, "Select Cod From TAB_BandeirasCartao Where IdentificacaoTef like ('%|" & Bandeira.Replace("'", "''") & "|%') ", "Cod"))
        If Cod = 0 Then
            ' If no brand matches, the fallback is the row whose IdentificacaoTef is '1'.
            Cod = modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_BandeirasCartao", "Cod", 0, "Select Cod From TAB_BandeirasCartao Where IdentificacaoTef = '1' ", "Cod"))
        End If
        Cod2 = modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_BandeirasCartao", "Descricao", Cod, "", "Cod"))
        CodRedeCartao = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_BandeirasCartao", "UtilizaTEF", Cod, "", "Cod"))

        Dim DirTefAccipiens As New System.IO.DirectoryInfo(_directoryAtef)
        Dim Arqio As System.IO.FileInfo
        For Each Arqio In DirTefAccipiens.GetFiles("MODAL*", System.IO.SearchOption.TopDirectoryOnly)
            If Arqio.Name.Contains(NumeroCupom) Then
                Dim QtdParcelas As Integer = 1
                CaminhoArquivo = String.Format("{0}{1}", _directoryAtef, Arqio.Name)
                If Not System.IO.File.Exists(CaminhoArquivo) Then
                    Return "Erro: Processo Abortado"
                End If
                Arquivo = New System.IO.StreamReader(CaminhoArquivo)
                Dim Linha As Integer = 1
                Do Until Arquivo.Peek() < 0
                    Retorno = Arquivo.ReadLine
                    If Linha = 3 Then
                        QtdParcelas = modiPDV.RetornaZero(Retorno)
                        ' A third line that reads as 0 is treated as a single installment.
                        If QtdParcelas = 0 Then
                            QtdParcelas = 1
                        End If
                        Exit Do
                    End If
                    Linha += 1
                Loop
                Arquivo.Close()
                ' Each installment is the total divided by the count, rounded to two places
                ' through Format. The last installment takes the remainder: 100 over 3 gives
                ' 33.33, 33.33 and 100 - 66.66 = 33.34.
                Dim ValorParcela As Decimal = ValorTransacao / QtdParcelas
                ValorParcela = Format(ValorParcela, "###,##0.00")
                Dim TotalParcela As Decimal = 0
                For i As Integer = 1 To QtdParcelas
                    If i = QtdParcelas Then
                        ValorParcela = ValorTransacao - TotalParcela
                    End If
                    ' The due date of installment i is the transaction date plus i months. Every
                    ' installment carries the full transaction value, its number and the
                    ' installment count.
                    Mensagem = modiPDV.GravaParcelas(Format(DataTransacao.AddMonths(i), "dd/MM/yyy"), ValorParcela, Entidades.Enumerados.FormasPagto.Cartão, Cod, 0, "", Format(DataTransacao, "dd/MM/yyyy"), HoraTransacao, "", Cod2, RedeAdquirinte, "", "", "", 0, ModalidadeCartao, i, QtdParcelas, CodRedeCartao, 0, ValorTransacao, "", "", "", Nothing, False, NumeroDocumento)
                    If InStr(Mensagem, "Erro") Then
                        Return Mensagem
                    End If
                    TotalParcela += ValorParcela
                Next
                Exit For
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds the pipe-delimited command string and hands it to the native export. Returns an empty
    ''' string, or "Erro: " plus the exception message if anything throws.
    ''' </summary>
    Private Function ProcessaTransacao(Funcao As String, NumeroCupom As String, DataTransacao As Date, HoraTransacao As String, ValorTransacao As Decimal, _
                                       Restricao As String, Flag As String, Optional QuantidadeParcelas As Integer = 0)
        Try
            Dim Empresa As String = modiPDV.Configuracao.CodEmpresas.ToString
            ' When TipoAmbienteTef is off, the company id is "00000000". When it is on, it is
            ' "ASL" plus the company code padded to five digits: code 12 gives "ASL00012".
            If Not modiPDV.Configuracao.TipoAmbienteTef Then
                Empresa = "00000000"
            Else
                Empresa = "ASL" & Empresa.PadLeft(5, "0")
            End If
            Dim CodigoLoja As String = modiPDV.PegaCampo("TAB_Empresas", "CNPJ", modiPDV.Configuracao.CodEmpresas, "", "Cod")
            ' Terminal 3 becomes "00000003".
            Dim CodigoPDV As String = modiPDV.Configuracao.CodTerminal.ToString.PadLeft(8, "0")
            NumeroCupom = NumeroCupom.PadLeft(6, "0")
            ' Turns a Nothing flag into an empty string.
            If String.IsNullOrEmpty(Flag) Then
                Flag = ""
            End If
            Dim Comandos As String
            ' A count of 0 drops the trailing installment field. With a count, the command looks
            ' like "0|ip|ASL00012;cnpj|00000003|000045|yyyyMMdd|HHmmss|value|[11;12;]||3|".
            If QuantidadeParcelas = 0 Then
                Comandos = String.Format("{0}|{1}|{2};{3}|{4}|{5}|{6}|{7}|{8}|{9}|{10}|", Funcao, modiPDV.Configuracao.IPServidorTef, Empresa, CodigoLoja, CodigoPDV, NumeroCupom, Format(DataTransacao, "yyyyMMdd"), HoraTransacao.Replace(":", ""), modiPDV.ValidaCampoDecimal(ValorTransacao, 2, ","c), Restricao, _
                                         Flag)
            Else
                Comandos = String.Format("{0}|{1}|{2};{3}|{4}|{5}|{6}|{7}|{8}|{9}|{10}|{11}|", Funcao, modiPDV.Configuracao.IPServidorTef, Empresa, CodigoLoja, CodigoPDV, NumeroCupom, Format(DataTransacao, "yyyyMMdd"), HoraTransacao.Replace(":", ""), modiPDV.ValidaCampoDecimal(ValorTransacao, 2, ","c), Restricao, _
                                         Flag, QuantidadeParcelas)
            End If
            ProcessaTransacao(Comandos)
            Return String.Empty
        Catch ex As Exception
            Return String.Format("Erro: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads every CTEF receipt and archives it, which also empties the ATEF folder. Then it either
    ''' prints each receipt and returns an empty list, or returns the texts for the caller to use.
    ''' </summary>
    Private Function ImprimeComprovante(Optional RetornaTexto As Boolean = False) As List(Of String)
        Dim TextoComprovantes As New List(Of String)
        Dim ArquivosCtef As ArrayList = RetornaArquivosCtef()
        If ArquivosCtef.Count > 0 Then
            For Each Arquio As String In ArquivosCtef
                Dim Arquivo = New System.IO.StreamReader(Arquio)
                TextoComprovantes.Add(Arquivo.ReadToEnd)
                Arquivo.Close()
            Next
            CopiaArquivos()
        End If
        If Not RetornaTexto Then
            Dim modCom As New Impressao.Comprovante
            For i As Integer = 0 To TextoComprovantes.Count - 1
                modCom.ImprimirReportViewer(TextoComprovantes(i))
            Next
            ' After printing, the list is cleared, so callers that print get back an empty list.
            TextoComprovantes.Clear()
        End If
        Return TextoComprovantes
    End Function
End Class
