/*
 * Validation for a file attached to a purchase requisition. Validar stores the validation type and
 * context, then runs the inherited Validar(). Insert and update check that the file content and a
 * description exist; cancel and delete add nothing. Unlike the requisition, no audit entry is
 * written here.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
using System;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.NF_e.Entidade;
    using Jalritor.Util;
    
    public class TAB_RequisicoesComprasArquivos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// pagina is accepted but not used by this method.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string pagina = "")
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();
        }
        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }
        protected override void ValidarAoCancelar()
        {
        }
        protected override void ValidarAoExcluir()
        {
        }
        private void AjustarCampos()
        {
        }
        private void ValidarCampos()
        {
            // Only null content is rejected; an empty byte array passes.
            if (this.ArquivoBytes == null)
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesComprasArquivos>(x => x.ArquivoBytes)));

            if (string.IsNullOrWhiteSpace(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição é obrigatória e não foi informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RequisicoesComprasArquivos>(x => x.Descricao)));

        }

        public TAB_RequisicoesComprasArquivos()
        {
        }

        public int Cod { get; set; }
        /// <summary>
        /// The requisition key is nullable and not checked, so a file can be validated without one.
        /// </summary>
        public Nullable<int> CodRequisicoesCompras { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public string Descricao { get; set; }
        public byte[] ArquivoBytes { get; set; }

        public virtual TAB_RequisicoesCompras TAB_RequisicoesCompras { get; set; }
    }
}
