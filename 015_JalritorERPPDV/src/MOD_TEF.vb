' Manages the card payments made through TEF for the sale in progress, whose installments are
' stored in a serialized ParcelasVenda file. Most public methods first check the PDV configuration
' and return early when TEF is off or set to SemTEF. They then read the file, act on the card
' installments and write the file back. ConfirmaTransacaoPendenteTEF runs at the start of both
' removal and cancellation, so pending confirmations are sent before any installment leaves the
' file. Cancellation builds a Cancelamento request and prints or returns the receipt, while
' ImprimirTransacaoTEF reprints the stored card receipts.
Imports System.Linq
Imports System.Text
Imports Jalritor.ERP.PDV.Entidades
Imports Jalritor.Integracoes
Imports Jalritor.NF_e

Public Class MOD_TEF

#Region "Variaveis"

    ''' <summary>
    ''' Supplies the configuration (TEF flag and type, TEF directory, company code, printer model)
    ''' and the lookup helpers used by the methods below; each MOD_TEF instance builds its own.
    ''' </summary>
    Private modiPDV As MOD_PDV = New MOD_PDV()

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Confirms through the TEF library every card installment marked UtilizaTef whose
    ''' TEFConfirmado flag is still False. It then saves the updated flags to the installments file.
    ''' The file is rewritten only when at least one such card installment exists.
    ''' </summary>
    Public Sub ConfirmaTransacaoPendenteTEF()

        Try

            If modiPDV.Configuracao.UtilizaTef = False Then
                Return
            End If

            If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF Then
                Return
            End If

            Dim list_parcelas As New List(Of ParcelasVenda)

            Serializacao(Of ParcelasVenda).Deserialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

            Dim list_where = (From p In list_parcelas Where p.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão AndAlso p.UtilizaTef = True).ToList

            If list_where.Count > 0 Then

                Dim tipo As Jalritor.TEF.Enumerados.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF
                Dim cnpj As Object = String.Empty
                ' Maps the configured TEF type to the type that Transacao is created with, and
                ' only the first case also looks up the company CNPJ. Any configured type not
                ' listed leaves tipo as SemTEF and cnpj empty.
                Select Case modiPDV.Configuracao.TipoTEF

                    Case Jalritor.TEF.Enumerados.TipoTEF.Getnet
                        tipo = Jalritor.TEF.Enumerados.TipoTEF.PayGo
                        cnpj = modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_Empresas", "CNPJ", modiPDV.Configuracao.CodEmpresas, "", "Cod"))

                    Case Jalritor.TEF.Enumerados.TipoTEF.Stone
                        tipo = Jalritor.TEF.Enumerados.TipoTEF.Ppbanrisul

                    Case Jalritor.TEF.Enumerados.TipoTEF.Cielo
                        tipo = Jalritor.TEF.Enumerados.TipoTEF.Cielo

                End Select

                Dim transacaoTef As New Jalritor.TEF.Transacao(modiPDV.Configuracao.DiretorioTEF, tipo, cnpj, modiPDV.Configuracao.InformacoesSubAdquirenciaTEF)

                For Each ite In list_where

                    ' Installments confirmed in an earlier run are skipped, so calling this method
                    ' repeatedly does not confirm the same sale twice.
                    If ite.TEFConfirmado = False Then
                        transacaoTef.ConfirmacaoVenda(ite.CodigoFinalizacaoTransacaoCartao, String.Empty, ite.RedeAdquirente, ite.NSUCartao, ite.IDTransacaoCartao, True)
                    End If

                    ite.TEFConfirmado = True

                    ' Marks every installment that shares this transaction ID as confirmed, so a
                    ' later installment of the same split card payment skips a second
                    ' ConfirmacaoVenda call. Example: installments A and B, both with ID 7 and
                    ' both unconfirmed, produce a single confirmation, sent for A.
                    Dim temp_list = (From comprovante In list_where Where comprovante.IDTransacaoCartao.Equals(ite.IDTransacaoCartao)).ToList

                    temp_list.ForEach(Sub(x) x.TEFConfirmado = True)

                Next

                Serializacao(Of ParcelasVenda).Serialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

            End If

        Catch ex As Exception

            ' Rethrows a plain Exception with the same message and keeps the original as
            ' InnerException, so the caller can still reach the underlying failure.
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Drops the installments of Parcela's card transaction from the installments file without
    ''' asking the TEF library to cancel anything. When VendaFinalizada is True the file is left
    ''' untouched. Every path returns an empty string.
    ''' </summary>
    Public Function ExcluirFormasPagamentoTransacaoTEF(Parcela As ParcelasVenda, VendaFinalizada As Boolean) As String

        Dim msgComprovante As String = String.Empty

        Try

            If modiPDV.Configuracao.UtilizaTef = False Then
                Return msgComprovante
            End If

            If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF Then
                Return msgComprovante
            End If

            ' Runs before the file is read, so the confirmations are already saved and the list
            ' read next carries the updated TEFConfirmado flags.
            ConfirmaTransacaoPendenteTEF()

            Dim list_parcelas As New List(Of ParcelasVenda)
            Dim list_where As New List(Of ParcelasVenda)

            If VendaFinalizada = False Then

                Serializacao(Of ParcelasVenda).Deserialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

                ' Matches on IDTransacaoCartao so that all installments of a card payment split
                ' across several installments are removed together.
                list_where = (From p In list_parcelas Where p.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And p.IDTransacaoCartao.Equals(Parcela.IDTransacaoCartao)).ToList

            End If

            If VendaFinalizada = False Then

                For Each ite In list_where
                    list_parcelas.Remove(ite)
                Next

                Serializacao(Of ParcelasVenda).Serialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

            End If

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

        Return msgComprovante

    End Function

    ''' <summary>
    ''' Cancels one card transaction through the TEF library and handles its receipt. For an open
    ''' sale it cancels the total of all card installments that share Parcela's transaction ID,
    ''' prints the receipt at once and removes those installments from the file. For a finalized
    ''' sale it cancels Parcela.Valor, leaves the file alone and returns both receipt copies as
    ''' text.
    ''' </summary>
    Public Function CancelaTransacaoTEF(Parcela As ParcelasVenda, VendaFinalizada As Boolean) As String

        Dim msgComprovante As String = String.Empty

        Try

            If modiPDV.Configuracao.UtilizaTef = False Then
                Return msgComprovante
            End If

            If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF Then
                Return msgComprovante
            End If

            ConfirmaTransacaoPendenteTEF()

            Dim list_parcelas As New List(Of ParcelasVenda)
            Dim list_where As New List(Of ParcelasVenda)

            If VendaFinalizada = False Then

                Serializacao(Of ParcelasVenda).Deserialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

                list_where = (From p In list_parcelas Where p.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And p.IDTransacaoCartao.Equals(Parcela.IDTransacaoCartao)).ToList

            End If

            Dim obj_cancelamento As New Jalritor.TEF.Entidades.Cancelamento
            obj_cancelamento.NSUCartao = Parcela.NSUCartao
            ' Example: an open sale whose card transaction is split into installments of 30 and 20
            ' sends a cancellation of 50, while a finalized sale sends only the value of the given
            ' Parcela.
            obj_cancelamento.Valor = If(VendaFinalizada = False, list_where.Sum(Function(x) x.Valor), Parcela.Valor)
            obj_cancelamento.Data = Parcela.DataTransacaoTef
            obj_cancelamento.Hora = Parcela.HoraTransacaoTef
            obj_cancelamento.RedeAdquirente = Parcela.RedeAdquirente

            Dim tipo As Jalritor.TEF.Enumerados.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF
            Dim cnpj As String = String.Empty
            Select Case modiPDV.Configuracao.TipoTEF

                Case Jalritor.TEF.Enumerados.TipoTEF.Getnet
                    tipo = Jalritor.TEF.Enumerados.TipoTEF.PayGo
                    cnpj = modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_Empresas", "CNPJ", modiPDV.Configuracao.CodEmpresas, "", "Cod"))

                Case Jalritor.TEF.Enumerados.TipoTEF.Stone
                    tipo = Jalritor.TEF.Enumerados.TipoTEF.Ppbanrisul

                Case Jalritor.TEF.Enumerados.TipoTEF.Cielo
                    tipo = Jalritor.TEF.Enumerados.TipoTEF.Cielo

            End Select

            Dim transacaoTef As New Jalritor.TEF.Transacao(modiPDV.Configuracao.DiretorioTEF, tipo, cnpj, modiPDV.Configuracao.InformacoesSubAdquirenciaTEF)

            ' A Nothing result skips all receipt handling, but for an open sale the matching
            ' installments are still removed from the file below.
            Dim Comprovante As Jalritor.TEF.Entidades.Impressao = transacaoTef.Cancelamento(obj_cancelamento, True)

            If Comprovante IsNot Nothing Then

                If VendaFinalizada = False Then

                    Dim cImpressao As New Impressao.Comprovante

                    ' The SAT_SaveBox model gets each receipt copy as a separate print job. Every
                    ' other model gets both copies in one job, separated by a blank line.
                    If modiPDV.Configuracao.ModeloImpressora = ModeloImpressora_NFCE.SAT_SaveBox Then
                        cImpressao.Imprimir(Comprovante.FirstVia, False)
                        cImpressao.Imprimir(Comprovante.SecondVia, False)
                    Else
                        Dim cancelamento As String = Comprovante.FirstVia & Environment.NewLine & Environment.NewLine
                        cancelamento &= Comprovante.SecondVia

                        cImpressao.Imprimir(cancelamento, False)
                    End If

                Else
                    msgComprovante = Comprovante.FirstVia & Environment.NewLine & Environment.NewLine & Comprovante.SecondVia

                End If

            End If

            If VendaFinalizada = False Then

                For Each ite In list_where
                    list_parcelas.Remove(ite)
                Next

                Serializacao(Of ParcelasVenda).Serialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

            End If

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

        Return msgComprovante

    End Function

    ''' <summary>
    ''' Cancels a list of card installments one at a time through the single-installment overload,
    ''' then prints all collected receipt text together at the end. For a finalized sale with a
    ''' positive cod, it also passes each cancelled transaction to CancelaTefFormasPagamentoNFCe.
    ''' </summary>
    Public Sub CancelaTransacaoTEF(Parcelas As List(Of ParcelasVenda), VendaFinalizada As Boolean, Optional cod As Integer = 0)

        Dim msgComprovante As String = String.Empty

        Try

            For Each item In Parcelas

                ' An empty RedeAdquirente stops the whole loop, and installments cancelled before
                ' it stay cancelled.
                If String.IsNullOrEmpty(item.RedeAdquirente) = True Then
                    Throw New Exception("Rede Adquirente não informada")
                End If

                ' Adds a blank-line separator only between receipts, never before the first one.
                If String.IsNullOrEmpty(msgComprovante) = False Then
                    msgComprovante &= Environment.NewLine & Environment.NewLine
                End If

                msgComprovante &= CancelaTransacaoTEF(item, VendaFinalizada)

                If VendaFinalizada And cod > 0 Then
                    modiPDV.CancelaTefFormasPagamentoNFCe(cod, item.IDTransacaoCartao)
                End If

            Next

            Dim cImpressao As New Impressao.Comprovante

            cImpressao.Imprimir(msgComprovante, False)

        Catch ex As Exception

            ' Prints the receipts gathered before the failure, so transactions that were already
            ' cancelled still get a printed receipt before the error propagates.
            If String.IsNullOrEmpty(msgComprovante) = False Then
                Dim cImpressao As New Impressao.Comprovante
                cImpressao.Imprimir(msgComprovante, False)
            End If

            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Collects the stored customer and establishment receipts of every card installment that uses
    ''' TEF and returns them as a two-item list: index 0 holds the customer copies and index 1 the
    ''' establishment copies. When RetornaTexto is False both are also printed. With TEF off or no
    ''' such installments, the list is empty and nothing prints.
    ''' </summary>
    Public Function ImprimirTransacaoTEF(Optional RetornaTexto As Boolean = False) As List(Of String)

        Dim lst_retorno As New List(Of String)

        Try

            If modiPDV.Configuracao.UtilizaTef = False Then
                Return lst_retorno
            End If

            If modiPDV.Configuracao.TipoTEF = Jalritor.TEF.Enumerados.TipoTEF.SemTEF Then
                Return lst_retorno
            End If

            Dim list_parcelas As New List(Of ParcelasVenda)

            Serializacao(Of ParcelasVenda).Deserialize(list_parcelas, Enumerados.pathArquivo.ParcelasVenda)

            Dim list_where = (From p In list_parcelas Where p.CodFormasPagamento = Entidades.Enumerados.FormasPagto.Cartão And p.UtilizaTef = True).ToList

            If list_where.Count > 0 Then

                Dim sb_comprovanteCliente As New StringBuilder
                Dim sb_comprovanteEstabelecimento As New StringBuilder

                ' Groups by IDTransacaoCartao and takes the receipts from the first installment of
                ' each group, so a card payment split over several installments appears once.
                ' Example: installments with IDs 5, 5 and 9 give two receipts in each string.
                Dim group_cartao As Object = list_where.GroupBy(Function(x) x.IDTransacaoCartao).Select(Function(y) New With {.ComprovanteCartaoCliente = y.First.ComprovanteCartaoCliente, .ComprovanteCartaoEstabelecimento = y.First.ComprovanteCartaoEstabelecimento}).ToList

                For Each itens In group_cartao

                    sb_comprovanteCliente.AppendLine(itens.ComprovanteCartaoCliente)

                    sb_comprovanteEstabelecimento.AppendLine(itens.ComprovanteCartaoEstabelecimento)

                Next

                lst_retorno.Add(sb_comprovanteCliente.ToString)
                lst_retorno.Add(sb_comprovanteEstabelecimento.ToString)

                If RetornaTexto = False Then
                    Dim cImpressao As New Impressao.Comprovante

                    For i As Integer = 0 To lst_retorno.Count - 1
                        cImpressao.Imprimir(lst_retorno(i), True)
                    Next
                End If

            End If

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

        Return lst_retorno

    End Function

#End Region

End Class
