/*
 * Validates document messages and blocks changes that would break ICMS records pointing at them.
 * Include and update first clear the GIA codes when the finality is not ConfiguracoesFiscais, then
 * check the fields, then look for a duplicate. Update and delete also inspect the related
 * ProdutosICMS and RegrasICMS collections. Validar writes an audit entry after the inherited
 * Validar, naming the code, the description and the finality description.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens;
    using Jalritor.Util.UI.Mensagens.Exception;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Evvavex.Util;

    public partial class TAB_MensagensDocumentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Mensagem de documentos. [{1} - {2}] da finalidade [{3}]",
                                                                           auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                           this.Cod.ToString(), this.Descricao, Finalidade.RetornaDescricaoDoEnumerado(true)),
                                                                  "MensagensDocumentos", this.Cod.ToString(), "", false);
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

            // On update, a message that still has linked ICMS products or rules must keep the
            // ConfiguracoesFiscais finality. With no links, any finality is accepted.
            if (Finalidade != MensagensDocumentosFinalidade.ConfiguracoesFiscais
                && (this.TAB_ProdutosICMS.Count() > 0 || this.TAB_RegrasICMS.Count() > 0))
                _inconformidades.Add(new RegraInvalida("Não é possível alterar a finalidade da mensagem, existem documentos relacionados.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Finalidade)));
            
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
            // Deletion is refused while any ICMS product or rule references the message; the
            // failure is recorded against Cod.
            if (this.TAB_ProdutosICMS.Count() > 0 || this.TAB_RegrasICMS.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Não é possível excluir a mensagem, existem documentos relacionados.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Cod)));
        }

        private void AjustarCampos()
        {
            // Only fiscal configuration messages keep GIA codes. Clearing them before the
            // duplicate check means the query compares non-fiscal messages with empty codes.
            if (Finalidade != MensagensDocumentosFinalidade.ConfiguracoesFiscais)
            {
                CodigoGiaVA = string.Empty;
                CodigoGiaVB = string.Empty;
            }
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Descricao)));
            // Null already fails the blank test above, and the null guard keeps this length test
            // from reading it. A 501-character text gets only the size message.
            if (Descricao != null && Descricao.Length > 500)
                _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 500 caracteres", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Descricao)));
            // The enum's zero value is treated as not informed, so a finality that was never set
            // is rejected.
            if (Finalidade == default(MensagensDocumentosFinalidade))
                _inconformidades.Add(new RegraInvalida("Finalidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Finalidade)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excludes the record's own Cod so an update does not match itself. A row counts as a
            // duplicate only when description, both GIA codes and finality all match, so the same
            // text with a different finality is allowed.
            var mensagensCadastradas = _db.TAB_MensagensDocumentos.Where(m => m.Cod != Cod && m.Descricao.Equals(Descricao) && m.CodigoGiaVA == CodigoGiaVA && m.CodigoGiaVB == CodigoGiaVB && m.Finalidade == Finalidade);

            if (mensagensCadastradas.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Mensagem de documentos {0}, para a finalidade {1} já cadastrada.", 
                                         Descricao, Finalidade.RetornaDescricaoDoEnumerado(true)), ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MensagensDocumentos>(x => x.Descricao)));
            }
        }


        #region Construtores

        /// <summary>
        /// Empty sets let the Count() checks in the update and delete hooks run on a new instance
        /// without null checks.
        /// </summary>
        public TAB_MensagensDocumentos()
        {
            this.TAB_ProdutosICMS = new HashSet<TAB_ProdutosICMS>();
            this.TAB_RegrasICMS = new HashSet<TAB_RegrasICMS>();
        }

        #endregion

        #region Atributos

        public int Cod { get; set; }

        public MensagensDocumentosFinalidade Finalidade { get; set; }

        public string Descricao { get; set; }

        public string CodigoGiaVA { get; set; }

        public string CodigoGiaVB { get; set; }

        #endregion

        #region Relacionamentos

        public virtual ICollection<TAB_ProdutosICMS> TAB_ProdutosICMS { get; set; }

        public virtual ICollection<TAB_RegrasICMS> TAB_RegrasICMS { get; set; }

        #endregion
    }
}
