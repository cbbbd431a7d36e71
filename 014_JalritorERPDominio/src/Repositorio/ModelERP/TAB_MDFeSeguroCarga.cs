/*
 * Validates the cargo insurance data of an MDF-e and audits each save or delete. Include and
 * update normalise fields in AjustarCampos before ValidarCampos runs, and the checks depend on
 * that order: a responsible-customer code of 0 becomes null first and is then caught by the null
 * test. The audit entry written after the inherited Validar combines the MDFe code and the policy
 * number.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.Util;

    public partial class TAB_MDFeSeguroCarga : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Seguro da Carga [{1} - {2}]",
                                                                           auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                           "MDFe: " + CodMDFe.ToString(),
                                                                           "Apólice: " + NumeroApoliceSeguro),
                                                                  "Seguro da Carga", this.Cod.ToString(), "", false);
        }

        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }

        private void AjustarCampos()
        {
            // Turns 0 into null, so the nullable key refers to no customer and ValidarCampos sees
            // it as absent.
            if (CodClientesResponsavelSeguro == 0)
                CodClientesResponsavelSeguro = null;

            // An insurance record that has neither an MDF-e nor a user is assigned to the session
            // user. Once either is set, it is left unchanged.
            if (CodUsuarios == null && CodMDFe == null)
                CodUsuarios = _db.SessionUser.Cod;
        }

        private void ValidarCampos()
        {
            // The responsible customer is required only when ResponsavelSeguro equals 2. For any
            // other value, null included, a missing customer passes.
            if(CodClientesResponsavelSeguro == null && ResponsavelSeguro == 2)
                _inconformidades.Add(new RegraInvalida("Erro: Não é possível gravar seguro da carga sem responsável.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MDFeSeguroCarga>(x => x.CodClientesResponsavelSeguro)));
            // Seguradora, policy number and endorsement number are each required. Blank or
            // whitespace-only numbers count as missing, and every failure is collected rather than
            // thrown.
            if(CodClientesSeguradora == 0) 
                _inconformidades.Add(new RegraInvalida("Erro: Não é possível gravar seguro da carga sem seguradora.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MDFeSeguroCarga>(x => x.CodClientesSeguradora)));
            if(string.IsNullOrWhiteSpace(NumeroApoliceSeguro)) 
                _inconformidades.Add(new RegraInvalida("Erro: Não é possível gravar seguro da carga sem número da apólice.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MDFeSeguroCarga>(x => x.NumeroApoliceSeguro)));
            if(string.IsNullOrWhiteSpace(NumeroAverbacaoSeguro)) 
                _inconformidades.Add(new RegraInvalida("Erro: Não é possível gravar seguro da carga sem número da averbação.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MDFeSeguroCarga>(x => x.NumeroAverbacaoSeguro)));
        }

        private void ValidarRegistroDuplicado()
        {
            
        }

        #region Atributos

        /// <summary>
        /// Identity key generated by the database.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        /// <summary>
        /// CodMDFe and CodUsuarios are both nullable, and AjustarCampos fills the user when both
        /// are empty.
        /// </summary>
        public int? CodMDFe { get; set; }

        public int? CodUsuarios { get; set; }

        public int? ResponsavelSeguro { get; set; }

        public int? CodClientesResponsavelSeguro { get; set; }

        public int? CodClientesSeguradora { get; set; }

        public string NumeroApoliceSeguro { get; set; }

        public string NumeroAverbacaoSeguro { get; set; }

        #endregion

        #region Relacionamentos

        public virtual TAB_MDFe TAB_MDFe { get; set; }

        public virtual TAB_Clientes TAB_Clientes { get; set; }

        public virtual TAB_Clientes TAB_Clientes_ResponsavelSeguro { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        #endregion
        
    }
}
