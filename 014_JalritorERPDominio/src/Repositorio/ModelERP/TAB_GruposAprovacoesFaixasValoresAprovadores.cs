/*
 * Links one user as an approver, at a given level, to a value range. Insert and update require a
 * range, a user and a non-zero level. They also reject the same user appearing twice in the same
 * range. Deleting is refused while purchase order approval status rows still point at the
 * approver. Problems go into _inconformidades instead of throwing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GruposAprovacoesFaixasValoresAprovadores : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Sets the inherited kind and context before running the inherited Validar(); the
        /// duplicate query below depends on _db.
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
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // With the null-conditional operator, a null collection compares as null > 0, which is
            // false, so no issue is added. Only rows present in the collection are counted.
            if (TAB_OrdemCompraAprovadoresStatus?.Count > 0)
                _inconformidades.Add(new RegraInvalida("Existem ordens de compras vinculadas, não é possível excluir o registro.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValoresAprovadores>(x => x.Cod)));
        }
        #endregion

        #region Métodos 
        private void ValidarCampos()
        {
            // The keys are non-nullable ints, so 0 means "not informed".
            if (CodGruposAprovacoesFaixasValores == 0)
                _inconformidades.Add(new RegraInvalida("Faixa de valor não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValoresAprovadores>(x => x.CodGruposAprovacoesFaixasValores)));

            if (CodUsuariosAprovadores == 0)
                _inconformidades.Add(new RegraInvalida("Aprovador não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValoresAprovadores>(x => x.CodUsuariosAprovadores)));

            // The level is a byte; 0 is rejected and 1 to 255 are accepted.
            if (NivelUsuariosAprovadores == 0)
                _inconformidades.Add(new RegraInvalida("Nível do aprovador não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValoresAprovadores>(x => x.NivelUsuariosAprovadores)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The level is not part of the filter, so the same user at a different level in the
            // same range still counts as a duplicate. Excluding the row's own Cod keeps an update
            // from matching itself.
            var rs = _db.TAB_GruposAprovacoesFaixasValoresAprovadores.Where(c => c.CodUsuariosAprovadores == this.CodUsuariosAprovadores
                                                                                             && c.CodGruposAprovacoesFaixasValores == this.CodGruposAprovacoesFaixasValores
                                                                                             && c.Cod != this.Cod);

            if (rs.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Usuário já cadastrado como aprovador.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GruposAprovacoesFaixasValoresAprovadores>(x => x.CodUsuariosAprovadores)));
            }
        }
        #endregion

        public TAB_GruposAprovacoesFaixasValoresAprovadores()
        {
            // Starts empty so the delete check above counts zero rather than meeting null.
            this.TAB_OrdemCompraAprovadoresStatus = new HashSet<TAB_OrdemCompraAprovadoresStatus>();
        }

        public int Cod { get; set; }
        public int CodGruposAprovacoesFaixasValores { get; set; }
        public int CodUsuariosAprovadores { get; set; }
        public byte NivelUsuariosAprovadores { get; set; }
        /// <summary>
        /// Ativo is not examined by any of the checks in this class.
        /// </summary>
        public bool Ativo { get; set; }

        /// <summary>
        /// This navigation property is spelled TAB_GruposAprovacoesFixasValores, unlike the entity
        /// type it refers to.
        /// </summary>
        public virtual TAB_GruposAprovacoesFaixasValores TAB_GruposAprovacoesFixasValores { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_OrdemCompraAprovadoresStatus> TAB_OrdemCompraAprovadoresStatus { get; set; }
    }
}
