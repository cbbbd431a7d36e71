/*
 * Holds a file attached to a financial entry (CodFinanceiroBancosCaixa). Insert, update and delete
 * each first apply a permission check read from _db.UsuarioPermissoes. Insert and update then
 * require a description and a file. Validar stores the validation type and context, runs the base
 * validation, and then writes an audit entry naming the file and the entry.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_FinanceiroBancosCaixaArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            // _db is assigned first because ValidaAlteracaoBancosCaixa reads the current user's
            // permissions through it.
            Validar();

            #region Auditoria

            Auditoria auditoria = new Auditoria(_db);

            string descricao = "";

            if (auditoriaAcao == Auditoria.Acao.Excluiu) descricao = "Excluiu";
            else descricao = "Gravou";
            // Example: Descricao "boleto.pdf" on entry 42 gives "Gravou arquivo [boleto.pdf] do
            // título [42]".
            descricao += " arquivo [" + this.Descricao + "] do título [" + this.CodFinanceiroBancosCaixa.ToString() + "]";

            auditoria.Gravar(auditoriaAcao, descricao, "Arquivos titulos", this.Cod.ToString());

            #endregion Auditoria

        }
        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        /// <summary>
        /// The permission check runs first, so a blocked user receives that rule as well as any
        /// missing-field rules.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            ValidaAlteracaoBancosCaixa();

            AjustarCampos();

            ValidarCampos();

            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidaAlteracaoBancosCaixa();

            AjustarCampos();

            ValidarCampos();

            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            // Deletion is blocked by the same permission as editing, but does not require
            // description or file.
            ValidaAlteracaoBancosCaixa();
        }
        #endregion Toda validação que o objeto deve fazer ao incluir ou atualizar

        #region Ajusta Campos
        private void AjustarCampos()
        {
        }
        #endregion Ajusta Campos

        #region Validar Campos
        private void ValidarCampos()
        {
            // IsNullOrEmpty is used here, so a description made only of spaces is accepted.
            if (string.IsNullOrEmpty(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaArquivos>(x => x.Descricao)));

            if (string.IsNullOrEmpty(this.Arquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaArquivos>(x => x.Arquivo)));
        }
        #endregion Validar Campos


        #region ValidarRegistroDuplicado
        private void ValidarRegistroDuplicado()
        {

        }

        #endregion ValidarRegistroDuplicado

        /// <summary>
        /// When the BloquearAlteracaoTitulos permission converts to true, the rule is attached to
        /// CodFinanceiroBancosCaixa rather than to a field of the file.
        /// </summary>
        private void ValidaAlteracaoBancosCaixa()
        {
            if (ConversorHelper.Bool(_db.UsuarioPermissoes.BloquearAlteracaoTitulos))
                _inconformidades.Add(new RegraInvalida("Usuário sem permissão para alterar o Lançamento.",
                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FinanceiroBancosCaixaArquivos>(x => x.CodFinanceiroBancosCaixa)));
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodFinanceiroBancosCaixa { get; set; }
        public int? CodUsuarios { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }

        public virtual TAB_FinanceiroBancosCaixa TAB_FinanceiroBancosCaixa { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
