/*
 * Records stock movements as kardex ledger rows. It builds one entry from a movement's quantity,
 * balance, costs and source document, can attach a breakdown of cost components to it, and adds
 * both to the data context. Whether anything is persisted depends on construction. If a caller
 * passes a context in, rows are only staged and that caller must save them. If no context is
 * passed, the class creates its own and each call saves at once.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Entidades;
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Mensagens;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public class EstoqueKarkex
    {
        private DataBaseEntities db = null;
        /// <summary>
        /// True only when the constructor created its own context; it decides whether the method
        /// saves on its own at the end.
        /// </summary>
        private bool ExecutaTransacao = false;

        public EstoqueKarkex(DataBaseEntities db)
        {
            // A null context means this instance owns its context and commits each entry itself. A
            // passed context lets several entries share one caller-controlled save.
            if (db == null)
            {
                this.db = new DataBaseEntities();
                ExecutaTransacao = true;
            }
            else
                this.db = db;
        }

        public static string MensagemExclusaoNota = "Exclusão de NF Nº:";
        public static string MensagemCancelamentoNota = "Cancelamento de NF Nº:";
        /// <summary>
        /// Copies the arguments into a new kardex row and returns it without computing anything.
        /// The balance (estoqueAtual) and both costs come from the caller as they are. The row is
        /// unsaved unless this instance owns its context.
        /// </summary>
        public TAB_Kardex AtualizaKardex(int codEmpresas, byte tipoEstoque, int codProdutos, string lote, decimal quantidade, decimal estoqueAtual, decimal custo, decimal custoMedio,
            DateTime data, int codClientes, int codNotas, long numeroNota, Entidades.TipoAcertoEstoque tipoAcertoEstoque, string motivo, bool cancelamento = false, int codPacking = 0,
            int codProducoesSementes = 0, int codProducoes = 0, int CodProducoesCoprodutosSubprodutos = 0, int codProducao = 0, int codAgroAtividades = 0, bool descarteProducaoSemente = false, decimal custoBaseAVista = 0,
            EstoqueKardexHistorico kardexHistorico = null)
        {
            var kardex = new TAB_Kardex();
            kardex.CodEmpresas = codEmpresas;
            kardex.CodClientes = codClientes;
            kardex.TipoEstoque = tipoEstoque;
            kardex.CodProdutos = codProdutos;
            kardex.Lote = lote;
            kardex.CodNotas = codNotas;
            kardex.NumeroNota = numeroNota;
            kardex.QuantidadeNota = quantidade;
            kardex.EstoqueAtual = estoqueAtual;
            kardex.Custo = custo;
            kardex.CustoMedio = custoMedio;
            kardex.CustoBaseAVista = custoBaseAVista;
            kardex.Data = data;
            // The enum value is cast to char, so the code stored here is that value as a
            // one-character string.
            kardex.Situacao = ((char)tipoAcertoEstoque).ToString();

            // A cancellation writes the opposite direction: an Entrada becomes 'S' and a Saida
            // becomes 'E'. Any other type keeps its own code.
            if (cancelamento)
            {
                if (tipoAcertoEstoque == Entidades.TipoAcertoEstoque.Entrada)
                    kardex.Situacao = 'S'.ToString();
                else if (tipoAcertoEstoque == Entidades.TipoAcertoEstoque.Saida)
                    kardex.Situacao = 'E'.ToString();
            }

            kardex.Motivo = motivo;
            kardex.CodPacking = codPacking;
            kardex.CodProducoesSementes = codProducoesSementes;
            // These production and activity links are set only when positive, so zero leaves the
            // property as the new entity had it. CodPacking and CodProducoesSementes above are
            // always written, zero included.
            if (codProducoes > 0)
                kardex.CodProducoes = codProducoes;
            if (CodProducoesCoprodutosSubprodutos > 0)
                kardex.CodProducoesCoprodutosSubprodutos = CodProducoesCoprodutosSubprodutos;
            if (codProducao > 0)
                kardex.CodProducao = codProducao;
            if (codAgroAtividades > 0)
                kardex.CodAgroAtividades = codAgroAtividades;

            kardex.DescarteProducaoSemente = descarteProducaoSemente;

            // Validation runs before Add, so a failing entry never enters the context.
            kardex.Validar(TipoDeValidacao.Insert, db);
            db.TAB_Kardex.Add(kardex);

            // The cost breakdown is optional; without it only the kardex row is added.
            if(kardexHistorico != null)
            {
                var kardexHistoricoCusto = new TAB_KardexHistoricosCustos();
                // Links through the navigation property, so the history row is tied to this kardex
                // entry when both are saved together.
                kardexHistoricoCusto.TAB_Kardex = kardex;
                kardexHistoricoCusto.ValorUnitario = kardexHistorico.ValorUnitario;
                kardexHistoricoCusto.ValorFrete = kardexHistorico.ValorFrete;
                kardexHistoricoCusto.ValorFreteCTE = kardexHistorico.ValorFreteCTE;
                kardexHistoricoCusto.ValorICMSCTE = kardexHistorico.ValorICMSCTE;
                kardexHistoricoCusto.ValorIPI = kardexHistorico.ValorIPI;
                kardexHistoricoCusto.ValorDespesasAcessorias = kardexHistorico.ValorDespesasAcessorias;
                kardexHistoricoCusto.ValorSubstituicaoTributaria = kardexHistorico.ValorSubstituicaoTributaria;
                kardexHistoricoCusto.ValorSubstituicaoTributariaDiminuirCusto = kardexHistorico.ValorSubstituicaoTributariaDiminuirCusto;
                kardexHistoricoCusto.ValorFCPST = kardexHistorico.ValorFCPST;
                kardexHistoricoCusto.ValorGuiaST = kardexHistorico.ValorGuiaST;
                kardexHistoricoCusto.ValorGuiaFCPST = kardexHistorico.ValorGuiaFCPST;
                kardexHistoricoCusto.ValorDiferencialAliquota = kardexHistorico.ValorDiferencialAliquota;
                kardexHistoricoCusto.ValorAbatimento = kardexHistorico.ValorAbatimento;
                kardexHistoricoCusto.ValorICM = kardexHistorico.ValorICM;
                kardexHistoricoCusto.ValorPIS = kardexHistorico.ValorPIS;
                kardexHistoricoCusto.ValorCOFINS = kardexHistorico.ValorCOFINS;
                kardexHistoricoCusto.ValorCOFINSImportacao = kardexHistorico.ValorCOFINSImportacao;
                kardexHistoricoCusto.ValorDesconto = kardexHistorico.ValorDesconto;
                kardexHistoricoCusto.ValorDescontoProcessoImportacao = kardexHistorico.ValorDescontoProcessoImportacao;
                kardexHistoricoCusto.ValorII = kardexHistorico.ValorII;
                // The source property is named OutrosValoresAdicionais, while the target is
                // OutrosValoresAdicionaisCompra.
                kardexHistoricoCusto.OutrosValoresAdicionaisCompra = kardexHistorico.OutrosValoresAdicionais;
                kardexHistoricoCusto.ValorSeguro = kardexHistorico.ValorSeguro;
                kardexHistoricoCusto.ValorIcmsSTRetidoCompra = kardexHistorico.ValorIcmsSTRetidoCompra;
                kardexHistoricoCusto.ValorDevolvido = kardexHistorico.ValorDevolvido;

                db.TAB_KardexHistoricosCustos.Add(kardexHistoricoCusto);
            }

            // With a shared context, the caller's own SaveChanges commits the kardex row and its
            // history.
            if (ExecutaTransacao)
                db.SaveChanges();

            // The returned entity has no key from the database until its context has been saved.
            return kardex;
        }
    }
}
