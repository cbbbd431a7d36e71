' Saves a pre-sale and can cancel one. When the terminal's network type is Servidor, the items,
' lots and installments are packed into DataSets and handed to the web service. Otherwise the
' item, lot, installment and header rows are built as statements through modiDB and queued in one
' list, after any deletes needed for an edit. The list then runs as one batch while the four
' pre-sale tables are reserved for this terminal. GravaPreVenda, GravaPreVendaLote and
' GravarCancelamentoNota all write the class field Mensagem, so it holds whichever of them ran
' last.
Imports System.Runtime.InteropServices

Imports Evvavex.Serialization
Imports System.Data.SqlClient
Imports Jalritor.NF_e.Entidades
Imports Jalritor.ERP.PDV.DocumentoNF_e
Imports Jalritor.ERP.PDV.Entidades.NF_e
Imports Jalritor.Integracoes
Imports Jalritor.Imagens_e.Entidades
Imports System.ComponentModel
Imports Jalritor.SAT
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.PAF
Imports Jalritor.Util.API
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Web
Imports System
Imports Jalritor.TEF

Partial Public Class MOD_PDV
#Region "Global"

    Public Function GravaPreVenda(ByVal CodClientes As Integer, DescricaoCliente As String, CNPJCPFCliente As String, ByVal CodNaturezaOperacao As Integer, ByVal codVendedores As Integer, ByVal codPreVenda As Integer, ByVal NumeroControle As String,
                                        ByVal Observacoes As String, ByVal itensVenda As List(Of ItemVenda), ByVal parcelasVenda As List(Of ParcelasVenda), Optional ByVal Origem As String = "PV", Optional ByVal ValorDescontoPromocoes As Decimal = 0,
                                        Optional ByVal ValorDesconto As Decimal = 0, Optional ByVal PercentualDesconto As Decimal = 0, Optional ByVal ValorAcrescimo As Decimal = 0, Optional ByVal PercetualAcrescimo As Decimal = 0,
                                        Optional ByVal UsuarioLiberacaoLimiteCredito As String = "", Optional ByVal UsuarioLiberacaoSaldoDevedor As String = "", Optional ByVal ValorFrete As Decimal = 0, Optional ByVal codCondicaoPagamento As Decimal = 0,
                                        Optional ByVal NaoEnviaCpfCnpjSefaz As Boolean = False, Optional ByVal codVendedorAuxiliar As Integer = 0) As String

        ' Sales whose origin is "OS" or "PD" always create a new pre-sale, even when a pre-sale
        ' code is passed in.
        If RetornaBranco(Origem) = "OS" Or RetornaBranco(Origem) = "PD" Then
            codPreVenda = 0 'Forçado
        End If

        'Não deixar reutilizar o mesmo número de controle enquanto uma venda estiver aberta(Não emitido).
        If Configuracao.UsarNumeroAtendimento Then
            ' The VB "=" operator treats a Nothing string as empty, so a missing control number is
            ' rejected here too.
            If NumeroControle = String.Empty Then
                Return "Erro: Número de Atendimento não informado, verifique."
            Else
                ' The duplicate check runs only for new pre-sales, so editing a pre-sale keeps its
                ' own number without colliding with itself.
                If codPreVenda = 0 Then
                    If Configuracao.UsarControleEntrega Then
                        ' This counts pre-sales that have the same upper-cased number, are not
                        ' delivered and do not have status 2. Single quotes are doubled so the
                        ' value stays inside the SQL literal; for example ab'c becomes 'AB''C'.
                        ' Any count above zero rejects the sale.
                        If RetornaZero(PegaCampo("TAB_PreVenda", "NumeroControle", 0, "Select Count(NumeroControle) as NumeroControle from tab_preVenda where NumeroControle = '" & NumeroControle.ToUpper().Replace("'", "''") & "' and (isnull(Entregue,'') <> 'S' and status <> 2)", "Cod")) > 0 Then
                            Return "Erro: Número de Atendimento já utilizado em outra venda não entregue, verifique."
                        End If
                    Else
                        ' Without delivery control, a pre-sale counts as still open when its
                        ' emitido flag is not 1, rather than when it is undelivered.
                        If RetornaZero(PegaCampo("TAB_PreVenda", "NumeroControle", 0, "Select Count(NumeroControle) as NumeroControle from tab_preVenda where NumeroControle = '" & NumeroControle.ToUpper().Replace("'", "''") & "' and (isnull(emitido,0) <> 1 and status <> 2)", "Cod")) > 0 Then
                            Return "Erro: Número de Atendimento já utilizado em outra venda não entregue, verifique."
                        End If
                    End If
                End If
            End If
        End If


        ' A finished pre-sale cannot be overwritten. The Servidor path judges this by status = 1,
        ' and the other path judges it by emitido = 1.
        If codPreVenda > 0 Then
            If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
                If RetornaZero(PegaCampo("TAB_PreVenda", "status", codPreVenda, "", "Cod")) = 1 Then
                    Return "Erro: Pré-Venda Cod: [" & codPreVenda & "] já finalizada. Para realizar a venda click em " & Chr(34) & "Nova Venda" & Chr(34) & "!"
                End If
            Else
                If RetornaZero(PegaCampo("TAB_PreVenda", "emitido", codPreVenda, "", "Cod")) = 1 Then
                    Return "Erro: Pré-Venda Cod: [" & codPreVenda & "] já finalizada. Para realizar a venda click em " & Chr(34) & "Nova Venda" & Chr(34) & "!"
                End If
            End If
        End If

        ' On the server path nothing is written locally, and the message from WS.GravaPreVenda is
        ' returned unchanged.
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Dim ds As New DataSet
            ds.DataSetName = "Itens"
            Dim dt As DataTable = ConvertToDataTable(itensVenda)
            ' Lots are sent in their own DataSet built by ConvertTabelaLotes, so the item table
            ' drops its Lotes collection column.
            If dt.Columns.Contains("Lotes") Then
                dt.Columns.Remove("Lotes")
            End If
            ds.Tables.Add(dt)

            Dim dsLotes As New DataSet
            dsLotes.DataSetName = "Lotes"
            dt = ConvertTabelaLotes(itensVenda)
            dsLotes.Tables.Add(dt)

            Dim dsParcelas As New DataSet
            dsParcelas.DataSetName = "Parcelas"
            dt = ConvertToDataTable(parcelasVenda)
            dsParcelas.Tables.Add(dt)

            ' For a named customer, the free-typed name and CPF/CNPJ are cleared before sending.
            ' Only the consumer-final customer carries them, as in the local path below.
            If CodClientes <> Configuracao.CodClientesConsumidorFinal Then
                If Not String.IsNullOrEmpty(DescricaoCliente) Then DescricaoCliente = ""
                If Not String.IsNullOrEmpty(CNPJCPFCliente) Then CNPJCPFCliente = ""
            End If
            ' The control number is upper-cased, matching how the duplicate check compares it.
            Mensagem = WS.GravaPreVenda(Configuracao.CodEmpresas, Now, CodClientes, Configuracao.CodTerminal, codVendedores, codPreVenda, NumeroControle.ToUpper, Observacoes, CodNaturezaOperacao, ds, dsParcelas,
                                        Configuracao.ImprimirPreVenda, Origem, dsLotes, DescricaoCliente, CNPJCPFCliente, ValorFrete, "", 0, 0, ValorDesconto, PercentualDesconto, ValorAcrescimo, PercetualAcrescimo, ValorDescontoPromocoes, False, codCondicaoPagamento, codVendedorAuxiliar)
            Return Mensagem

        Else
            ' The four tables are reserved for this terminal before any code is taken. Every
            ' return from here on calls LiberarTabelas to release them.
            Dim tabelas As New ArrayList
            tabelas.Add("TAB_PreVenda")
            tabelas.Add("TAB_PreVendaItens")
            tabelas.Add("TAB_PreVendaTitulos")
            tabelas.Add("TAB_PreVendaItensLote")

            modiDB.UsarTabelas(tabelas, Configuracao.CodTerminal, 300)

            Dim campos As New ArrayList
            Dim valores As New ArrayList
            Dim valorCodigo As String = ""
            Dim lista As New ArrayList
            Dim UpdateVenda As Boolean = False


            ' Deletes for an edit are queued first. Lots are removed before items because their
            ' subquery selects the pre-sale's item codes, which must still exist when it runs.
            If codPreVenda > 0 Then
                UpdateVenda = True
                lista.Add("Delete From TAB_PreVendaItensLote Where CodPreVendaItens in (Select Cod from TAB_PreVendaItens where CodPreVenda = " & codPreVenda & ")")
                lista.Add("Delete From TAB_PreVendaItens Where CodPrevenda = " & codPreVenda)
                lista.Add("Delete From TAB_PreVendaTitulos Where CodPrevenda = " & codPreVenda)
            Else
                codPreVenda = modiDB.NovoCodigo("TAB_PreVenda", "Cod", "")
            End If

            ' Item and lot codes are read once and then counted up in memory. For example, a
            ' starting item code of 500 with three items gives 500, 501 and 502.
            Dim codPreVendaItem As Integer = modiDB.NovoCodigo("TAB_PreVendaItens", "Cod", "")
            Dim codPreVendaItemLote As Integer = modiDB.NovoCodigo("TAB_PreVendaItensLote", "Cod", "")

            'Inclusão de var, o erro de pulo de código em pré-venda tem a ver com a remoção da operação atômica ( Muito rápido as vezes o servidor fica lento, e pula muito código......)
            For Each item As ItemVenda In itensVenda

                campos.Clear()
                valores.Clear()
                campos.Add("CodPreVenda")
                valores.Add(codPreVenda)
                campos.Add("CodProdutos")
                valores.Add(item.CodProdutos)
                ' Only product code 999999 stores the description typed for the item.
                If item.CodProdutos = 999999 Then
                    campos.Add("DescricaoProduto")
                    valores.Add(item.Descricao)
                End If
                campos.Add("Quantidade")
                valores.Add(item.Quantidade)
                campos.Add("Preco")
                valores.Add(item.ValorUnitario)
                '4104 - > Os valores do item não podem ser zerados, serão zerados quando imprimir o orçamento a fim de evitar que o usuário passe algum erro financeiro pro cliente. - 04/10/2017
                campos.Add("AcrescimoValor")
                valores.Add(0)
                campos.Add("DescontoValor")
                valores.Add(0)
                campos.Add("PercentualDesconto")
                valores.Add(item.PercentualDesconto)
                campos.Add("Total")
                valores.Add(item.ValorTotal)
                campos.Add("ObservacoesNF")
                valores.Add(item.ObservacoesNF)
                campos.Add("CodProdutosGradeTipo")
                valores.Add(item.CodProdutosGradeTipo)
                campos.Add("CodRegrasPromocoes")
                valores.Add(item.CodRegrasPromocoes)
                campos.Add("PercentualDescontoRegraPromocao")
                valores.Add(item.PercentualDescontoRegraPromocao)
                campos.Add("ValorDescontoUnitarioRegraPromocao")
                valores.Add(item.ValorDescontoUnitarioRegraPromocao)
                campos.Add("PrecoTabela")
                valores.Add(item.PrecoTabela)

                ' The returned text is either an error or a statement that is queued in lista. On
                ' an error, nothing queued (the deletes included) has run yet, so returning leaves
                ' the stored pre-sale untouched.
                valorCodigo = modiDB.GravaDados("TAB_PreVendaItens", False, codPreVendaItem, "", True, campos, valores, "Cod", False, False, "", Nothing)
                If VerificaErro(valorCodigo) <> "" Then
                    modiDB.LiberarTabelas(Configuracao.CodTerminal)
                    Return valorCodigo
                Else
                    lista.Add(valorCodigo)
                End If

                ' CodProdutosGradeTipo takes precedence over the item's Lotes list. Items that
                ' have neither get no lot row.
                If RetornaZero(item.CodProdutosGradeTipo) > 0 Or item.Lotes.Count > 0 Then

                    If RetornaZero(item.CodProdutosGradeTipo) > 0 Then

                        ' The grade type becomes a single lot row that carries the item's full
                        ' quantity, linked to the current item code.
                        valorCodigo = GravaPreVendaLote(codPreVendaItemLote, codPreVendaItem, item.CodProdutosGradeTipo, item.Quantidade)
                        If VerificaErro(valorCodigo) <> "" Then
                            modiDB.LiberarTabelas(Configuracao.CodTerminal)
                            Return valorCodigo
                        Else
                            lista.Add(valorCodigo)
                        End If
                        ' The lot counter runs across all items, so lot codes stay unique for the
                        ' whole call.
                        codPreVendaItemLote += 1

                    Else

                        For Each lote As ItemVendaLotes In item.Lotes
                            ' Each lot entry becomes its own row with its own quantity, all linked
                            ' to the same item code.
                            valorCodigo = GravaPreVendaLote(codPreVendaItemLote, codPreVendaItem, lote.Lote, lote.Quantidade)
                            If VerificaErro(valorCodigo) <> "" Then
                                modiDB.LiberarTabelas(Configuracao.CodTerminal)
                                Return valorCodigo
                            Else
                                lista.Add(valorCodigo)
                            End If
                            codPreVendaItemLote += 1
                        Next

                    End If

                End If

                ' The item code is advanced only after its lots are queued, so those lots refer to
                ' the right item.
                codPreVendaItem += 1

            Next

            ' Installment codes are read after all items are queued and are counted up in memory
            ' like the item codes.
            Dim codPreVendaTitulo As Integer = modiDB.NovoCodigo("TAB_PreVendaTitulos", "Cod", "")

            For Each parcela As ParcelasVenda In parcelasVenda

                campos.Clear()
                valores.Clear()
                campos.Add("CodPreVenda")
                valores.Add(codPreVenda)
                campos.Add("Data")
                valores.Add(parcela.Data)
                campos.Add("Valor")
                valores.Add(parcela.Valor)
                campos.Add("codFormasPagamento")
                valores.Add(parcela.CodFormasPagamento)
                campos.Add("CodBandeirasCartao")
                valores.Add(parcela.CodBandeirasCartao)
                campos.Add("CodBancos")
                valores.Add(parcela.CodBancos)
                campos.Add("ChequeNumero")
                valores.Add(parcela.ChequeNumero)
                campos.Add("IDTransacaoCartao")
                ' RetornaBranco is applied to the card transaction ID and NSU before they are
                ' stored.
                valores.Add(RetornaBranco(parcela.IDTransacaoCartao))
                campos.Add("NSUCartao")
                valores.Add(RetornaBranco(parcela.NSUCartao))
                campos.Add("TipoCartao")
                valores.Add(parcela.TipoCartao)
                campos.Add("ParcelaCartao")
                valores.Add(parcela.ParcelaCartao)
                campos.Add("TotalParcelasCartao")
                valores.Add(parcela.TotalParcelasCartao)
                campos.Add("ValorTotalParcelamento")
                valores.Add(parcela.ValorTotalParcelamento)
                campos.Add("DataTransacaoTef")  'Para que quando criado o Id da TED já tenha Data definida.
                ' The date and time are stored as text in day/month/year and 24-hour formats,
                ' taken from the clock when each installment is built.
                valores.Add(String.Format("{0:dd/MM/yyyy}", Date.Now))
                campos.Add("HoraTransacaoTef")  'Para que quando criado o Id da TED já tenha Hora definida. 
                valores.Add(String.Format("{0:HH:mm:ss}", Date.Now))
                campos.Add("TransacaoPOS")
                valores.Add(parcela.UtilizaPos)
                ' The Pix ID, acquirer network and finalization code columns are added only when a
                ' value exists. Otherwise they are left out of the statement.
                If Not String.IsNullOrWhiteSpace(parcela.IDTransacaoPix) Then
                    campos.Add("IDTransacaoPix")
                    valores.Add(parcela.IDTransacaoPix)
                End If

                If parcela.RedeAdquirente IsNot Nothing Then
                    campos.Add("RedeAdquirenteTef")
                    valores.Add(parcela.RedeAdquirente)
                End If

                If parcela.CodigoFinalizacaoTransacaoCartao IsNot Nothing Then
                    campos.Add("CodigoFinalizacaoTransacaoCartao")
                    valores.Add(parcela.CodigoFinalizacaoTransacaoCartao)
                End If

                valorCodigo = modiDB.GravaDados("TAB_PreVendaTitulos", False, codPreVendaTitulo, "", True, campos, valores, "Cod", False, False, "", Nothing)
                If VerificaErro(valorCodigo) <> "" Then
                    modiDB.LiberarTabelas(Configuracao.CodTerminal)
                    Return valorCodigo
                Else
                    lista.Add(valorCodigo)
                End If
                codPreVendaTitulo += 1

            Next

            ' The header is queued after the item and installment statements, so it runs last in
            ' the batch.
            campos.Clear()
            valores.Clear()

            campos.Add("CodEmpresas")
            valores.Add(Configuracao.CodEmpresas)
            campos.Add("NumeroControle")
            valores.Add(NumeroControle.ToUpper)
            campos.Add("CodClientes")
            valores.Add(CodClientes)
            ' As on the server path, the descriptive customer fields are stored only for the
            ' consumer-final customer and only when they are not empty.
            If CodClientes = Configuracao.CodClientesConsumidorFinal Then
                If Not String.IsNullOrEmpty(DescricaoCliente) Then
                    campos.Add("DescricaoCliente")
                    valores.Add(DescricaoCliente)
                End If
                If Not String.IsNullOrEmpty(CNPJCPFCliente) Then
                    campos.Add("CNPJCPFCliente")
                    valores.Add(CNPJCPFCliente)
                End If
            End If
            campos.Add("CodNaturezaOperacao")
            valores.Add(CodNaturezaOperacao)
            campos.Add("Status")
            ' Status, Integrado and Entregue are reset on every save, edits included. This puts
            ' the pre-sale back into the open state that the control-number check looks for.
            valores.Add(0)
            campos.Add("Data")
            valores.Add(Now)
            campos.Add("codFuncionarios")
            valores.Add(codVendedores)
            campos.Add("CodFuncionariosAuxiliar")
            valores.Add(codVendedorAuxiliar)
            campos.Add("Observacoes")
            valores.Add(Observacoes)
            campos.Add("Integrado")
            valores.Add(0)
            campos.Add("Entregue")
            valores.Add("N")
            campos.Add("CodTerminal")
            valores.Add(Configuracao.CodTerminal)
            ' DataHoraVenda is added only on insert. An update leaves it out of the field list.
            If Not UpdateVenda Then
                campos.Add("DataHoraVenda")
                valores.Add(Format(Now, "dd/MM/yyyy HH:mm:ss"))
            End If

            campos.Add("IDVenda")
            ' A new IDVenda is generated on every save, including updates.
            valores.Add(modiDB.GeraNewId()) ' Codigo de identificação da Pré Venda - Criado para integração com ERPs Externos

            campos.Add("ValorContabil")
            ' ValorContabil is the sum of the items' ValorTotalLiquido. The result is text whose
            ' separators follow the current culture; for example, 1234.5 becomes "1,234.50" with a
            ' comma group separator and "1.234,50" under pt-BR.
            valores.Add(Format(itensVenda.Sum(Function(x) x.ValorTotalLiquido), "###,##0.00"))

            campos.Add("ValorDescontoPromocoes")
            valores.Add(ValorDescontoPromocoes)
            campos.Add("DescontoValor")
            valores.Add(ValorDesconto)
            campos.Add("DescontoPercentual")
            valores.Add(PercentualDesconto)
            campos.Add("ValorFrete")
            ' The freight value is formatted with the same pattern as ValorContabil.
            valores.Add(Format(ValorFrete, "###,##0.00"))
            campos.Add("UsuarioLiberacaoLimiteCredito")
            valores.Add(UsuarioLiberacaoLimiteCredito)
            campos.Add("CodUsuariosCriacao")    '06/08/2021 ONT-793
            valores.Add(Configuracao.CodUsuarioLogado)
            campos.Add("UsuarioLiberacaoSaldoDevedor")
            valores.Add(UsuarioLiberacaoSaldoDevedor)
            campos.Add("EmailEnviado")
            valores.Add(0)
            campos.Add("NaoEnviaCpfCnpjSefaz")
            valores.Add(NaoEnviaCpfCnpjSefaz)
            '4104 - > O codCondicaoPagamento foi removido pois já está sendo gravado em conjunto nas parcelas de pagamento. - 04/10/2017

            valorCodigo = modiDB.GravaDados("TAB_PreVenda", UpdateVenda, codPreVenda, "", True, campos, valores, "Cod", False, False, "", Nothing)
            ' Here the statement is tested with VerificaErro, as the item rows are. After the
            ' batch runs, only the "Erro: " prefix counts as failure.
            If VerificaErro(valorCodigo) <> "" Then
                modiDB.LiberarTabelas(Configuracao.CodTerminal)
                Return valorCodigo
            Else

                Dim etapas As String()
                lista.Add(valorCodigo)
                ' The queued list becomes a String array in order: deletes, items and lots,
                ' installments, and then the header.
                etapas = lista.ToArray(Type.GetType("System.String"))
                ' All queued statements run in one call. After this point only the "Erro: "
                ' prefix, matched case-sensitively, counts as a failure.
                valorCodigo = modiDB.VariasEtapasSQL(etapas, False)

                If InStr(valorCodigo, "Erro: ", CompareMethod.Binary) <> 0 Then
                    modiDB.LiberarTabelas(Configuracao.CodTerminal)
                    Return valorCodigo
                Else
                    modiDB.LiberarTabelas(Configuracao.CodTerminal)
                    ' On success the Integer code is returned as text, so callers get "1234" for
                    ' pre-sale 1234, or "Erro: ..." text otherwise.
                    Return codPreVenda
                End If
            End If


        End If

    End Function
    ''' <summary>
    ''' Builds one lot row with the same GravaDados flags as the item rows, so the caller queues the
    ''' returned text or tests it for an error. The result is also left in Mensagem.
    ''' </summary>
    Private Function GravaPreVendaLote(ByVal codPreVendaItensLote As Integer, ByVal codPreVendaItens As Integer, ByVal lote As String, ByVal quantidade As Decimal) As String

        Dim campos As New ArrayList
        Dim valores As New ArrayList

        campos.Clear()
        valores.Clear()
        campos.Add("CodPreVendaItens")
        valores.Add(codPreVendaItens)
        campos.Add("Lote")
        valores.Add(lote)
        campos.Add("Quantidade")
        valores.Add(quantidade)

        Mensagem = modiDB.GravaDados("TAB_PreVendaItensLote", False, codPreVendaItensLote, "", True, campos, valores, "Cod", False, False, "", Nothing)
        Return Mensagem


    End Function


    ''' <summary>
    ''' First inserts a cancellation record with code 0 and different GravaDados flags than the
    ''' pre-sale writes. Only when that result has no "Erro" anywhere (case-sensitive) does it call
    ''' CancelaPreVenda with the same code and reason. It returns whichever message came last.
    ''' </summary>
    Public Function GravarCancelamentoNota(ByVal codPreVenda As Integer, ByVal motivo As String) As String
        Dim campos As New ArrayList
        Dim valores As New ArrayList

        campos.Add("CodPreVenda")
        valores.Add(codPreVenda)
        campos.Add("Motivo")
        valores.Add(motivo)
        campos.Add("CodUsuariosCriacao")    '06/08/2021 ONT-793
        valores.Add(Configuracao.CodUsuarioLogado)
        campos.Add("Integrado")
        valores.Add(0)

        Mensagem = modiDB.GravaDados("TAB_NotasCanceladas", False, 0, "", False, campos, valores, "Cod", False, True, "", Nothing)
        If InStr(Mensagem, "Erro", CompareMethod.Binary) = 0 Then Mensagem = CancelaPreVenda(codPreVenda, motivo)

        Return Mensagem
    End Function


    ''' <summary>
    ''' Builds one column per property of T through TypeDescriptor and one row per element. An empty
    ''' list gives a table with columns but no rows.
    ''' </summary>
    Function ConvertToDataTable(Of T)(data As IList(Of T)) As DataTable
        Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))
        Dim table As DataTable = New DataTable()

        For Each prop As PropertyDescriptor In properties
            ' Nullable property types are replaced by their underlying type because DataColumn
            ' does not accept Nullable(Of ...) types. For example, a property of type Decimal?
            ' becomes a Decimal column.
            table.Columns.Add(prop.Name, If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType))
        Next

        For Each item As T In data
            Dim row As DataRow = table.NewRow()

            For Each prop As PropertyDescriptor In properties
                ' A property that returns Nothing is stored as DBNull.Value, which is how a
                ' DataRow represents a missing value.
                row(prop.Name) = If(prop.GetValue(item), DBNull.Value)
            Next

            table.Rows.Add(row)
        Next

        Return table
    End Function

#End Region


End Class
