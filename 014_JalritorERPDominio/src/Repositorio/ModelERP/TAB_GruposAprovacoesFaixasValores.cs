/*
 * Holds one value range (ValorInicial to ValorFinal), optionally tied to an approval group and a
 * user, and owns the approver rows attached to that range. On insert and update, validation first
 * turns zero keys into null. It then checks that both bounds are non-negative and in order, and
 * rejects another row with the same bounds. That duplicate check is limited to the same group when
 * the general configuration selects control by product group, cost center and value range. On
 * delete, the dependent approver rows are queued for removal in the same context. Problems are
 * added to _inconformidades as RegraInvalida entries instead of being thrown.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GruposAprovacoesFaixasValores : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Stores the validation kind and the context in the inherited fields before calling the
        /// inherited Validar(). The order matters because ValidarRegistroDuplicado and
        /// RemoveRegistrosEstrangeiros read _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }
        #endregion

        #region Sobrescritas
        protected override void ValidarAoIncluir()
        {
            // AjustaCampos runs before the duplicate check so that the group filter there compares
            // the normalized (null) key rather than 0.
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // Only dependent rows are removed here; no rule can block deleting a range.
            RemoveRegistrosEstrangeiros();
        }
        #endregion

        #region Métodos 
        private void AjustaCampos()
        {
            // When the helper yields 0 for the key, the key is cleared to null, so 0 is never
            // stored as a group or user reference.
            if (ConversorHelper.Int(CodGruposAprovacoes) == 0)
                CodGruposAprovacoes = null;

            if (ConversorHelper.Int(CodUsuarios) == 0)
                CodUsuarios = null;
        }

        private void ValidarCampos()
        {
            // The three checks are independent and all of them can fire. For example, ValorInicial
            // -5 with ValorFinal -10 adds three entries.
            if (ValorInicial < 0)
                _inconformidades.Add(new RegraInvalida("Valor Inicial deve ser maior ou igual a 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValores>(x => x.ValorInicial)));

            if (ValorFinal < 0)
                _inconformidades.Add(new RegraInvalida("Valor Final deve ser maior ou igual 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValores>(x => x.ValorFinal)));

            // Equal bounds pass, because only a strictly smaller ValorFinal is rejected. For
            // example, 100 to 100 is accepted.
            if (ValorFinal < ValorInicial)
                _inconformidades.Add(new RegraInvalida("Valor Final deve ser maior que o Valor Inicial.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValores>(x => x.ValorFinal)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The query is composed lazily, so the optional group filter below joins the same
            // single query that Count() runs. Excluding the row's own Cod keeps an update from
            // matching itself.
            var rs = _db.TAB_GruposAprovacoesFaixasValores.Where(fv => fv.ValorInicial == this.ValorInicial
                                                                     && fv.ValorFinal == this.ValorFinal
                                                                     && fv.Cod != this.Cod);

            // Only exact matches of both bounds count as duplicates. Overlapping ranges such as
            // 0–100 and 50–150 are not flagged.
            if (_db.ConfGeral.ControleAprovacaoAlcadasOrdemCompra == ControleAprovacaoAlcadasOrdemCompra.UtilizarPorGrupoProdutosCentrosCustoFaixaValor)
                rs = rs.Where(x => x.CodGruposAprovacoes == CodGruposAprovacoes);

            if (rs.Count() > 0)
            {
                // Two entries mark both bound fields; only the second one carries the message
                // text.
                _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValores>(x => x.ValorInicial)));
                _inconformidades.Add(new RegraInvalida("Faixa de Valores já cadastrada com estes valores.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValores>(x => x.ValorFinal)));
            }
        }

        private void RemoveRegistrosEstrangeiros()
        {
            // RemoveRange marks the approver rows as deleted in the same context, so they are
            // removed by whatever save also deletes this range.
            if (TAB_GruposAprovacoesFaixasValoresAprovadores != null)
                _db.TAB_GruposAprovacoesFaixasValoresAprovadores.RemoveRange(TAB_GruposAprovacoesFaixasValoresAprovadores);
        }
        #endregion

        public TAB_GruposAprovacoesFaixasValores()
        {
            // Starts with an empty set, so the collection is null only if it is replaced from
            // outside.
            this.TAB_GruposAprovacoesFaixasValoresAprovadores = new HashSet<TAB_GruposAprovacoesFaixasValoresAprovadores>();
        }

        public int Cod { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodGruposAprovacoes { get; set; }
        public decimal ValorInicial { get; set; }
        public decimal ValorFinal { get; set; }

        /// <summary>
        /// Virtual navigation properties let Entity Framework load the related rows on demand.
        /// </summary>
        public virtual TAB_GruposAprovacoes TAB_GruposAprovacoes { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_GruposAprovacoesFaixasValoresAprovadores> TAB_GruposAprovacoesFaixasValoresAprovadores { get; set; }
    }
}
