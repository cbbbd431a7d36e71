/*
 * Turns a slip returned by the collection integration into ERP records and printable data.
 * GravarGuia skips slips whose number is already on file, then builds a GuiaICMS with one linked
 * invoice document. When asked to, it first creates a payable through GerarFinanceiro, which can
 * split the amount across cost centres, and then saves the guide. GerarBytesImpressaoGuiaGNRE
 * fills a one-row print model, using GeraCodigoBarra for the bar-code image and
 * FormatarLinhaDigitavel for the typeable line, and renders it through Impressao.GNRE. Every query
 * and save goes through the single context chosen in the constructor.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Impressao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Impressao.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.GuiaRecolhimento.Entidades;
using System;
using System.Collections.Generic;
using System.Diagnostics.Eventing.Reader;
using System.Linq;
using System.Drawing;
using System.Drawing.Imaging;
using iTextSharp.text.pdf;
using System.IO;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento 
{
    public class Gerar
    {
        DataBaseEntities _db;

        /// <summary>
        /// With no context passed, the class creates its own DataBaseEntities; passing one makes
        /// the guide, title and duplicate check share it.
        /// </summary>
        public Gerar(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Gravar guia icms
        /// </summary>
        private void GravarGuia(ParametrosGerarGuiaRecolhimento parametrosGerarGuiaRecolhimento, Jalritor.Integracoes.GuiaRecolhimento.Entidades.GuiaRecolhimento guiaRecolhimento)
        {

            // Duplicate check: when the slip has a number other than null, empty or "0", an
            // existing guide with that NumeroDocumentoArrecadacao ends the method with nothing
            // saved. Slips without a number are always saved, and they are stored with "0", which
            // this check deliberately skips.
            if (!string.IsNullOrEmpty(guiaRecolhimento.NossoNumero) && guiaRecolhimento.NossoNumero != "0")
            {
                TAB_ICMGuias tabIcmGuia = _db.TAB_ICMGuias.Where(
                    x => x.NumeroDocumentoArrecadacao == guiaRecolhimento.NossoNumero)
                .FirstOrDefault();

                if (tabIcmGuia != null)
                {
                    return;
                }
            }

            // The document row ties the guide to the slip's invoice and amount; Edit is true only
            // when the slip already carries a guide code above zero, so the save updates instead
            // of inserting.
            var guiaICMSDocumentos = new GuiaICMSDocumentos();
            guiaICMSDocumentos.Edit = guiaRecolhimento.CodGuiaIcms > 0;
            guiaICMSDocumentos.Cod = guiaRecolhimento.CodGuiaIcmsDocumentos;
            guiaICMSDocumentos.CodICMGuias = guiaRecolhimento.CodGuiaIcms;
            guiaICMSDocumentos.CodUsuarios = _db.SessionUser.Cod;
            guiaICMSDocumentos.CodNotas = guiaRecolhimento.CodNotas;
            guiaICMSDocumentos.ValorAjuste = guiaRecolhimento.ValorTotal;
            guiaICMSDocumentos.CodUsuarios = _db.SessionUser.Cod;

            var guiaICMS = new GuiaICMS.Entidades.GuiaICMS();
            guiaICMS.Edit = guiaRecolhimento.CodGuiaIcms > 0;
            guiaICMS.Tipo = parametrosGerarGuiaRecolhimento.TipoTributo;
            guiaICMS.Cod = guiaRecolhimento.CodGuiaIcms;
            guiaICMS.CodEmpresas = parametrosGerarGuiaRecolhimento.CodEmpresas;
            guiaICMS.Data = DateTime.Now;
            guiaICMS.CodigoAjuste = parametrosGerarGuiaRecolhimento.Receita;            
            guiaICMS.NumeroDocumentoArrecadacao = guiaRecolhimento.NossoNumero;
            // The guide's adjustment value is the slip total copied through the document row, so
            // both records carry the same amount.
            guiaICMS.ValorAjuste = Evvavex.Util.ConversorHelper.Decimal(guiaICMSDocumentos.ValorAjuste);
            guiaICMS.EstadoRecolhimento = "D";
            guiaICMS.TipoAjusteApuracao = Repositorio.ModelERP.TipoAjusteApuracao.LancamentoRecolher;
            // The slip's status enum is stored as its numeric id.
            guiaICMS.Situacao = Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(guiaRecolhimento.Situacao);
            guiaICMS.Motivo = guiaRecolhimento.Motivo;
            // This overrides the assignment a few lines above: a null number is stored as "0",
            // which the duplicate check at the top ignores.
            if (guiaRecolhimento.NossoNumero != null)
            {
                guiaICMS.NumeroDocumentoArrecadacao = guiaRecolhimento.NossoNumero;
            }
            else
            {
                guiaICMS.NumeroDocumentoArrecadacao = "0";
            }

            // Any state other than exactly "SP", including null, is labelled GNRE.
            if (guiaRecolhimento.UfFavorecida == "SP")
                guiaICMS.DescricaoComplementar2 = "DARE";
            else
                guiaICMS.DescricaoComplementar2 = "GNRE";


            guiaICMS.Documentos = new List<GuiaICMSDocumentos>();
            guiaICMS.Documentos.Add(guiaICMSDocumentos);
            guiaICMS.InformacoesComplementares = guiaRecolhimento.Informacaocomplementar;
            // XML is copied only when present, so a missing XML leaves the entity's value
            // untouched.
            if(guiaRecolhimento.XMLGuia != null )
              guiaICMS.XMLConsultaGuia = guiaRecolhimento.XMLGuia;


            // The PDF is stored only for slips processed successfully, so other slips can never
            // be opened as PDF.
            if (guiaRecolhimento.PDFGuia != null && guiaRecolhimento.Situacao == Jalritor.Integracoes.GuiaRecolhimento.Enumerados.SituacaoGNRE.ProcessadaComSucesso)
                guiaICMS.PDFGuia = guiaRecolhimento.PDFGuia;

            // The payable is created before the guide is saved so its title code is stored on the
            // guide. It is created only when requested and only for slips processed successfully.
            if (parametrosGerarGuiaRecolhimento.GerarFinanceiro && guiaRecolhimento.Situacao == Jalritor.Integracoes.GuiaRecolhimento.Enumerados.SituacaoGNRE.ProcessadaComSucesso)
            {
                guiaICMS.CodFinanceiroTitulos = GerarFinanceiro(guiaRecolhimento, parametrosGerarGuiaRecolhimento);
            }

            // Saving comes last so the document list, PDF, XML and financial title code are all
            // set before the record is written.
            Fiscal.GuiaICMS.GravarGuiaICMS gravarGuiaICMS = new Fiscal.GuiaICMS.GravarGuiaICMS(_db);

            gravarGuiaICMS.Gravar(guiaICMS, true);
        }

        /// <summary>
        /// Builds the single-row data source the GNRE report expects. Taxpayer, values and dates
        /// are copied from the slip; the complementary text comes from
        /// RetornaInformacaoComplementar, which may also write a default back onto the slip; the
        /// bar code is turned into a base64 PNG and the typeable line is spaced into blocks before
        /// the report is rendered to bytes.
        /// </summary>
        private byte[] GerarBytesImpressaoGuiaGNRE(Jalritor.Integracoes.GuiaRecolhimento.Entidades.GuiaRecolhimento guiaRecolhimento)
        {
            List<MV_ImpressaoGNRE> impressaoGNRE = new List<MV_ImpressaoGNRE>();
            var impressao = new MV_ImpressaoGNRE();
            impressaoGNRE.Add(impressao);
            impressao.RazaoSocialContribuinte = guiaRecolhimento.RazaoSocialEmitenteConvenio;
            impressao.CNPJContribuinte = guiaRecolhimento.CnpjEmitente;
            impressao.EnderecoContribuinte = guiaRecolhimento.EnderecoEmitente;
            impressao.MunicipioContribuinte = guiaRecolhimento.MunicipioEmitenteDescricao;
            impressao.UFContribuinte = guiaRecolhimento.UfEnderecoEmitente;
            impressao.CEPContribuinte = guiaRecolhimento.CepEmitente;
            impressao.InformacaoesComplementares = RetornaInformacaoComplementar(guiaRecolhimento);
            impressao.DataLimitePagamento = guiaRecolhimento.DataLimitePagamento;
            impressao.CodigoBarras = GeraCodigoBarra(guiaRecolhimento.CodigoBarras);
            impressao.LinhaDigitavel = FormatarLinhaDigitavel(guiaRecolhimento.LinhaDigitavel);
            impressao.UFFavorecida = guiaRecolhimento.UfFavorecida;
            impressao.CodigoReceita = guiaRecolhimento.Receita;
            impressao.NumeroControle = guiaRecolhimento.NossoNumero;
            impressao.DataVencimento = guiaRecolhimento.DataVencimento;
            impressao.NumeroDocumentoOrigem = guiaRecolhimento.NumeroNota.ToString();
            impressao.PeriodoReferencia = guiaRecolhimento.PeridoReferencia;
            impressao.ValorPrincipal = guiaRecolhimento.ValorPrincipal;
            impressao.Juros = guiaRecolhimento.ValorJuro;
            impressao.Multa = guiaRecolhimento.ValorMulta;
            impressao.AtualizacaoMonetaria = guiaRecolhimento.ValorAtualizacao;
            impressao.TotalRecolher = guiaRecolhimento.ValorTotal;
            // The product description is printed only when a predominant product code exists;
            // otherwise Produto stays null.
            if (guiaRecolhimento.CodigoProdutoPredominante != null)
            {
                impressao.Produto = guiaRecolhimento.DescricaoProdutoPredominante;
            }
            // Recipient municipality and document appear only when the recipient CNPJ is set, with
            // the number formatted by FormatHelper.CPF_CNPJ.
            if (guiaRecolhimento.CnpjDestinatario != null)
            {
                impressao.MunicipioDestinatario = guiaRecolhimento.MunicipioDestinatarioDescricao;
                impressao.CPFCNPJDestinatiario = (Evvavex.Util.FormatHelper.CPF_CNPJ(guiaRecolhimento.CnpjDestinatario));
            }
            return new Impressao.GNRE().GerarBytes(impressaoGNRE);
        }
        /// <summary>
        /// Only a 48-character line is reformatted: four groups of 11 characters, each followed by
        /// its single check character, all separated by spaces. The cuts fall at 0-10, 11, 12-22,
        /// 23, 24-34, 35, 36-46 and 47, so the result is 55 characters long. Any other length is
        /// returned unchanged.
        /// </summary>
        public static string FormatarLinhaDigitavel(string linhaDigitavel)
        {
            if (linhaDigitavel.Length != 48)
            {
                return linhaDigitavel;
            }

            string linhaFormatada = linhaDigitavel.Substring(0, 11) + " " + linhaDigitavel.Substring(11, 1) + " " +
                                    linhaDigitavel.Substring(12, 11) + " " + linhaDigitavel.Substring(23, 1) + " " +
                                    linhaDigitavel.Substring(24, 11) + " " + linhaDigitavel.Substring(35, 1) + " " +
                                    linhaDigitavel.Substring(36, 11) + " " + linhaDigitavel.Substring(47, 1);

            return linhaFormatada;
        }

        /// <summary>
        /// Draws the code as an Interleaved 2 of 5 bar code with iTextSharp, 48 units tall with
        /// wide bars three times the narrow width, in black on white. The image is encoded to PNG
        /// through SkiaSharp, loaded into a Bitmap, saved again as PNG and returned as base64 text
        /// for the report's image field.
        /// </summary>
        public string GeraCodigoBarra(string Cod)
        {

            BarcodeInter25 codInter25 = new BarcodeInter25();
            codInter25.Code = Cod;
            codInter25.BarHeight = 48f;
            codInter25.N = 3;
            Bitmap imagem = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codInter25.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray())); //Muda a cor da imagem. No caso, preto e branco
            MemoryStream ms = new MemoryStream();
            imagem.Save(ms, ImageFormat.Png);
            byte[] msBytes = ms.ToArray();
            return Convert.ToBase64String(msBytes);
        }

        /// <summary>
        /// Builds a payable ("P") title for the slip: situation 1, issued today, due and scheduled
        /// on the slip's due date, for the slip total, numbered and described with the invoice
        /// number, and carrying the bar code, typeable line and slip number. It saves the title
        /// through GravarTitulos and returns the new title's code. GravarGuia calls it without
        /// persisteEntidade, so false is passed on.
        /// </summary>
        private int GerarFinanceiro(Jalritor.Integracoes.GuiaRecolhimento.Entidades.GuiaRecolhimento guia, ParametrosGerarGuiaRecolhimento parametrosGerarGNRE, bool persisteEntidade = false)
        {
            MV_Titulos titulo = new MV_Titulos();
            titulo.Tipo = "P";
            titulo.CodEmpresas = guia.CodEmpresas;
            titulo.CodClientes = parametrosGerarGNRE.CodClienteFornecedorGIA;
            titulo.Numero = guia.NumeroNota.ToString();
            titulo.CodFinanceiroTipoDocumentos = parametrosGerarGNRE.CodTipoDocumentoFinanceiro;
            titulo.CodFinanceiroTitulosSituacao = 1;
            titulo.DataEmissao = DateTime.Now.Date;
            titulo.DataVencimento = guia.DataVencimento;
            titulo.DataProgramacao = guia.DataVencimento;
            titulo.Valor = guia.ValorTotal;
            titulo.CodPlanoContas = parametrosGerarGNRE.CodPlanoContas;
            titulo.ObservacaoHistorico = "NF " + guia.NumeroNota.ToString();
            titulo.CodigoBarras = guia.CodigoBarras;
            titulo.LinhaDigitavel = guia.LinhaDigitavel;
            titulo.NossoNumero = guia.NossoNumero;
            titulo.Sequencia = 1;
            titulo.CodUsuarios = _db.SessionUser.Cod;
            
            // With no cost-centre split given for the slip's invoice, the title gets a single
            // cost-centre row: the parameters' centre and sub-centre with the slip's whole value.
            titulo.TitulosCentrosCusto = new List<MV_TitulosCentrosCusto>();
            var ccs = new MV_TitulosCentrosCusto();
            ccs.CodCentrosCusto = parametrosGerarGNRE.CodCentrosCusto;
            ccs.CodSubCentrosCusto = parametrosGerarGNRE.CodSubCentrosCusto;
            ccs.Valor = guia.ValorTotal;
            titulo.TitulosCentrosCusto.Add(ccs);

            // When the parameters list cost-centre rows for this invoice, the default row is
            // dropped. Interest and penalty (total minus principal) are then spread over those
            // rows in proportion to each row's value against the principal. A principal of zero
            // makes the decimal division throw.
            if (parametrosGerarGNRE.NotasCentrosCusto.Any(x => x.CodNotas == guia.CodNotas))
            {
                titulo.TitulosCentrosCusto.Clear();
                decimal valorJuroEMulta = guia.ValorTotal - guia.ValorPrincipal;
                decimal valorTotalDocumento = guia.ValorPrincipal;
                // Only rows for this slip's invoice count.
                foreach (var ncc in parametrosGerarGNRE.NotasCentrosCusto.Where(x => x.CodNotas == guia.CodNotas))
                {
                    // Example: principal 100, total 110 and rows of 60 and 40 give an extra of 10,
                    // split 6 and 4, so the rows become 66 and 44 and add up to 110. The rows add
                    // up to the title value only when the invoice rows add up to the principal,
                    // and no rounding is applied here.
                    decimal valorTituloCentro = ConversorHelper.Decimal(ncc.Valor) / valorTotalDocumento * valorJuroEMulta;
                    ccs = new MV_TitulosCentrosCusto();
                    ccs.CodCentrosCusto = ncc.CodCentrosCusto;
                    ccs.CodSubCentrosCusto = ncc.CodSubCentrosCusto;
                    ccs.Valor = ncc.Valor + valorTituloCentro;
                    titulo.TitulosCentrosCusto.Add(ccs);
                }
            }

            return new GravarTitulos(_db).Gravar(titulo, persisteEntidade).Cod;
        }

        /// <summary>
        /// A null complementary text is replaced with "DFe: " plus the NFe key and written back
        /// onto the slip, so later reads of the slip see the same text; an empty string is kept as
        /// it is.
        /// </summary>
        private string RetornaInformacaoComplementar(Jalritor.Integracoes.GuiaRecolhimento.Entidades.GuiaRecolhimento guia)
        {
            if (guia.Informacaocomplementar == null)
                guia.Informacaocomplementar = "DFe: " + guia.ChaveNFe;
            return guia.Informacaocomplementar;
        }
    }

}
