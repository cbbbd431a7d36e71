/*
 * Builds ReportViewer reports for a consumer invoice in local processing mode. Each public method
 * loads an embedded report definition through NovoRelatorio, attaches named data sources made from
 * the note, and refreshes the report. GerarDanfe builds the full receipt, whose four subreports
 * are fed by Cabecalho, Produtos, FormasPagamento, ComprovantesTEF and SenhaRetirada.
 * GerarParcelas lists the installments, and GerarTEF prints only the card slips. The note held in
 * _nfce is the only shared state, and it is read but never changed. GerarTEF is the only method
 * that works without it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Evvavex.Util;
using Jalritor.NF_e.Danfe;
using Jalritor.NF_e.Danfe.ModelView;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Microsoft.Reporting.WebForms;

namespace Jalritor.NF_e
{
    /// <summary>
    /// DANFE of the NFC-e and its companion receipts (installments, TEF slips) as ReportViewer reports,
    /// built from the NFC-e entity and the Rec_Danfe report definitions. The printing classes print or
    /// render them (ImpressaoReportViewer, ImpressaoPDF).
    /// </summary>
    public class DanfeNFCe
    {
        /// <summary>
        /// The note that every report reads. It is set once in the constructor and may be null, in
        /// which case only GerarTEF can be used.
        /// </summary>
        private readonly NFe _nfce;

        /// <summary>
        /// The note may be null when only the TEF slips are printed (GerarTEF).
        /// </summary>
        public DanfeNFCe(NFe nfce)
        {
            _nfce = nfce;
        }

        /// <summary>
        /// The DANFE NFC-e of the given copy (via): header, items, payments, the TEF slips given and the
        /// pickup-password receipt when the note has one.
        /// </summary>
        public ReportViewer GerarDanfe(bool emContingencia, string via, bool pdf, List<string> listTextoTEF = null)
        {
            // Subreport definitions are registered by name before the data sources are added. Each
            // name must match the subreport reference inside the main definition for the report
            // engine to find it.
            var relatorio = NovoRelatorio(Rec_Danfe.DanfeNfce);
            relatorio.LocalReport.LoadSubreportDefinition("DanfeNfce_Produtos", new MemoryStream(Rec_Danfe.DanfeNfce_Produtos));
            relatorio.LocalReport.LoadSubreportDefinition("DanfeNfce_FormasPagamento", new MemoryStream(Rec_Danfe.DanfeNfce_FormasPagamento));
            relatorio.LocalReport.LoadSubreportDefinition("DanfeNfce_ComprovanteTEF", new MemoryStream(Rec_Danfe.DanfeNfce_ComprovanteTEF));
            relatorio.LocalReport.LoadSubreportDefinition("DanfeNFce_ComprovanteSenhaRetirada", new MemoryStream(Rec_Danfe.DanfeNFce_ComprovanteSenhaRetirada));

            // The header is wrapped in a one-element list because a data source takes a
            // collection. The dataset names used here must match those declared in the report
            // definitions.
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce", new List<MV_DanfeNfce> { Cabecalho(emContingencia, via) }));
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce_Produtos", Produtos()));
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce_FormasPagamento", FormasPagamento()));
            // Null TEF texts become an empty list, so the slip subreport still gets its data
            // source, just with no rows.
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce_ComprovanteTEF", ComprovantesTEF(listTextoTEF)));
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNFce_ComprovanteSenhaRetirada", SenhaRetirada()));

            // The PDF flag is passed as the string "1" or "0". What the report does with it is
            // decided in the definition.
            relatorio.LocalReport.SetParameters(new[] { new ReportParameter("PDF", pdf ? "1" : "0") });
            // Refresh comes last, so the report renders with all data sources and the parameter
            // already in place.
            relatorio.LocalReport.Refresh();
            return relatorio;
        }

        /// <summary>
        /// The installment slip of a sale on credit (crediário): one line per installment of the note.
        /// </summary>
        public ReportViewer GerarParcelas()
        {
            var relatorio = NovoRelatorio(Rec_Danfe.DanfeNfce_Parcelamentos);
            // Builds one row per duplicate of the note, and each row repeats the note and issuer
            // data for its installment. A note without duplicates yields an empty list.
            var parcelas = _nfce.ListaDuplicatas.Select(d => new MV_DanfeNfce_Parcelamentos
            {
                ChaveAcesso = _nfce.Ide_ChaveAcessoNFe,
                NumeroNFCe = _nfce.Ide_NumeroNF.ToString(),
                SerieNFCe = _nfce.Ide_Serie.ToString(),
                Cliente = _nfce.Dest_NomeRazaoSocial,
                Vencimento = d.Dup_DataVencimento,
                Valor = FormatHelper.Valor(d.Dup_ValorDuplicata),
                RazaoSocialEmi = _nfce.Emit_NomeRazaoSocial,
                CnpjEmi = FormatHelper.CNPJ(_nfce.Emit_CNPJ),
                IeEmi = _nfce.Emit_InscricaoEstadual,
                EnderecoCompEmi = EnderecoEmitente(),
                TelefoneEmi = _nfce.Emit_Telefone,
                DataHoraEmissao = _nfce.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss")
            }).ToList();

            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce_Parcelamentos", parcelas));
            // A null additional message is sent as an empty string.
            relatorio.LocalReport.SetParameters(new[] { new ReportParameter("mensagemAdicional", _nfce.MensagemAdicionalParcelamentos ?? string.Empty) });
            relatorio.LocalReport.Refresh();
            return relatorio;
        }

        /// <summary>
        /// The card (TEF) slips, one text per slip.
        /// </summary>
        public ReportViewer GerarTEF(List<string> listTextoTEF)
        {
            // Needs no note: only the slip definition and the given texts are used.
            var relatorio = NovoRelatorio(Rec_Danfe.DanfeNfce_ComprovanteTEF);
            relatorio.LocalReport.DataSources.Add(new ReportDataSource("DanfeNfce_ComprovanteTEF", ComprovantesTEF(listTextoTEF)));
            relatorio.LocalReport.Refresh();
            return relatorio;
        }

        /// <summary>
        /// Common setup for every report here. It turns on local processing, allows external
        /// images, loads the definition from the embedded bytes and leaves an empty data source
        /// list for the caller to fill.
        /// </summary>
        private static ReportViewer NovoRelatorio(byte[] definicao)
        {
            var relatorio = new ReportViewer { ProcessingMode = ProcessingMode.Local };
            relatorio.LocalReport.EnableExternalImages = true;
            relatorio.LocalReport.LoadReportDefinition(new MemoryStream(definicao));
            relatorio.LocalReport.DataSources.Clear();
            return relatorio;
        }

        private MV_DanfeNfce Cabecalho(bool emContingencia, string via)
        {
            // The CNPJ takes precedence over the CPF. With neither, the fixed
            // unidentified-consumer text is printed.
            var consumidor = !string.IsNullOrEmpty(_nfce.Dest_CNPJ) ? "CNPJ: " + FormatHelper.CNPJ(_nfce.Dest_CNPJ)
                : !string.IsNullOrEmpty(_nfce.Dest_CPF) ? "CPF: " + FormatHelper.CPF(_nfce.Dest_CPF)
                : "CONSUMIDOR NÃO IDENTIFICADO";

            // The logo is read from disk only when the path is set and the file exists. The QR
            // image is built only when the note has an access key. In environment 2, the fiscal
            // message is replaced by the test-environment warning.
            return new MV_DanfeNfce
            {
                LogoContribuinte = !string.IsNullOrEmpty(_nfce.CaminhoLogoEmpresa) && File.Exists(_nfce.CaminhoLogoEmpresa) ? File.ReadAllBytes(_nfce.CaminhoLogoEmpresa) : null,
                ImagemQR = string.IsNullOrEmpty(_nfce.Ide_ChaveAcessoNFe) ? null : new ImpressaoNFCe.QRCodeHelper().GerarQRCode(_nfce).ToArray(),
                RazaoSocialEmi = _nfce.Emit_NomeRazaoSocial,
                CnpjEmi = FormatHelper.CNPJ(_nfce.Emit_CNPJ),
                IeEmi = _nfce.Emit_InscricaoEstadual,
                ImEmi = _nfce.Emit_InscricaoMunicipal,
                EnderecoCompEmi = EnderecoEmitente(),
                TelefoneEmi = _nfce.Emit_Telefone,
                RazaoSocialCons = _nfce.Dest_NomeRazaoSocial,
                CnpjCpfConsumidor = consumidor,
                EnderecoCompCons = string.IsNullOrEmpty(_nfce.Dest_Logradouro) ? null
                    : string.Format("{0}, {1} - {2} - {3}/{4}", _nfce.Dest_Logradouro, _nfce.Dest_Numero, _nfce.Dest_Bairro, _nfce.Dest_NomeMunicipio, _nfce.Dest_SiglaUF),
                NumeroNFCe = _nfce.Ide_NumeroNF.ToString(),
                SerieNFCe = _nfce.Ide_Serie.ToString(),
                DataHoraEmissao = _nfce.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss"),
                ChaveAcesso = FormatarChave(_nfce.Ide_ChaveAcessoNFe),
                SiteConsulta = new NotaFiscalHelper().RetornaURLConsultaQrCode(_nfce),
                ProtocoloAut = _nfce.Protocolo,
                DataHoraAut = _nfce.DataHoraAutorizacao,
                QtdTotalItens = _nfce.ListaItens.Count.ToString(),
                ValorTotalBruto = FormatHelper.Valor(_nfce.Icms_ValorTotalProdServicos),
                ValorTotal = FormatHelper.Valor(_nfce.Icms_ValorNF),
                ValorTotalTrib = FormatHelper.Valor(_nfce.Icms_ValorTatalAproxTrib),
                ValorDesconto = _nfce.Icms_ValorTotalDesconto,
                ValorFrete = _nfce.Icms_ValorTotalFrete,
                ValorDespesas = _nfce.Icms_ValorTotalOutro,
                InfoComplementares = _nfce.Info_Complementares,
                MensagemFisco = _nfce.Ide_Ambiente == 2 ? "EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO - SEM VALOR FISCAL" : _nfce.Info_Fisco,
                EmContingencia = emContingencia,
                Via = via
            };
        }

        private List<MV_Danfe_Produtos> Produtos()
        {
            // When NaoImprimirDescontosProdutosDanfeNfce is set, each item's discount is sent as
            // 0, while its total is kept unchanged.
            return _nfce.ListaItens.Select(i => new MV_Danfe_Produtos
            {
                cProd = ConversorHelper.Int(i.Prod_Codigo),
                xProd = i.Prod_Descricao,
                NCM = i.Prod_NCM,
                CFOP = i.Prod_CFOP.ToString(),
                uCOM = i.Prod_UnidadeComercial,
                ProdQuantidadeItens = i.Prod_QuantidadeComercial,
                ProdValorUnitario = i.Prod_ValorUnitario,
                ProdValorTotalDesconto = _nfce.NaoImprimirDescontosProdutosDanfeNfce ? 0 : i.Prod_ValorTotalDesconto,
                ProdValorTotal = i.Prod_ValorTotalProdutos
            }).ToList();
        }

        private List<MV_DanfeNfce_FormaPag> FormasPagamento()
        {
            // The description comes from the payment form together with its due date, and the
            // value is formatted for display. Every row also carries the access key.
            return _nfce.ListaFormasPagamento.Select(f => new MV_DanfeNfce_FormaPag
            {
                ChaveAcesso = _nfce.Ide_ChaveAcessoNFe,
                Forma = NotaFiscalHelper.RetornaDescricaoFormaPagamento(f.FormaPagamento, f.DataVencimento),
                Valor = FormatHelper.Valor(f.Valor)
            }).ToList();
        }

        private static List<MV_DanfeNfce_ComprovanteTEF> ComprovantesTEF(List<string> listTextoTEF)
        {
            // A null list is treated as empty, so both GerarDanfe and GerarTEF can pass null.
            return (listTextoTEF ?? new List<string>()).Select(t => new MV_DanfeNfce_ComprovanteTEF { TextoComprovante = t }).ToList();
        }

        private List<MV_DanfeNFce_ComprovanteSenhaRetirada> SenhaRetirada()
        {
            var lista = new List<MV_DanfeNFce_ComprovanteSenhaRetirada>();
            // The pickup-password receipt is added only when its value is non-empty. Otherwise the
            // subreport gets an empty list and no rows.
            if (!string.IsNullOrEmpty(_nfce.ComprovanteSenhaRetiradaValor))
                lista.Add(new MV_DanfeNFce_ComprovanteSenhaRetirada { Titulo = _nfce.ComprovanteSenhaRetiradaTitulo, Valor = _nfce.ComprovanteSenhaRetiradaValor });
            return lista;
        }

        private string EnderecoEmitente()
        {
            // Joins street, number, district and city/state, e.g. "Rua A, 10 - Centro -
            // Cidade/SP". Empty fields leave their separators in place.
            return string.Format("{0}, {1} - {2} - {3}/{4}", _nfce.Emit_Logradouro, _nfce.Emit_Numero, _nfce.Emit_Bairro, _nfce.Emit_NomeMunicipio, _nfce.Emit_SiglaUF);
        }

        /// <summary>The access key in groups of four digits, as the DANFE prints it.</summary>
        private static string FormatarChave(string chave)
        {
            // A null or empty key is returned unchanged.
            if (string.IsNullOrEmpty(chave)) return chave;
            // The key is cut into (length + 3) / 4 groups of four, and the last group is shorter
            // when needed. A 44-digit key gives 11 groups, while a 10-character key gives 3 groups
            // of 4, 4 and 2 characters.
            return string.Join(" ", Enumerable.Range(0, (chave.Length + 3) / 4).Select(i => chave.Substring(i * 4, Math.Min(4, chave.Length - i * 4))));
        }
    }
}
