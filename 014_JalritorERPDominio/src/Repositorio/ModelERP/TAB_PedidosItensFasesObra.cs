/*
 * Splits an order item's quantity across construction stages (pavement, phase, subphase) and
 * guards those splits against shipments already made from them. Validar stores the validation kind
 * and context, runs the inherited Validar, then writes an audit entry keyed by Cod. Insert and
 * update turn zero stage keys into null, require each stage the configurator table has rows for,
 * and keep the sum of splits within the item's quantity. Update also blocks changing the stages of
 * a shipped split and shrinking it below what was shipped. Delete is refused while any matching
 * shipment item exists.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_PedidosItensFasesObra : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Fases de Obra [{1} - {2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    Cod.ToString(),
                    CodProdutos
                ),
                "PedidosItensFasesObra",
                Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();

            // AsNoTracking reads the stored row, not this tracked instance. A row comes back only
            // when at least one stage key differs, for example a stored CodFase of 3 against a new
            // value of 4.
            TAB_PedidosItensFasesObra faseAnterior = _db.TAB_PedidosItensFasesObra.AsNoTracking().Where(fase => fase.Cod == Cod && (fase.CodPavimento != CodPavimento || fase.CodFase != CodFase || fase.CodSubFase != CodSubFase)).FirstOrDefault();

            if (faseAnterior != null)
            {
                // Shipments are looked up under the old stage keys, because those are the keys
                // that existing shipment items refer to.
                bool temExpedicao = RetornaQueryExpedicaoItemFasesObra(faseAnterior.CodPavimento, faseAnterior.CodFase, faseAnterior.CodSubFase).Any();

                if (temExpedicao)
                    _inconformidades.Add(new RegraInvalida("Não é possível alterar a fase, pavimento ou subfase depois de gerar a expedição."));
            }

            // Only shipment items with CodExpedicao above zero count. Sum gives null over no rows,
            // and ?? turns that into 0. For example, 10 shipped against a new Quantidade of 8 is
            // rejected.
            decimal quantidadeTotalExpedida = RetornaQueryExpedicaoItemFasesObra(CodPavimento, CodFase, CodSubFase).Where(x => x.CodExpedicao > 0).Sum(x => x.Quantidade) ?? 0;

            if (quantidadeTotalExpedida > Quantidade)
                _inconformidades.Add(new RegraInvalida("Quantidade informada é menor do que a quantidade em expedição.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.Quantidade)));


            // On update, the duplicate check runs last, after the stage-change and
            // shipped-quantity checks.
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            VerificaReferenciasEstrangeiras();
        }

        private void AjustarCampos()
        {
            // Zero is stored as null, so an unset stage takes part in the duplicate and shipment
            // comparisons as null.
            if (CodPavimento == 0)
                CodPavimento = null;

            if (CodFase == 0)
                CodFase = null;

            if (CodSubFase == 0)
                CodSubFase = null;
        }

        private void ValidarCampos()
        {
            // Loads every configured Tipo once. A stage is required only if at least one
            // configurator row has that Tipo.
            List<Tipo> tiposConfigurados = _db.TAB_ConfiguradorFasesObra.Select(conf => conf.Tipo).ToList();

            if (!CodPavimento.HasValue && tiposConfigurados.Where(x => x == Tipo.Pavimento).Count() > 0)
                _inconformidades.Add(new RegraInvalida("Pavimento não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.CodPavimento)));

            if (!CodFase.HasValue && tiposConfigurados.Where(x => x == Tipo.Fase).Count() > 0)
                _inconformidades.Add(new RegraInvalida("Fase não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.CodFase)));

            if (!CodSubFase.HasValue && tiposConfigurados.Where(x => x == Tipo.SubFase).Count() > 0)
                _inconformidades.Add(new RegraInvalida("SubFase não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.CodSubFase)));

            if (CodPedidosItens == 0 && TAB_PedidosItens == null)
                _inconformidades.Add(new RegraInvalida("Item do pedido não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.CodPedidosItens)));

            if (CodProdutos == 0 && TAB_Produtos == null)
                _inconformidades.Add(new RegraInvalida("Produto não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.CodProdutos)));

            if (Quantidade <= 0)
                _inconformidades.Add(new RegraInvalida("Quantidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.Quantidade)));

            // If the item is attached but not yet saved (key 0), its in-memory quantity is used.
            // Otherwise the quantity is read by item key and product, and is 0 when no row matches
            // or the value is null.
            decimal quantidadeTotalDoProduto = CodPedidosItens == 0 && TAB_PedidosItens != null
                ? TAB_PedidosItens.Quantidade ?? 0.0M
                : _db.TAB_PedidosItens.Where(it => it.Cod == CodPedidosItens && it.CodProdutos == CodProdutos).Select(it => it.Quantidade).FirstOrDefault() ?? 0.0M;

            // Adds up the other splits of the same item and product, then adds this split. For
            // example, others totalling 6 plus this split of 5 gives 11, which fails against an
            // item quantity of 10.
            decimal quantidadeTotalFasesObra = _db.TAB_PedidosItensFasesObra.Where(fases => fases.Cod != Cod && fases.CodPedidosItens == CodPedidosItens && fases.CodProdutos == CodProdutos).Select(fases => fases.Quantidade).ToList().Sum() + Quantidade;

            if (quantidadeTotalFasesObra > quantidadeTotalDoProduto)
                _inconformidades.Add(new RegraInvalida("Soma das quantidades das fases de obra é maior que a informada no produto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosItensFasesObra>(x => x.Quantidade)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A split counts as a duplicate when another row has the same item, product and all
            // three stage keys.
            IQueryable<TAB_PedidosItensFasesObra> query = _db.TAB_PedidosItensFasesObra.Where(f => f.Cod != Cod && f.CodPedidosItens == CodPedidosItens && f.CodProdutos == CodProdutos && f.CodPavimento == CodPavimento && f.CodFase == CodFase && f.CodSubFase == CodSubFase);

            if (query.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Não foi possivel adicionar, pois já foi adicionado quantidade para a fase, pavimento, subfase informada.", CodProdutos)));
            }
        }

        private void VerificaReferenciasEstrangeiras()
        {
            // Delete is blocked when any shipment item matches this split's item, product and
            // stages.
            bool temExpedicao = RetornaQueryExpedicaoItemFasesObra(CodPavimento, CodFase, CodSubFase).Any();

            if (temExpedicao)
                _inconformidades.Add(new RegraInvalida("Não é possível excluir. Este item está em uma expedição."));
        }

        private IQueryable<TAB_ExpedicaoItens> RetornaQueryExpedicaoItemFasesObra(int? codPavimento, int? codFase, int? codSubFase)
        {
            // The order item is loaded for its order key and item number, which are the fields
            // shipment items use to point back to it.
            TAB_PedidosItens pedidoItens = _db.TAB_PedidosItens.Where(pedIt => pedIt.Cod == CodPedidosItens).FirstOrDefault();
            return _db.TAB_ExpedicaoItens.Where(it => it.CodPavimento == codPavimento && it.CodFase == codFase && it.CodSubFase == codSubFase && it.CodProdutos == CodProdutos && it.CodPedidos == pedidoItens.CodPedidos && it.ItemPedido == pedidoItens.Item);
        }

        public int Cod { get; set; }
        public int CodPedidosItens { get; set; }
        public int CodProdutos { get; set; }
        public int? CodPavimento { get; set; }
        public int? CodFase { get; set; }
        public int? CodSubFase { get; set; }
        public decimal Quantidade { get; set; }

        public virtual TAB_PedidosItens TAB_PedidosItens { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        /// <summary>
        /// Three navigations to the same configurator table, one for each stage key.
        /// </summary>
        public virtual TAB_ConfiguradorFasesObra TAB_ConfiguradorFasesObraPavimento { get; set; }
        public virtual TAB_ConfiguradorFasesObra TAB_ConfiguradorFasesObraFase { get; set; }
        public virtual TAB_ConfiguradorFasesObra TAB_ConfiguradorFasesObraSubFase { get; set; }
    }
}
