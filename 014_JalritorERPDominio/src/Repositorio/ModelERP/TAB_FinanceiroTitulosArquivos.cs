/*
 * Validates a file attached to a financial title and writes an audit entry after validation.
 * Validar stores the mode and context, runs the inherited Validar, and then records through
 * Auditoria a text built from the action, the description and the title code. If validation
 * throws, the audit call is not reached. Include, update and delete all pass through the
 * permission check on title changes, so a user blocked from altering titles cannot add, edit or
 * remove attachments either.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.Util;

    public partial class TAB_FinanceiroTitulosArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            // auditoriaAcao is inherited. Any action other than Excluiu is written as Gravou, so
            // an include and an update produce the same wording.
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} arquivo [{1}] do título [{2}]",
                                                                           auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                           Descricao, CodFinanceiroTitulos.ToString()),
                                                                  "Arquivos titulos", this.Cod.ToString(), "", false);

        }

        protected override void ValidarAoIncluir()
        {
            this.ValidaAlteracaoTitulo();
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.ValidaAlteracaoTitulo();
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            ValidaAlteracaoTitulo();
        }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            // The title may be given either by its key or by the navigation object, so an
            // attachment linked to a title object whose key is still 0 passes. It is flagged only
            // when both are missing.
            if (this.CodFinanceiroTitulos == 0 && this.TAB_FinanceiroTitulos == null)
                _inconformidades.Add(new RegraInvalida("Título não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosArquivos>(x => x.CodFinanceiroTitulos)));

            if (string.IsNullOrEmpty(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosArquivos>(x => x.Descricao)));

            if (string.IsNullOrEmpty(Arquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosArquivos>(x => x.Arquivo)));
        }

        private void ValidarRegistroDuplicado()
        {

        }

        private void ValidaAlteracaoTitulo()
        {
            // The permission flag is read from the user settings held on the context; when it is
            // set, the failure is recorded against CodFinanceiroTitulos.
            if (_db.UsuarioPermissoes.BloquearAlteracaoTitulos.Bool())
                _inconformidades.Add(new RegraInvalida("Usuário sem permissão para alterar o título.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroTitulosArquivos>(x => x.CodFinanceiroTitulos)));
        }

        #region Atributos

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodFinanceiroTitulos { get; set; }

        public string Descricao { get; set; }

        public string Arquivo { get; set; }

        #endregion

        #region Relacionamentos

        public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }

        #endregion
    }
}
