' Prints a sale receipt either straight to a receipt printer or as a PDF file, with optional
' extras for instalments, a payment booklet (carnê) and card-payment (TEF) slips. The public
' Imprimir loads the sale's header, items and payments through modiPDV and calls the private
' Imprimir, which formats the customer document and coupon number and chooses the output mode from
' the configured printer model. ImprimirReportViewer fills the class-level view-model lists. The
' GerarReportViewer functions then load embedded report definitions into the one shared rptViewer
' and bind those lists, and LocalReport_SubreportProcessing feeds the same lists to the
' subreports. Because filling and rendering share these fields, the lists must be filled before
' any GerarReportViewer call.
Imports System.IO
Imports Jalritor.ERP.PDV.Impressao.Impressoras
Imports Jalritor.ERP.PDV.Impressao.Impressoras.ModelView
Imports Jalritor.Util.Forms.Generico
Imports Jalritor.Util
Imports Microsoft.Reporting.WebForms
Imports Jalritor.ERP.PDV.Entidades
Imports System.Web.UI
Imports Jalritor.Util.Forms.Impressao
Imports Evvavex.Util

Namespace Impressao

    Public Class ComprovanteVenda
        ''' <summary>
        ''' Source of every configuration value used here (printer model, copy count, printer name,
        ''' company name, booklet message) and of the sale data read by the public Imprimir.
        ''' </summary>
        Dim modiPDV As New MOD_PDV
        ''' <summary>
        ''' Header rows bound as the main dataset: one entry for a printed copy, one per copy for a
        ''' PDF. GerarReportViewerParcelas reads the total from element 0, so this list must be
        ''' filled before that call.
        ''' </summary>
        Dim listComprovanteVenda As List(Of MV_ComprovanteVenda)
        Dim listComprovanteVendaProdutos As List(Of MV_ComprovanteVendaProdutos)
        Dim listComprovanteVendaFormaPag As List(Of MV_ComprovanteVendaFormaPag)
        Dim listComprovanteVendaParcelamentos As List(Of MV_ComprovanteVendaParcelamentos)
        Dim listComprovanteVendaCarne As List(Of MV_ComprovanteVendaCarne)
        ''' <summary>
        ''' Only assigned when TEF texts are given. GerarReportViewer derives the ImprimeTEF
        ''' parameter from whether this field is Nothing.
        ''' </summary>
        Dim listComprovanteTEF As List(Of MV_ComprovanteTEF)
        ''' <summary>
        ''' A single viewer reused by every GerarReportViewer function. Each call reloads its
        ''' definition and data sources, so the returned instance is only valid until the next such
        ''' call.
        ''' </summary>
        Friend WithEvents rptViewer As New Microsoft.Reporting.WebForms.ReportViewer


        ''' <summary>
        ''' Returns an empty string on success and also when receipt printing is turned off in
        ''' configuration. On any exception it returns the exception message, so callers read a
        ''' non-empty result as an error.
        ''' </summary>
        Private Function Imprimir(ByVal ItemVenda As List(Of ItemVenda), ByVal Parcelas As List(Of ParcelasVenda), ByVal Cliente As String, ByVal CPFCNPJCliente As String, ByVal Vendedor As String, ByVal NumeroCupom As String,
                                  Optional ByVal Desconto As Decimal = 0, Optional ByVal Acrescimo As Decimal = 0, Optional ByVal ListTextoTEF As List(Of String) = Nothing, Optional ByVal Observacoes As String = "",
                                  Optional ByVal Frete As Decimal = 0, Optional ByVal Natureza As String = "", Optional ByVal EnderecoCliente As String = "", Optional ByVal ClienteDescricaoCodigo As String = "") As String
            If Not modiPDV.Configuracao.ImprimirComprovanteVenda Then
                Return String.Empty
            End If
            Try
                If Not String.IsNullOrWhiteSpace(CPFCNPJCliente) Then
                    CPFCNPJCliente = FormatHelper.CPF_CNPJ(CPFCNPJCliente)
                End If
                ' CInt then six-digit padding, e.g. "123" becomes "000123". Non-numeric input
                ' throws, and the catch below turns that into the returned message.
                NumeroCupom = Format(CInt(NumeroCupom), "000000")
                ' GPRINTER renders one PDF that holds every copy, so NumeroVia stays 0.
                ' INNERPRINTER prints one document per copy. Any other model prints nothing and
                ' still returns an empty string.
                Select Case modiPDV.Configuracao.ModeloImpressora
                    Case Jalritor.NF_e.ModeloImpressora_NFCE.GPRINTER
                        ImprimirReportViewer(True, ItemVenda, Parcelas, Cliente, CPFCNPJCliente, Vendedor, NumeroCupom, Desconto, Acrescimo, 0, ListTextoTEF, Observacoes, Frete, Natureza, EnderecoCliente, ClienteDescricaoCodigo)
                    Case Jalritor.NF_e.ModeloImpressora_NFCE.INNERPRINTER
                        ' With NumeroViasCompVenda = 3, i runs 0, 1, 2. Only copy 0 also prints
                        ' the TEF, instalment and booklet documents.
                        For i As Integer = 0 To modiPDV.Configuracao.NumeroViasCompVenda - 1
                            ImprimirReportViewer(False, ItemVenda, Parcelas, Cliente, CPFCNPJCliente, Vendedor, NumeroCupom, Desconto, Acrescimo, i, ListTextoTEF, Observacoes, Frete, Natureza, EnderecoCliente, ClienteDescricaoCodigo)
                        Next
                End Select
                Return String.Empty
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Reprints a stored sale by its note code. Returns an empty string when no header row
        ''' exists, an exception message on failure, and otherwise the private Imprimir's result.
        ''' Row values go to typed parameters through implicit conversion, so a null column surfaces
        ''' as an exception message.
        ''' </summary>
        Public Function Imprimir(ByVal CodNotas As Integer, Optional ByVal textosTEF As List(Of String) = Nothing) As String
            Try
                ' Clears leftover temporary sale, item and instalment files before the new ones
                ' are written.
                If File.Exists(Serializacao(Of Venda).CarregaPathArquivo(Enumerados.pathArquivo.Venda)) Then
                    Kill(Serializacao(Of Venda).CarregaPathArquivo(Enumerados.pathArquivo.Venda))
                End If
                If File.Exists(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ItemVendaTemporario)) Then
                    Kill(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ItemVendaTemporario))
                End If
                If File.Exists(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ParcelasVendaTemporario)) Then
                    Kill(Serializacao(Of ParcelasVenda).CarregaPathArquivo(Enumerados.pathArquivo.ParcelasVendaTemporario))
                End If

                ' Row 0 of the first table is the sale header. All header fields passed below come
                ' from that row.
                Dim dt As DataTable = modiPDV.RetornaDadosNF(CodNotas).Tables(0)
                If dt.Rows.Count > 0 Then
                    Dim itens As List(Of ItemVenda) = modiPDV.RetornaDadosNFItens(CodNotas)
                    ' The items and payments are written to the temporary paths while the receipt
                    ' prints, and are deleted again afterwards.
                    Serializacao(Of ItemVenda).Serialize(itens, Enumerados.pathArquivo.ItemVendaTemporario)
                    Dim pgto As List(Of ParcelasVenda) = modiPDV.RetornaDadosNFPagamentos(CodNotas)
                    Serializacao(Of ParcelasVenda).Serialize(pgto, Enumerados.pathArquivo.ParcelasVendaTemporario)

                    Dim retorno As String = Imprimir(itens, pgto, dt.Rows(0)("DescricaoCliente"), dt.Rows(0)("CNPJCPFCliente"), dt.Rows(0)("Funcionario"), dt.Rows(0)("NumeroNota"), dt.Rows(0)("ValorDesconto"), dt.Rows(0)("ValorAcrescimo"), textosTEF, dt.Rows(0)("Mensagem"),
                       dt.Rows(0)("ValorFrete"), dt.Rows(0)("Natureza"), dt.Rows(0)("EnderecoCliente"), dt.Rows(0)("ClienteDescricaoCodigo"))

                    ' Removal only happens on the normal return path. After an exception the files
                    ' stay until the next call's initial cleanup.
                    If File.Exists(Serializacao(Of Venda).CarregaPathArquivo(Enumerados.pathArquivo.Venda)) Then
                        Kill(Serializacao(Of Venda).CarregaPathArquivo(Enumerados.pathArquivo.Venda))
                    End If
                    If File.Exists(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ItemVendaTemporario)) Then
                        Kill(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ItemVendaTemporario))
                    End If
                    If File.Exists(Serializacao(Of ItemVenda).CarregaPathArquivo(Enumerados.pathArquivo.ParcelasVendaTemporario)) Then
                        Kill(Serializacao(Of ParcelasVenda).CarregaPathArquivo(Enumerados.pathArquivo.ParcelasVendaTemporario))
                    End If
                    Return retorno
                End If
            Catch ex As Exception
                Return ex.Message
            End Try
            ' Reached only when the header query returns no rows.
            Return String.Empty

        End Function

        ''' <summary>
        ''' Builds all view-model lists for one copy and outputs them. ImpressaoEmPDF chooses PDF
        ''' rendering over printing, and NumeroVia 0 marks the first printed copy, which alone
        ''' carries the extra documents.
        ''' </summary>
        Private Sub ImprimirReportViewer(ByVal ImpressaoEmPDF As Boolean, ByVal ItemVenda As List(Of ItemVenda), ByVal Parcelas As List(Of ParcelasVenda), ByVal Cliente As String, ByVal CPFCNPJCliente As String, ByVal Vendedor As String, ByVal NumeroCupom As String,
                                         Optional ByVal Desconto As Decimal = 0, Optional ByVal Acrescimo As Decimal = 0,
                                         Optional ByVal NumeroVia As Integer = 0, Optional ByVal ListTextoTEF As List(Of String) = Nothing, Optional ByVal Observacoes As String = "",
                                         Optional ByVal Frete As Decimal = 0, Optional ByVal Natureza As String = "", Optional ByVal EnderecoCliente As String = "", Optional ByVal ClienteDescricaoCodigo As String = "")

            'Inicio Parte Comprovante de venda
            Dim ComprovanteVenda As New MV_ComprovanteVenda
            ComprovanteVenda.DescricaoEmpresa = modiPDV.Configuracao.DescricaoEmpresa


            ' The configured message is trimmed as a whole and split on "|", and the parts are
            ' joined with CRLF. For example, "Obrigado|Volte sempre" becomes two lines. Parts are
            ' not trimmed individually.
            If modiPDV.Configuracao.CarneMensagem <> String.Empty Then
                Dim trimmedText As String() = Trim(modiPDV.Configuracao.CarneMensagem).Split("|")
                For l As Integer = 0 To trimmedText.Length - 1
                    If l = 0 Then
                        ComprovanteVenda.CarneMensagem += trimmedText(l)
                    Else
                        ComprovanteVenda.CarneMensagem += String.Format("{0}{1}", vbCrLf, trimmedText(l))
                    End If
                Next
            End If

            ' The "CPF/CNPJ" prefix is added only when a document number exists. Otherwise the
            ' field is left unset.
            If Not String.IsNullOrEmpty(CPFCNPJCliente) Then ComprovanteVenda.CPFCNPJCliente = String.Format("CPF/CNPJ {0} ", CPFCNPJCliente)
            ' The header shows ClienteDescricaoCodigo. The plain Cliente value is used only on the
            ' instalment and booklet rows.
            ComprovanteVenda.Cliente = ClienteDescricaoCodigo
            ComprovanteVenda.Vendedor = Vendedor
            ComprovanteVenda.NumeroCupom = NumeroCupom
            ' Money values are stored as strings in "#,##0.00" form, so their separators follow
            ' the current culture.
            ComprovanteVenda.Desconto = Format(Desconto, "#,##0.00")
            ComprovanteVenda.Frete = Format(Frete, "#,##0.00")
            ComprovanteVenda.Acrescimo = Acrescimo
            ComprovanteVenda.SubTotal = Format(ItemVenda.Sum(Function(x) x.ValorTotal), "#,##0.00")
            ComprovanteVenda.QtdItens = Format(ItemVenda.Sum(Function(x) x.Quantidade), "#,##0.00")
            ' The total is the subtotal string parsed back with CDbl, minus discount, plus
            ' freight; Acrescimo does not enter it. Example: items 100.00 and 50.50 give a
            ' subtotal of 150.50, and discount 10 with freight 5 gives 145.50.
            ComprovanteVenda.TotalCupon = Format(CDbl(ComprovanteVenda.SubTotal) - Convert.ToDouble(Desconto) + Convert.ToDouble(Frete), "#,##0.00")
            ComprovanteVenda.Observacoes = Observacoes
            ComprovanteVenda.EnderecoCliente = EnderecoCliente
            ComprovanteVenda.Natureza = Natureza
            listComprovanteVenda = New List(Of MV_ComprovanteVenda)
            ' For a PDF, the same header object is added once per configured copy, so the report
            ' repeats per copy. For printing it is added once, because the caller loops over
            ' copies.
            If ImpressaoEmPDF = False Then
                listComprovanteVenda.Add(ComprovanteVenda)
            Else
                For i As Integer = 1 To modiPDV.Configuracao.NumeroViasCompVenda
                    listComprovanteVenda.Add(ComprovanteVenda)
                Next
            End If

            Dim ComprovanteVendaProdutos As MV_ComprovanteVendaProdutos
            listComprovanteVendaProdutos = New List(Of MV_ComprovanteVendaProdutos)
            Dim DescLinhaUM As String = String.Empty
            For i As Integer = 0 To ItemVenda.Count - 1
                ComprovanteVendaProdutos = New MV_ComprovanteVendaProdutos
                ' The product code is zero-padded to six digits before the description. For
                ' example, code 42 with "ARROZ" gives "000042 ARROZ" (12 characters).
                DescLinhaUM = ItemVenda(i).CodProdutos.ToString().PadLeft(6, "0") & " " & ItemVenda(i).Descricao
                ' Up to 30 characters fill only the short line. From 31 to 56 characters fill only
                ' the full-width line; a 40-character text, for instance, goes to
                ' DescricaoLinhaInteira.
                If DescLinhaUM.Length <= 30 Then
                    ComprovanteVendaProdutos.Descricao = DescLinhaUM.ToUpper()
                ElseIf DescLinhaUM.Length > 56 Then
                    ComprovanteVendaProdutos.DescricaoLinhaInteira = DescLinhaUM.ToUpper.Substring(0, 56)
                    ' Above 56 characters, the first 56 go on the full-width line and the text
                    ' from index 56 on, cut to 30 characters, goes on the short line. Anything
                    ' past index 85 is not printed.
                    If DescLinhaUM.Substring(56).Length > 30 Then
                        ComprovanteVendaProdutos.Descricao = DescLinhaUM.ToUpper.Substring(56, 30)
                    Else
                        ComprovanteVendaProdutos.Descricao = DescLinhaUM.ToUpper.Substring(56)
                    End If
                Else
                    ComprovanteVendaProdutos.DescricaoLinhaInteira = DescLinhaUM.ToUpper.Substring(0)
                End If
                ComprovanteVendaProdutos.ObservacoesNF = ItemVenda(i).ObservacoesNF
                ComprovanteVendaProdutos.Quantidade = ItemVenda(i).Quantidade
                ComprovanteVendaProdutos.Unidade = ItemVenda(i).Unidade
                ComprovanteVendaProdutos.ValorUnitario = Format(ItemVenda(i).ValorUnitario, "#,##0.00")
                ComprovanteVendaProdutos.ValorTotal = ItemVenda(i).ValorTotal
                ComprovanteVendaProdutos.CodRegrasPromocoes = ItemVenda(i).CodRegrasPromocoes
                ComprovanteVendaProdutos.ValorDesconto = ItemVenda(i).ValorDesconto
                ' Both lines read the first lot, so Lotes needs at least one entry when a flag is
                ' 1. If both flags are 1, the lot/serial text replaces the grade text.
                If ItemVenda(i).ControlarGrade = 1 Then
                    ComprovanteVendaProdutos.Grade = String.Format("GRADE: [{0} - QUANT. {1}]", ItemVenda(i).Grade, ItemVenda(i).Lotes(0).Quantidade)
                End If
                If ItemVenda(i).ControlarLote = 1 Then
                    ComprovanteVendaProdutos.Grade = String.Format("NR.LOTE/SERIE: [{0} - QUANT. {1}]", ItemVenda(i).Lotes(0).Lote, ItemVenda(i).Lotes(0).Quantidade)
                End If

                listComprovanteVendaProdutos.Add(ComprovanteVendaProdutos)
            Next


            Dim ComprovanteVendaFormaPag As MV_ComprovanteVendaFormaPag
            listComprovanteVendaFormaPag = New List(Of MV_ComprovanteVendaFormaPag)
            ' Every parcel yields a payment row with its value. Troca and Outros leave Forma unset
            ' but still show the amount.
            For i As Integer = 0 To Parcelas.Count - 1
                ComprovanteVendaFormaPag = New MV_ComprovanteVendaFormaPag
                Select Case Parcelas(i).CodFormasPagamento
                    Case Entidades.Enumerados.FormasPagto.Dinheiro
                        ComprovanteVendaFormaPag.Forma = "Dinheiro"
                    Case Entidades.Enumerados.FormasPagto.Cheque
                        ' Cheque, card and deferred payments show the parcel date as dd/MM/yyyy
                        ' next to the form name.
                        ComprovanteVendaFormaPag.Forma = String.Format("Cheque  {0}", Parcelas(i).Data.ToString("dd/MM/yyyy"))
                    Case Entidades.Enumerados.FormasPagto.Cartão
                        ComprovanteVendaFormaPag.Forma = String.Format("Cartão  {0}", Parcelas(i).Data.ToString("dd/MM/yyyy"))
                    Case Entidades.Enumerados.FormasPagto.aPrazo
                        ComprovanteVendaFormaPag.Forma = String.Format("A Prazo  {0}", Parcelas(i).Data.ToString("dd/MM/yyyy"))
                    Case Entidades.Enumerados.FormasPagto.Troca
                    Case Entidades.Enumerados.FormasPagto.Credito
                        ComprovanteVendaFormaPag.Forma = "Crédito/Adiantamento"
                    Case Entidades.Enumerados.FormasPagto.Outros
                End Select
                ComprovanteVendaFormaPag.Valor = Format(Parcelas(i).Valor, "#,##0.00")
                listComprovanteVendaFormaPag.Add(ComprovanteVendaFormaPag)
            Next
            'INICIO CARNÊ
            'PARCELAMENTOS
            listComprovanteVendaParcelamentos = New List(Of MV_ComprovanteVendaParcelamentos)
            ' Only deferred (aPrazo) parcels become instalment rows. Each row gets the same
            ' multi-line booklet message built the same way as the header's.
            For i As Integer = 0 To Parcelas.Count - 1
                If Parcelas(i).CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo Then
                    Dim ComprovanteVendaParcelamentos As New MV_ComprovanteVendaParcelamentos
                    ComprovanteVendaParcelamentos.Cliente = Cliente
                    ComprovanteVendaParcelamentos.NumeroNFCe = NumeroCupom
                    ComprovanteVendaParcelamentos.Valor = Parcelas(i).Valor
                    ComprovanteVendaParcelamentos.Vencimento = Parcelas(i).Data
                    ComprovanteVendaParcelamentos.Empresa = modiPDV.Configuracao.DescricaoEmpresa
                    ComprovanteVendaParcelamentos.EnderecoCliente = EnderecoCliente
                    ComprovanteVendaParcelamentos.CPFCNPJCliente = CPFCNPJCliente
                    If modiPDV.Configuracao.CarneMensagem <> String.Empty Then
                        Dim trimmedText As String() = Trim(modiPDV.Configuracao.CarneMensagem).Split("|")
                        For l As Integer = 0 To trimmedText.Length - 1
                            If l = 0 Then
                                ComprovanteVendaParcelamentos.Mensagem += trimmedText(l)
                            Else
                                ComprovanteVendaParcelamentos.Mensagem += String.Format("{0}{1}", vbCrLf, trimmedText(l))
                            End If

                        Next
                    End If

                    listComprovanteVendaParcelamentos.Add(ComprovanteVendaParcelamentos)
                End If
            Next
            'CARNÊ
            listComprovanteVendaCarne = New List(Of MV_ComprovanteVendaCarne)
            ' Same aPrazo filter as the instalments, with a smaller field set for the booklet
            ' slips.
            For i As Integer = 0 To Parcelas.Count - 1
                If Parcelas(i).CodFormasPagamento = Entidades.Enumerados.FormasPagto.aPrazo Then
                    Dim ComprovanteVendaCarne As New MV_ComprovanteVendaCarne
                    ComprovanteVendaCarne.Cliente = Cliente
                    ComprovanteVendaCarne.CPFCNPJCliente = CPFCNPJCliente
                    ComprovanteVendaCarne.NumeroNFCe = NumeroCupom
                    ComprovanteVendaCarne.Valor = Parcelas(i).Valor
                    ComprovanteVendaCarne.Vencimento = Parcelas(i).Data
                    listComprovanteVendaCarne.Add(ComprovanteVendaCarne)
                End If
            Next
            'FIM CARNÊ

            'TEF
            If Not ListTextoTEF Is Nothing Then
                listComprovanteTEF = New List(Of MV_ComprovanteTEF)
                For i As Integer = 0 To ListTextoTEF.Count - 1
                    Dim ComprovanteTEF As New MV_ComprovanteTEF
                    ComprovanteTEF.TextoComprovante = ListTextoTEF(i)
                    listComprovanteTEF.Add(ComprovanteTEF)
                Next
            End If
            'Fim Comprovante de venda

            Dim ReportViewerLocal As Microsoft.Reporting.WebForms.ReportViewer = GerarReportViewer(ImpressaoEmPDF)
            If ImpressaoEmPDF = False Then
                ' printReport is declared Object, so PrinterSettings and Print are resolved at run
                ' time. The printer name comes from configuration.
                Dim printReport As Object = New ReportPrintDocument(ReportViewerLocal.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)

                printReport.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                printReport.Print()

                'Imprimir TEF fora do relatório
                If Not listComprovanteTEF Is Nothing AndAlso listComprovanteTEF.Count > 0 AndAlso NumeroVia = 0 Then
                    Dim ListaTemp As New List(Of MV_ComprovanteTEF)

                    ' ListaTemp keeps a reference to the full list, so the loop count survives the
                    ' field being reassigned inside the loop.
                    ListaTemp = listComprovanteTEF

                    For i As Integer = 0 To ListaTemp.Count - 1
                        listComprovanteTEF = New List(Of MV_ComprovanteTEF)
                        Dim ComprovanteTEF As New MV_ComprovanteTEF
                        ' ListTextoTEF and the original list share indexes, so entry i here
                        ' matches entry i of ListaTemp.
                        ComprovanteTEF.TextoComprovante = ListTextoTEF(i)
                        listComprovanteTEF.Add(ComprovanteTEF)
                        ReportViewerLocal = GerarReportViewerComprovanteTEF()
                        printReport = New ReportPrintDocument(ReportViewerLocal.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)

                        printReport.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                        printReport.Print()
                    Next
                End If

                'Imprimir Carnê fora do relatório

                'Parcelamentos
                If listComprovanteVendaParcelamentos.Count > 0 AndAlso NumeroVia = 0 Then
                    ReportViewerLocal = GerarReportViewerParcelas()
                    printReport = New ReportPrintDocument(ReportViewerLocal.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)
                    printReport.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                    printReport.Print()
                End If

                'Carnê
                If listComprovanteVendaCarne.Count > 0 AndAlso NumeroVia = 0 Then
                    ReportViewerLocal = GerarReportViewerCarne()
                    printReport = New ReportPrintDocument(ReportViewerLocal.LocalReport, modiPDV.Configuracao.ImpressoraNFCe)
                    printReport.PrinterSettings.PrinterName = modiPDV.Configuracao.ImpressoraNFCe
                    printReport.Print()
                End If
                'FIM CARNÊ - FORA DO RELATÓRIO
            Else
                Dim mimeType As String = String.Empty
                Dim Encoding As String = String.Empty
                Dim extension As String = String.Empty
                Dim warnings As Warning() = Nothing
                Dim streams As String() = Nothing

                ' Sets the report display name to the coupon number joined with the current date.
                ReportViewerLocal.LocalReport.DisplayName = NumeroCupom & "_" & DateTime.Now.ToString("dd/MM/yyyy")

                ' Overrides only page height and left margin. All other PDF device settings keep
                ' their defaults.
                Dim deviceInfo As String = "<DeviceInfo>"
                deviceInfo += "<PageHeight>29.7cm</PageHeight>"
                deviceInfo += " <MarginLeft>0.2cm</MarginLeft>"
                deviceInfo += "</DeviceInfo>"

                ' Renders the whole report, including all copies and the extra subreports, to PDF
                ' bytes. mimeType, encoding, extension, streams and warnings come back through
                ' ByRef.
                Dim bytes() As Byte = ReportViewerLocal.LocalReport.Render("PDF", deviceInfo, mimeType, Encoding, extension, streams, warnings)
                Dim fileName As String = String.Format("{0}{1}{2}", "Comprovante_", NumeroCupom, ".PDF")
                ' The file goes to the user's temp folder, e.g. Comprovante_000123.PDF, so the
                ' same coupon number overwrites the earlier file.
                fileName = Path.Combine(Path.GetTempPath(), fileName)
                File.WriteAllBytes(fileName, bytes)
                ' Opens the file with the application associated with PDF.
                Process.Start(fileName)
            End If

        End Sub
        ''' <summary>
        ''' Always loads the main definition plus the products and payment-form subreports. The
        ''' instalment, booklet and TEF subreports load only for PDF, because printing sends those
        ''' as separate documents. Each subreport name is also the ReportPath matched in
        ''' LocalReport_SubreportProcessing.
        ''' </summary>
        Private Function GerarReportViewer(ByVal ImpressaoEmPDF As Boolean) As Microsoft.Reporting.WebForms.ReportViewer
            rptViewer.Visible = True

            Dim rptStream As Object = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVenda)
            rptViewer.LocalReport.LoadReportDefinition(rptStream)
            rptStream = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaProdutos)
            rptViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteVendaProdutos", rptStream)
            rptStream = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaFormaPag)
            rptViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteVendaFormaPag", rptStream)

            If ImpressaoEmPDF = True Then
                'Se for parcelas
                'ComprovanteVendaParcelamentos
                rptStream = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaParcelamentos)
                rptViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteVendaParcelamentos", rptStream)
                'ComprovanteVendaCarne
                rptStream = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaCarne)
                rptViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteVendaCarne", rptStream)

                'Fim Se for parcelas

                rptStream = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteTEF)
                rptViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteTEF", rptStream)
            End If

            ' Removing before adding keeps exactly one handler on the reused viewer. Otherwise
            ' repeated calls would attach it again and add the same subreport data more than once.
            RemoveHandler rptViewer.LocalReport.SubreportProcessing, AddressOf LocalReport_SubreportProcessing
            AddHandler rptViewer.LocalReport.SubreportProcessing, AddressOf LocalReport_SubreportProcessing

            ' Drops datasets left from an earlier call on the shared viewer.
            rptViewer.LocalReport.DataSources.Clear()
            rptViewer.LocalReport.DataSources.Add(New ReportDataSource("dts_comprovanteVenda", listComprovanteVenda))

            Dim param(1) As ReportParameter
            param(0) = New ReportParameter("ImpressaoEmPDF", ImpressaoEmPDF.ToString())
            ' Passed as the string "True" whenever listComprovanteTEF is not Nothing, even if it
            ' is empty.
            param(1) = New ReportParameter("ImprimeTEF", IIf(listComprovanteTEF Is Nothing, False, True).ToString())

            rptViewer.LocalReport.SetParameters(param)
            rptViewer.LocalReport.Refresh()

            Return rptViewer
        End Function

        ''' <summary>
        ''' Reloads the shared viewer with the instalment report only. It needs listComprovanteVenda
        ''' to have at least one entry for the ValorTotal parameter.
        ''' </summary>
        Private Function GerarReportViewerParcelas() As Microsoft.Reporting.WebForms.ReportViewer
            rptViewer.Visible = True

            Dim rptStream As Object = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaParcelamentos)
            rptViewer.LocalReport.LoadReportDefinition(rptStream)

            rptViewer.LocalReport.DataSources.Clear()
            rptViewer.LocalReport.DataSources.Add(New ReportDataSource("dts_comprovanteVendaParcelamentos", listComprovanteVendaParcelamentos))
            'Passar total compra informação importante para o cliente
            Dim param(0) As ReportParameter
            ' TotalCupon is already a formatted string, so the report receives the amount as text.
            param(0) = New ReportParameter("ValorTotal", listComprovanteVenda(0).TotalCupon)
            rptViewer.LocalReport.SetParameters(param)
            rptViewer.LocalReport.Refresh()

            Return rptViewer
        End Function

        ''' <summary>
        ''' Reloads the shared viewer with the booklet report bound to listComprovanteVendaCarne; no
        ''' parameters are set.
        ''' </summary>
        Private Function GerarReportViewerCarne() As Microsoft.Reporting.WebForms.ReportViewer
            rptViewer.Visible = True

            Dim rptStream As Object = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteVendaCarne)
            rptViewer.LocalReport.LoadReportDefinition(rptStream)

            rptViewer.LocalReport.DataSources.Clear()
            rptViewer.LocalReport.DataSources.Add(New ReportDataSource("dts_comprovanteVendaCarne", listComprovanteVendaCarne))

            rptViewer.LocalReport.Refresh()

            Return rptViewer
        End Function

        ''' <summary>
        ''' Binds listComprovanteTEF as it is at call time. In the print loop that is a one-entry
        ''' list.
        ''' </summary>
        Private Function GerarReportViewerComprovanteTEF() As Microsoft.Reporting.WebForms.ReportViewer
            rptViewer.Visible = True

            Dim rptStream As Object = New MemoryStream(My.Resources.Rec_Impressao.ComprovanteTEF)
            rptViewer.LocalReport.LoadReportDefinition(rptStream)

            rptViewer.LocalReport.DataSources.Clear()
            rptViewer.LocalReport.DataSources.Add(New ReportDataSource("dts_comprovanteTEF", listComprovanteTEF))


            rptViewer.LocalReport.Refresh()

            Return rptViewer
        End Function

        ''' <summary>
        ''' Supplies subreport data from the class-level lists by matching the ReportPath against
        ''' the names given to LoadSubreportDefinition. An unmatched path receives no data source.
        ''' </summary>
        Sub LocalReport_SubreportProcessing(sender As Object, e As SubreportProcessingEventArgs)
            If e.ReportPath = "dts_comprovanteVendaProdutos" Then
                e.DataSources.Add(New ReportDataSource("dts_comprovanteVendaProdutos", listComprovanteVendaProdutos))
            End If
            If e.ReportPath = "dts_comprovanteVendaFormaPag" Then
                e.DataSources.Add(New ReportDataSource("dts_comprovanteVendaFormaPag", listComprovanteVendaFormaPag))
            End If

            If e.ReportPath = "dts_comprovanteVendaParcelamentos" Then
                e.DataSources.Add(New ReportDataSource("dts_comprovanteVendaParcelamentos", listComprovanteVendaParcelamentos))
            End If
            If e.ReportPath = "dts_comprovanteVendaCarne" Then
                e.DataSources.Add(New ReportDataSource("dts_comprovanteVendaCarne", listComprovanteVendaCarne))
            End If
            If e.ReportPath = "dts_comprovanteTEF" Then
                e.DataSources.Add(New ReportDataSource("dts_comprovanteTEF", listComprovanteTEF))
            End If
        End Sub

    End Class

End Namespace
