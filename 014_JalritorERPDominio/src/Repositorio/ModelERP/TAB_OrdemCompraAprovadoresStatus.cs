/*
 * Records one approver's decision on one purchase order: the status, a reason, the approval date
 * and an active flag. Insert and update require a non-zero order key and approver key. A reason is
 * required only when the status is NaoAprovado. DataAprovacao and Ativo are not validated.
 * Problems go into _inconformidades.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Evvavex.Util;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_OrdemCompraAprovadoresStatus : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Stores the kind and the context for the inherited Validar().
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
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }
        #endregion

        #region Métodos 
        private void ValidarCampos()
        {
            // Both keys are non-nullable ints, so 0 means "not informed".
            if (CodOrdemCompras == 0)
                _inconformidades.Add(new RegraInvalida("Cotação de compra não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAprovadoresStatus>(x => x.CodOrdemCompras)));

            if (CodGruposAprovacoesFaixasValoresAprovadores == 0)
                _inconformidades.Add(new RegraInvalida("Aprovador não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAprovadoresStatus>(x => x.CodGruposAprovacoesFaixasValoresAprovadores)));

            // A reason is needed only for rejection. For example, NaoAprovado with Motivo "   "
            // adds an issue, while any other status with an empty Motivo is accepted.
            if (StatusLiberacao == OrdemCompraLiberacaoStatus.NaoAprovado && string.IsNullOrWhiteSpace(Motivo))
                 _inconformidades.Add(new RegraInvalida("Motivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_OrdemCompraAprovadoresStatus>(x => x.Motivo)));

        }
        #endregion

        public int Cod { get; set; }
        public int CodOrdemCompras { get; set; }
        public int CodGruposAprovacoesFaixasValoresAprovadores { get; set; }
        public OrdemCompraLiberacaoStatus StatusLiberacao { get; set; }
        public string Motivo { get; set; }
        public DateTime? DataAprovacao { get; set; }
        public bool Ativo { get; set; }

        /// <summary>
        /// The approver row referenced by CodGruposAprovacoesFaixasValoresAprovadores, under the
        /// navigation name TAB_GruposAprovacoesFixasValoresAprovadores.
        /// </summary>
        public virtual TAB_GruposAprovacoesFaixasValoresAprovadores TAB_GruposAprovacoesFixasValoresAprovadores { get; set; }
        public virtual TAB_OrdemCompra TAB_OrdemCompra { get; set; }
    }
}
