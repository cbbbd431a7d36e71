/*
 * Prints a screen's records using a stored report layout. It loads the layout file by code and
 * reads the copies, pages-per-sheet and one-report-per-key settings from its parent report. It
 * then builds one MV_RelatorioPersonalizado per pass: one pass per key, or a single pass carrying
 * all keys. Outside Download mode the first pass goes straight to GeradorRelatorios and the method
 * returns. In Download mode each pass's PDF bytes go into a PDFMerge, which is merged (several
 * pages per sheet when configured) and either returned or sent to GerarReport. Any exception is
 * shown as a notification on the given panel instead of being thrown.
 */
using System;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util.UI.Mensagens.Notification;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Web.UI;
using Evvavex.Util;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.Report;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;
using iTextSharp.text.pdf;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios
{
    /// <summary>
    /// Classe responsável por gerar os layouts de impressão chamada em telas no sistema
    /// </summary>
    public class GeradorRelatoriosImpressao
    {
        private DataBaseEntities _db;
        private UpdatePanel _upp;

        /// <summary>
        /// Uses the given context when one is supplied, otherwise creates its own; the layout
        /// lookup and every GeradorRelatorios built in Imprimir share this context.
        /// </summary>
        public GeradorRelatoriosImpressao(DataBaseEntities db = null, UpdatePanel upp = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
        }

        /// <summary>
        /// This field keeps the last generated PDF. Imprimir clears it first, so after an exception
        /// it returns the copy from the last pass of that call that succeeded, or null.
        /// </summary>
        private byte[] bytes = null;
        public byte[] Imprimir(Entidades.MV_ImpressaoTela mvImpressaoTela, int CodLayout, UpdatePanel uppGeral)
        {
            bytes = null;
            try
            {
                var repoLayoutDocumento = new PesquisarArquivos(_db);
                // The settings come from the parent report of the layout file's version; any
                // exception from these lookups is caught below and shown as a notification.
                TAB_GeradorRelatoriosArquivos layoutDocumento = repoLayoutDocumento.Pesquisar(((decimal)CodLayout).Int());
                TAB_GeradorRelatorios geradorRelatorio = layoutDocumento.TAB_GeradorRelatoriosVersoes.TAB_GeradorRelatorios;

                int QuantidadeDeVias = geradorRelatorio.QuantidadeDeVias;
                int QuantidadePaginasFolha = geradorRelatorio.PaginasPorFolha;
                bool GerarUmCodigoPorDocumento = geradorRelatorio.GerarUmCodigoPorDocumento;

                // Example: with 3 keys and the flag set there are 3 passes, each with one key;
                // with the flag clear there is 1 pass carrying all 3 keys.
                int quantidadevezesGeracao = 1;
                if (GerarUmCodigoPorDocumento)
                    quantidadevezesGeracao = mvImpressaoTela.Chaves.Count;

                Entidades.MV_RelatorioPersonalizado entidade;
                List<int> chaveRelacionadas;
                PDFMerge pdfMerge = new PDFMerge();

                //Impressões sem exportação sempre sairão 1 via e 1 folha
                if (mvImpressaoTela.ModoImpressao != ModoImpressao.Download)
                {
                    QuantidadeDeVias = 1;
                    QuantidadePaginasFolha = 1;
                }

                for (int i = 0; i <= quantidadevezesGeracao - 1; i++)
                {
                    if (GerarUmCodigoPorDocumento)
                        chaveRelacionadas = new List<int>() { mvImpressaoTela.Chaves[i] };
                    else
                        chaveRelacionadas = mvImpressaoTela.Chaves;

                    //chaves que serão impressas
                    entidade = new Entidades.MV_RelatorioPersonalizado()
                    {
                        CodGeradorRelatorios = layoutDocumento.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios.Value,
                        CodArquivoGeradorRelatorios = layoutDocumento.Cod,
                        ModoImpressao = mvImpressaoTela.ModoImpressao,
                        Finalidade = Jalritor.ERP.Dominio.Repositorio.ModelERP.GeradorRelatoriosFinalidade.TelaMenuExistente,
                        Chave = chaveRelacionadas,
                        ListView = mvImpressaoTela.ListView,
                        CentrosCustoGridItens = mvImpressaoTela.CentrosCustoGridItens,
                        ProdutosCRM = mvImpressaoTela.ProdutosCRM
                    };

                    //caso não seja exportação ele sempre gerará no relatório 1 via

                    if (mvImpressaoTela.ModoImpressao != ModoImpressao.Download)
                    {
                        //aqui caso esteja desejando o retorno.                            
                        if (mvImpressaoTela.RetornarBytes)
                        {
                            // Returning here ends the loop in its first pass, so in these modes
                            // only the first key's report is produced when one report per key is
                            // configured.
                            return new GeradorRelatorios(_db, uppGeral).GerarBytes(entidade);
                        }
                        new GeradorRelatorios(_db, uppGeral).Gerar(entidade);
                        return null;
                    }

                    // Each pass overwrites the field, and each document is added once per copy: 2
                    // copies and 3 passes give 6 PDFs to merge.
                    bytes = new GeradorRelatorios(_db, uppGeral).GerarBytes(entidade);
                    //adiciona quanto deseja de vias de cada documento
                    for (int x = 0; x <= QuantidadeDeVias - 1; x++)
                        pdfMerge.Add(bytes);
                }

                if (mvImpressaoTela.RetornarBytes)
                {
                    // This reads the setting from the entity rather than from the local. They are
                    // equal here because only non-Download modes override the local, and those
                    // modes have already returned.
                    if (geradorRelatorio.PaginasPorFolha > 1)
                        return pdfMerge.MargePaginasPorFolha().ToArray();
                    else
                        return pdfMerge.Marge().ToArray();
                }

                if (geradorRelatorio.PaginasPorFolha > 1)
                    new GerarReport(uppGeral).Gerar(pdfMerge.MargePaginasPorFolha());
                else
                    new GerarReport(uppGeral).Gerar(pdfMerge.Marge());

            }
            catch (Exception ex)
            {
                // Errors are not rethrown; callers see them only as a notification and receive
                // whatever the field holds at that point.
                new Notificator().asError().notification(ex, uppGeral);
            }
            // In Download mode without RetornarBytes, this is the last pass's single PDF, not the
            // merged result.
            return bytes;
        }
    }
}
