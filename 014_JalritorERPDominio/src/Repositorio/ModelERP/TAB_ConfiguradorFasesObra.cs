/*
 * Holds a work-phase configuration record (code, description, type) and enforces its save and
 * delete rules against the database context passed in. The public Validar stores the operation
 * kind and context in inherited fields, runs the inherited Validar(), whose per-operation hooks
 * below add RegraInvalida entries to _inconformidades, and then writes an audit entry. Inclusion
 * and update both require a description and reject another record with the same description and
 * type. Deletion is refused while any of the three collections of order-item phase links is
 * non-empty.
 */
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ConfiguradorFasesObra : EntidadeRN, IEntidade
    {
        #region [ C O N S T R U T O R ]

        /// <summary>
        /// The three link collections start as empty sets, so counting them on a freshly created
        /// instance never meets null.
        /// </summary>
        public TAB_ConfiguradorFasesObra()
        {
            TAB_ConfiguradorFasesObraPavimento = new HashSet<TAB_PedidosItensFasesObra>();
            TAB_ConfiguradorFasesObraFase = new HashSet<TAB_PedidosItensFasesObra>();
            TAB_ConfiguradorFasesObraSubFase = new HashSet<TAB_PedidosItensFasesObra>();
        }

        #endregion

        #region [ P R O P R I E D A D E S ]

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public Tipo Tipo { get; set; }

        /// <summary>
        /// Each of these three collections holds order-item phase links that point at this record
        /// in a separate role, and ValidarAoExcluir checks all three.
        /// </summary>
        public virtual ICollection<TAB_PedidosItensFasesObra> TAB_ConfiguradorFasesObraPavimento { get; set; }

        public virtual ICollection<TAB_PedidosItensFasesObra> TAB_ConfiguradorFasesObraFase { get; set; }

        public virtual ICollection<TAB_PedidosItensFasesObra> TAB_ConfiguradorFasesObraSubFase { get; set; }

        #endregion

        #region [ M E T O D O S ]
        #region [ V A L I D A T E ]

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // Runs once validation returns. The action word is "Excluiu" only for a delete audit
            // action and "Gravou" otherwise, and the record code serves both in the text and as
            // the audit key.
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Fases de Obra [{1} - {2}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString(), Descricao), "FasesObra", Cod.ToString());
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
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // A null collection counts as having no links, so only a non-empty set blocks the
            // delete.
            if ((TAB_ConfiguradorFasesObraPavimento != null && TAB_ConfiguradorFasesObraPavimento.Count > 0) || (TAB_ConfiguradorFasesObraFase != null && TAB_ConfiguradorFasesObraFase.Count > 0) || (TAB_ConfiguradorFasesObraSubFase != null && TAB_ConfiguradorFasesObraSubFase.Count > 0))
                _inconformidades.Add (new RegraInvalida($"Fase de Obra {Descricao} do tipo {Tipo} possui vínculo com itens de pedidos. Não é possível realizar a exclusão da mesma."));
        }

        #endregion


        #region [ R E G R A S   D E   N E G O C I O ]

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(Descricao))
                _inconformidades.Add( new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFasesObra>(x => x.Descricao)));
            else if (Descricao.Length > 500)
                _inconformidades.Add (new RegraInvalida("Descrição não pode conter mais de 500 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFasesObra>(x => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A duplicate is another row (different Cod) with exactly the same description and
            // type. For example, "Térreo" may exist once per Tipo.
            var qryVerificaDsFaseObra = _db.TAB_ConfiguradorFasesObra.Where(f => f.Cod != Cod && f.Descricao.Equals(Descricao) && f.Tipo == Tipo);
            if (qryVerificaDsFaseObra.Count() > 0)
                _inconformidades.Add(new RegraInvalida($"Fase de Obra {Descricao} do tipo {Tipo} já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFasesObra>(x => x.Descricao)));
        }

        #endregion
        #endregion
    }
}
