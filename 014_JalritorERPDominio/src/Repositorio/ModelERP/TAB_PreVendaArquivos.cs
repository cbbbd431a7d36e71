/*
 * Validates a file record attached to a pre-sale and writes an audit entry for it. Validar(tipo,
 * db) stores the validation type and the context, then runs the inherited validation. Its insert
 * and update overrides require a pre-sale link, a description and a file value. Afterwards it
 * writes an Auditoria entry through the same context, with text that reads "Excluiu" when
 * auditoriaAcao is Excluiu and "Gravou" for any other action.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Data.SqlClient;
    using System.Transactions;
    using Jalritor.Util;
    using Evvavex.Util;
    using Jalritor.Util.UI;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Evvavex.RegrasPromocoes;

    public class TAB_PreVendaArquivos : EntidadeRN, IEntidade
    {
        public TAB_PreVendaArquivos()
        {
        }

        public int Cod { get; set; }
        public int CodPreVenda { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }

        public virtual TAB_PreVenda TAB_PreVenda { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // Runs after Validar(), so the message uses the field values as they stand after
            // validation. For example, deleting file "Contrato" of pre-sale 42 logs "Excluiu
            // Arquivo [Contrato] da Pré-Venda [42]".
            new Auditoria(_db).Gravar(auditoriaAcao,
                String.Format("{0} Arquivo [{1}] da Pré-Venda [{2}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    Descricao,
                    CodPreVenda.ToString()),
                "Arquivos Pré-Vebda", Cod.ToString(), "");
        }

        #region Métodos Validar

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
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // A link made only through the TAB_PreVenda navigation is accepted while CodPreVenda
            // is 0.
            if (CodPreVenda == 0 && TAB_PreVenda == null)
                _inconformidades.Add(new RegraInvalida("Pré-Venda não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PreVendaArquivos>(x => x.CodPreVenda)));

            // IsNullOrEmpty lets a description made only of spaces pass, unlike the whitespace
            // checks used by the other entities here.
            if (string.IsNullOrEmpty(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PreVendaArquivos>(x => x.Descricao)));

            if (string.IsNullOrEmpty(Arquivo))
                _inconformidades.Add(new RegraInvalida("Arquivo não informado", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PreVendaArquivos>(x => x.Arquivo)));
        }

        private void ValidarRegistroDuplicado()
        {
        }

        #endregion
    }
}
