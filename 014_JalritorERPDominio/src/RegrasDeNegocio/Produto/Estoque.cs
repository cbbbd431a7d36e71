/*
 * Keeps per-product stock balances and records each movement in the stock ledger (TAB_Kardex), all
 * through one shared DataBaseEntities context. AcertoEstoque validates a request, finds or creates
 * the matching TAB_ProdutosEstoque row through RetornaEstoqueProduto, turns the request into a new
 * balance, optionally copies costs to every lot of the product, and writes a ledger entry through
 * AtualizaKardex. Changes are saved here only when the class built its own context; otherwise the
 * caller must call SaveChanges.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro;
    using Jalritor.Util;
    using Evvavex.Util;
    using System.Data.Entity;
    public partial class Estoque
    {
        /// <summary>
        /// Context shared by every query and change in the class; if the caller passed one in, the
        /// caller owns it and its saving.
        /// </summary>
        private DataBaseEntities db = null;
        /// <summary>
        /// True only when the constructor created the context itself, which makes AcertoEstoque
        /// call SaveChanges at its end.
        /// </summary>
        private Boolean ExecutaTransacao = false;
        public Estoque(DataBaseEntities db)
        {
            if (db == null)
            {
                this.db = new DataBaseEntities();
                this.ExecutaTransacao = true;
            }
            else
                this.db = db;
        }
        /// <summary>
        /// Returns the first stock row for product, company and stock type, narrowed by client and
        /// lot. Lot and grade flags come from _produtoImportador when it is set, otherwise from
        /// TAB_Produtos. With RetornaEmMemoria true it searches only the entities the context
        /// already tracks, which includes rows added but not yet saved.
        /// </summary>
        public TAB_ProdutosEstoque RetornaEstoqueProduto(int CodProdutos, int CodEmpresas, int TipoEstoque, int CodClientes, string Lote = "", bool RetornaEmMemoria = false)
        {
            //verifica se o produto controla lote
            var prod = _produtoImportador != null
                ? new { ControlarLote = (int)(_produtoImportador.ControlarLote ?? 0), ControlarGrade = (int)(_produtoImportador.ControlarGrade ?? 0) }
                : (from prods in db.TAB_Produtos
                        where prods.Cod == CodProdutos
                        select new { ControlarLote = prods.ControlarLote ?? 0, ControlarGrade = prods.ControlarGrade ?? 0 }).FirstOrDefault();
            if (!RetornaEmMemoria)
            {
                var est = (from estoque in db.TAB_ProdutosEstoque
                           where estoque.CodEmpresas == CodEmpresas
                                && estoque.CodProdutos == CodProdutos
                                && estoque.TipoEstoque == TipoEstoque
                           select estoque);
                // Zero or a negative client code means no client filter, so the first row of any
                // client is returned.
                if (CodClientes > 0)
                    est = from x in est where x.CodClientes == CodClientes select x;
                // The lot filter applies when the product controls lot or grade and a lot was
                // given, or whenever ControlarLote is 0; in that second case an empty Lote matches
                // only rows whose lot is empty.
                if ((prod.ControlarLote.Bool() || prod.ControlarGrade.Bool()) && !String.IsNullOrEmpty(Lote) || prod.ControlarLote == 0)
                {
                    est = from x in est where x.Lote.Equals(Lote) select x;
                }
                return est.FirstOrDefault();
            }
            else
            {
                // Local is the context's in-memory set, so this query runs as LINQ to Objects and
                // sees rows added earlier in the same context before they are saved.
                var est = from estoque in db.TAB_ProdutosEstoque.Local
                          where estoque.CodEmpresas == CodEmpresas
                                && estoque.CodProdutos == CodProdutos
                                && estoque.TipoEstoque == TipoEstoque
                          select estoque;
                if (CodClientes > 0)
                    est = from x in est where x.CodClientes == CodClientes select x;
                if ((prod.ControlarLote.Bool() || prod.ControlarGrade.Bool()) && !String.IsNullOrEmpty(Lote) || prod.ControlarLote == 0)
                {
                    est = from x in est where x.Lote.Equals(Lote) select x;
                }
                return est.FirstOrDefault();
            }
        }

        /// <summary>
        /// Applies a stock adjustment and returns the stock row it created or changed. It rewrites
        /// the caller's object: a missing Data becomes now, MotivoAcerto gets the previous balance
        /// appended, and for Entrada and Saida Quantidade is replaced by the resulting balance.
        /// </summary>
        public TAB_ProdutosEstoque AcertoEstoque(AcertoEstoque AcertoEstoque)
        {
            DateTime dataatual = AcertoEstoque.Data;
            // The date is settled here, before the posting-period check below uses it.
            if (dataatual == DateTime.MinValue)
                AcertoEstoque.Data = DateTime.Now;
            if (String.IsNullOrEmpty(AcertoEstoque.MotivoAcerto))
                throw new RegraDeNegocioException("Motivo do acerto de estoque não informado! Estoque não foi atualizado.");
            if (AcertoEstoque.CodProdutos <= 0)
                throw new RegraDeNegocioException("Produto não informado para realizar o acerto do estoque.");
            if (AcertoEstoque.CodEmpresas <= 0)
                throw new RegraDeNegocioException("Empresa não informada para realizar o acerto do estoque.");
            // Needs Ativo and the group's CalculoCusto; the values come from _produtoImportador
            // when it is set, else from the product and its group in the database.
            var prod = _produtoImportador != null
                ? new { Ativo = _produtoImportador.Ativo ?? false, CodProdutosGrupos = _produtoImportador.CodProdutosGrupos ?? 0, CalculoCusto = (int)_produtoImportador.CalculoCusto }
                : (from prods in db.TAB_Produtos
                        where prods.Cod == AcertoEstoque.CodProdutos
                        select new { Ativo = prods.Ativo ?? false, CodProdutosGrupos = prods.CodProdutosGrupos ?? 0, CalculoCusto = prods.TAB_ProdutosGrupos.CalculoCusto ?? 0 }).FirstOrDefault();
            if (!prod.Ativo)
                throw new RegraDeNegocioException("Não é possível alterar o estoque de um produto que não esta ativo.");
            // The posting-period check runs on the movement date before any stock value is
            // touched.
            var pLancamento = new PeriodoLancamento(db);
            pLancamento.Verificar(AcertoEstoque.Data);
            Boolean existeEstoque = true;
            decimal Quantidade = 0;
            decimal CustoAnterior = 0;
            decimal CustoMedioAnterior = 0;
            // The database is searched first; if nothing is found, a second search of tracked
            // entities catches a row added earlier in this context and not saved, so a second
            // adjustment updates it instead of adding a duplicate.
            TAB_ProdutosEstoque ret = RetornaEstoqueProduto(AcertoEstoque.CodProdutos, AcertoEstoque.CodEmpresas, AcertoEstoque.TipoEstoque, AcertoEstoque.CodClientes, AcertoEstoque.Lote);
            if (ret == null)
                ret = RetornaEstoqueProduto(AcertoEstoque.CodProdutos, AcertoEstoque.CodEmpresas, AcertoEstoque.TipoEstoque, AcertoEstoque.CodClientes, AcertoEstoque.Lote, true);
            if (ret == null)
            {
                ret = new TAB_ProdutosEstoque();
                existeEstoque = false;
            }
            else
            {
                Quantidade = ret.EstoqueAtual.GetValueOrDefault();
                CustoAnterior = ret.Custo.GetValueOrDefault();
                CustoMedioAnterior = ret.CustoMedio.GetValueOrDefault();
                if (!AcertoEstoque.DataAquisicao.HasValue)
                    AcertoEstoque.DataAquisicao = ret.DataAquisicao;
                existeEstoque = true;
            }
            // This runs before the type-specific conversion below, so it compares the stored
            // balance with Quantidade as passed in.
            if (AcertoEstoque.validarBloqueioAcertoEstoque)
            {
                //vai bloquear se foi informada uma quantidade diferente da qtd atual
                if ((Quantidade != AcertoEstoque.Quantidade))
                {
                    if (db.ConfGeral.BloquearAcertoEstoque.Bool())
                        throw new RegraDeNegocioException("Não é possível alterar o estoque. O sistema está bloqueado para esse tipo de operação!");
                }
            }
            decimal QuantidadeAcertoEstoque = 0;
            // Acerto sets the balance to the given quantity, and the ledger gets the absolute
            // difference: stored 10, requested 7 gives 3 and the note "Acertou para menos";
            // requested 12 gives 2 and "Acertou para mais".
            if (AcertoEstoque.Tipo == TipoAcertoEstoque.Acerto)
            {
                QuantidadeAcertoEstoque = Quantidade - AcertoEstoque.Quantidade;
                if (QuantidadeAcertoEstoque < 0)
                    QuantidadeAcertoEstoque *= -1;
                if (Quantidade < AcertoEstoque.Quantidade)
                {
                    AcertoEstoque.MotivoAcerto = String.Format("{0} [Est.Ant.: {1}] - Acertou para mais.", AcertoEstoque.MotivoAcerto, Quantidade);
                }
                else if (Quantidade > AcertoEstoque.Quantidade)
                {
                    AcertoEstoque.MotivoAcerto = String.Format("{0} [Est.Ant.: {1}] - Acertou para menos.", AcertoEstoque.MotivoAcerto, Quantidade);
                }
                else
                {
                    AcertoEstoque.MotivoAcerto = String.Format("{0} [Est.Ant.: {1}]", AcertoEstoque.MotivoAcerto, Quantidade);
                }
            }
            else if (AcertoEstoque.Tipo == TipoAcertoEstoque.Saida)
            {
                // Saida: stored 10, quantity 4 logs a movement of 4 and leaves Quantidade as the
                // new balance 6.
                QuantidadeAcertoEstoque = AcertoEstoque.Quantidade;
                //saida
                AcertoEstoque.Quantidade = Quantidade - AcertoEstoque.Quantidade;
            }
            else if (AcertoEstoque.Tipo == TipoAcertoEstoque.Entrada)
            {
                // Entrada: stored 10, quantity 4 logs 4 and sets the balance to 14.
                QuantidadeAcertoEstoque = AcertoEstoque.Quantidade;
                //entrada
                AcertoEstoque.Quantidade = Quantidade + AcertoEstoque.Quantidade;
            }
            ret.CodEmpresas = AcertoEstoque.CodEmpresas;
            ret.CodClientes = AcertoEstoque.CodClientes;
            ret.CodProdutos = AcertoEstoque.CodProdutos;
            ret.TipoEstoque = AcertoEstoque.TipoEstoque;
            ret.EstoqueAtual = AcertoEstoque.Quantidade;
            // The balance read before the change is kept as EstoqueAnterior.
            ret.EstoqueAnterior = Quantidade;
            // A blank lot keeps whatever lot the row already has; null is normalized to an empty
            // string so the lot filters in RetornaEstoqueProduto can compare it.
            if (!String.IsNullOrEmpty(AcertoEstoque.Lote))
                ret.Lote = AcertoEstoque.Lote;
            if (ret.Lote == null)
                ret.Lote = String.Empty;
            // Serial number is always overwritten, unlike lot and location, and null becomes
            // empty.
            ret.NumeroSerie = AcertoEstoque.NumeroSerie;
            if (ret.NumeroSerie == null)
                ret.NumeroSerie = String.Empty;
            // Location changes only when one is passed; an empty string is accepted and clears it.
            if (AcertoEstoque.LocalEstoque != null)
                ret.LocalEstoque = AcertoEstoque.LocalEstoque;
            if (ret.LocalEstoque == null)
                ret.LocalEstoque = String.Empty;
            // Cost fields change only when AtualizaCustos is set; the previous costs are saved
            // first so the row keeps one step of history.
            if (AcertoEstoque.AtualizaCustos)
            {
                ret.CustoAnterior = CustoAnterior;
                ret.CustoMedioAnterior = CustoMedioAnterior;
                ret.Custo = AcertoEstoque.Custo;
                ret.CustoMedio = AcertoEstoque.CustoMedio;
                ret.CustoCotacaoBruto = AcertoEstoque.CustoCotacaoBruto;
                ret.CustoCotacaoIPI = AcertoEstoque.CustoCotacaoIPI;
                ret.CustoCotacaoICMS = AcertoEstoque.CustoCotacaoICMS;
                ret.CustoCotacaoFrete = AcertoEstoque.CustoCotacaoFrete;
                ret.CustoCotacaoLiquido = AcertoEstoque.CustoCotacaoLiquido;
                ret.CustoCotacaoVariacao = AcertoEstoque.CustoCotacaoVariacao;
                // A base cash cost of -1 means keep the stored base cost and its date.
                if (AcertoEstoque.CustoBaseAVista != -1)
                {
                    ret.CustoBaseAVista = AcertoEstoque.CustoBaseAVista;
                    ret.DataCustoBaseAVista = AcertoEstoque.DataCustoBaseAVista;
                }
            }
            ret.DataAquisicao = AcertoEstoque.DataAquisicao;
            ret.DataUltimaAlteracao = DateTime.Now;
            // New rows go into _estoquesImportador when that list exists, otherwise into the
            // context. An existing row is marked Modified unless it is still Added, which keeps an
            // unsaved row from the tracked-entity search as an insert.
            if (!existeEstoque && _estoquesImportador != null)
                _estoquesImportador.Add(ret);
            else if (!existeEstoque)
                db.TAB_ProdutosEstoque.Add(ret);
            else if (db.Entry(ret).State != System.Data.Entity.EntityState.Added)
                db.Entry(ret).State = System.Data.Entity.EntityState.Modified;
            // When the group's CalculoCusto is 0 and a lot is given, the costs just set are copied
            // to every stock row of the same product, company, type and, if given, client, so all
            // lots carry the same cost.
            if (prod.CalculoCusto == 0 && !String.IsNullOrEmpty(AcertoEstoque.Lote))
            {
                if (AcertoEstoque.AtualizaCustos)
                {
                    var getTodosLote = from est in db.TAB_ProdutosEstoque
                                       where est.CodProdutos == AcertoEstoque.CodProdutos
                                             && est.CodEmpresas == AcertoEstoque.CodEmpresas
                                             && est.TipoEstoque == (int)AcertoEstoque.TipoEstoque
                                       select est;
                    if (AcertoEstoque.CodClientes > 0)
                        getTodosLote = from x in getTodosLote where x.CodClientes == AcertoEstoque.CodClientes select x;
                    // The query reads from the database, so rows added in this context but not
                    // saved are not in this list.
                    var lotes = getTodosLote.ToList();
                    if (lotes.Count() > 0)
                    {
                        foreach (var lt in lotes)
                        {
                            lt.CustoBaseAVista = ret.CustoBaseAVista;
                            lt.DataCustoBaseAVista = ret.DataCustoBaseAVista;
                            lt.CustoAnterior = ret.CustoAnterior;
                            lt.CustoMedioAnterior = ret.CustoMedioAnterior;
                            lt.Custo = ret.Custo;
                            lt.CustoMedio = ret.CustoMedio;
                            lt.CustoCotacaoBruto = ret.CustoCotacaoBruto;
                            lt.CustoCotacaoIPI = ret.CustoCotacaoIPI;
                            lt.CustoCotacaoICMS = ret.CustoCotacaoICMS;
                            lt.CustoCotacaoFrete = ret.CustoCotacaoFrete;
                            lt.CustoCotacaoLiquido = ret.CustoCotacaoLiquido;
                            lt.CustoCotacaoVariacao = ret.CustoCotacaoVariacao;
                            db.Entry(lt).State = System.Data.Entity.EntityState.Modified;
                        }
                    }
                }
            }
            // The ledger receives the movement size as its quantity and the final balance as
            // EstoqueAtual; Cancelamento is false here.
            AtualizaKardex(AcertoEstoque.CodEmpresas, AcertoEstoque.TipoEstoque, AcertoEstoque.CodProdutos, AcertoEstoque.Lote, QuantidadeAcertoEstoque, AcertoEstoque.Quantidade, AcertoEstoque.Custo, AcertoEstoque.CustoMedio, AcertoEstoque.Data, AcertoEstoque.CodClientes, AcertoEstoque.CodNotas, AcertoEstoque.NumeroNota, AcertoEstoque.Tipo, AcertoEstoque.MotivoAcerto, false, AcertoEstoque.CodPacking, AcertoEstoque.CodProducoesSementes, AcertoEstoque.CodProducoes, AcertoEstoque.CodProducao, AcertoEstoque.CodAgroAtividades, AcertoEstoque.DescarteProducaoSemente);
            // Only a context created by this class is saved here; with a caller's context the row
            // and ledger entry stay pending until the caller saves.
            if (ExecutaTransacao)
                db.SaveChanges();
            return ret;
        }
        /// <summary>
        /// Builds one ledger entry and adds it to the context without saving. Situacao is the
        /// adjustment type cast to char; when Cancelamento is set, Entrada is logged as 'S' and
        /// Saida as 'E', so a cancellation records the opposite direction.
        /// </summary>
        private void AtualizaKardex(int CodEmpresas, byte TipoEstoque, int CodProdutos, string Lote, decimal Quantidade, decimal EstoqueAtual, decimal Custo, decimal CustoMedio, DateTime Data, int CodClientes, int CodNotas, long NumeroNota, TipoAcertoEstoque TipoAcertoEstoque, String Motivo, Boolean Cancelamento = false, int CodPacking = 0, int CodProducoesSementes = 0, int CodProducoes = 0, int CodProducao = 0, int CodAgroAtividades = 0, bool DescarteProducaoSemente = false)
        {
            TAB_Kardex kar = new TAB_Kardex();
            kar.CodEmpresas = CodEmpresas;
            kar.CodClientes = CodClientes;
            kar.TipoEstoque = TipoEstoque;
            kar.CodProdutos = CodProdutos;
            kar.Lote = Lote;
            kar.CodNotas = CodNotas;
            kar.NumeroNota = NumeroNota;
            kar.QuantidadeNota = Quantidade;
            kar.EstoqueAtual = EstoqueAtual;
            kar.Custo = Custo;
            kar.CustoMedio = CustoMedio;
            kar.Data = Data;
            kar.Situacao = ((char)TipoAcertoEstoque).ToString();
            if (Cancelamento)
            {
                if (TipoAcertoEstoque == TipoAcertoEstoque.Entrada)
                    kar.Situacao = 'S'.ToString();
                else if (TipoAcertoEstoque == TipoAcertoEstoque.Saida)
                    kar.Situacao = 'E'.ToString();
            }
            kar.Motivo = Motivo;
            kar.CodPacking = CodPacking;
            kar.CodProducoesSementes = CodProducoesSementes;
            // Production and activity codes are set only when positive, so zero leaves each
            // property at its default; CodPacking and CodProducoesSementes are always assigned.
            if (CodProducoes > 0)
                kar.CodProducoes = CodProducoes;
            if (CodProducao > 0)
                kar.CodProducao = CodProducao;
            if (CodAgroAtividades > 0)
                kar.CodAgroAtividades = CodAgroAtividades;
            kar.DescarteProducaoSemente = DescarteProducaoSemente;
            db.TAB_Kardex.Add(kar);
        }
    }
}
