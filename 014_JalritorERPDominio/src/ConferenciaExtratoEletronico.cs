/*
 * Turns the lines of an imported card-statement file into a PDF reconciliation report.
 * CarregarDados fills the ListaExtratoEletronico field, and GerarRelatorio reads that field right
 * after filling it. GerarRelatorio rejects an empty list, then builds a ReportViewer from an
 * embedded report definition and the session user's company. Gerar renders that viewer into the
 * stored UpdatePanel, while GerarBytes returns its bytes. Data is loaded only when the file type
 * is Getnet.
 */
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoCartoes.ConferenciaExtratoEletronico.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio
{
    namespace Relatorios
    {
        namespace Financeiro
        {
            namespace ConciliacaoCartoes
            {
                namespace ConferenciaExtratoEletronico
                {
                    public class ConferenciaExtratoEletronico
                    {
                        /// <summary>
                        /// Panel handed to ReportViewer.Gerar by Gerar; GerarBytes does not use it.
                        /// </summary>
                        private System.Web.UI.UpdatePanel upp;
                        /// <summary>
                        /// Rows for the report. CarregarDados replaces this list on each call and
                        /// GerarRelatorio reads it.
                        /// </summary>
                        private List<MV_ConferenciaExtratoEletronico> ListaExtratoEletronico;
                        DataBaseEntities db = null;

                        /// <summary>
                        /// When a context is passed in, the Getnet conciliation and the
                        /// session-user lookup both use that caller's context; otherwise this
                        /// object creates its own.
                        /// </summary>
                        public ConferenciaExtratoEletronico(System.Web.UI.UpdatePanel upp, ERP.Dominio.Repositorio.DataBaseEntities db = null)
                        {
                            if (db != null)
                                this.db = db;
                            else
                                this.db = new Repositorio.DataBaseEntities();

                            this.upp = upp;
                        }

                        public void Gerar(Enumerados TipoDeArquivo)
                        {
                            // Every call reloads the file data before rendering, so two calls can
                            // reflect different file contents.
                            GerarRelatorio(TipoDeArquivo).Gerar(this.upp);
                        }

                        public byte[] GerarBytes(Enumerados TipoDeArquivo)
                        {
                            return GerarRelatorio(TipoDeArquivo).GerarBytes();
                        }

                        private ReportViewer GerarRelatorio(Enumerados TipoDeArquivo)
                        {
                            CarregarDados(TipoDeArquivo);

                            // An empty import stops the report with a business-rule message
                            // instead of producing a blank PDF.
                            if (this.ListaExtratoEletronico.Count == 0)
                                throw new RegraDeNegocioException("Não foram encontrados registros no arquivo importado.");

                            ReportViewer relatorio = new ReportViewer();

                            // The report layout is the byte array stored in the embedded resource
                            // Rec_ConferenciaExtratoEletronico.
                            relatorio.ReportDefinition = Rec_ConferenciaExtratoEletronico.FN_ConferenciaExtratoEletronico;

                            // The rows are registered under the name
                            // MV_ConferenciaExtratoEletronico, the same name as their row type.
                            relatorio.ReportDataSource.Add(new ReportDataSource("MV_ConferenciaExtratoEletronico", this.ListaExtratoEletronico));

                            relatorio.ModoImpressao = ModoImpressao.PDF;

                            // The logo comes from the session user's company code converted to
                            // int. A code of 5 gives 5; a conversion result of 0 or less falls
                            // back to company 1.
                            relatorio.CodEmpresaLogo = ConversorHelper.Int(db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(db.SessionUser.CodEmpresa) : 1;
                            return relatorio;
                        }

                        public void CarregarDados(Enumerados TipoDeArquivo)
                        {
                            if(TipoDeArquivo == Enumerados.Getnet)
                            {
                                RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet.ConciliacaoGetnet conciliacaoGetnet = new RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet.ConciliacaoGetnet(db);

                                List<RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet.LinhaArquivoGetnet> arquivoGetnet = conciliacaoGetnet.RetornaArquivo();

                                // Each Getnet line becomes one report row, in file order.
                                // IdTransacao becomes NSU, and the remaining fields copy across
                                // under matching names.
                                this.ListaExtratoEletronico = arquivoGetnet.Select(l => new ModelView.MV_ConferenciaExtratoEletronico { NSU = l.IdTransacao, DataEmissao = l.DataEmissao, DataPagamento = l.DataPagamento, Operacao = l.Operacao, Parcela = l.Parcela, TotalParcelas = l.TotalParcelas, ValorBruto = l.ValorBruto, ValorLiquido = l.ValorLiquido, ValorTaxa = l.ValorTaxa, PossuiRegistro = l.PossuiRegistro }).ToList();
                            }
                        }
                    }
                }
            }
        }
    }
}
