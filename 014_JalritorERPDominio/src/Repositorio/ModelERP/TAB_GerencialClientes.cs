/*
 * Holds a per-user record and validates it on include and update, where a user code of 0 is
 * reported as missing; cancel and delete add no checks.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.NF_e.Entidade;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GerencialClientes : EntidadeRN, IEntidade
    {
        public TAB_GerencialClientes() { }

        /// <summary>
        /// Stores the validation type and context in the inherited fields, then delegates to the
        /// base Validar.
        /// </summary>
        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos() { }

        private void ValidarCampos()
        {
            if (this.CodUsuarios == 0) _inconformidades.Add(new RegraInvalida(string.Format("Usuário não informado."), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GerencialClientes>(x => x.CodUsuarios)));
        }

        public int Cod { get; set; }
        /// <summary>
        /// Not nullable, so an unset user code reads as 0, which is the value ValidarCampos
        /// rejects.
        /// </summary>
        public int CodUsuarios { get; set; }
        public string JsonCamposVisiveis { get; set; }
        public GerencialClientesGuia Guia { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
