/*
 * Models a message template tied to a messaging provider, with an example body, component
 * variables and many dependent collections, and validates it. The public Validar stores the
 * validation type and database context, then runs the inherited Validar(). Insert and update both
 * run the empty adjustment, the field checks and a duplicate-name query. Delete is refused when
 * sending configurations reference the template or linked provider messages are present. Every
 * failure lands in the inherited _inconformidades list, and the constructor gives each collection
 * an empty set so the checks can read them on new instances.
 */
using System.Collections.Generic;
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_TemplatesMensagens : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            // This must be set before Validar() runs, because the duplicate and delete checks
            // query _db.
            _db = db;

            Validar();
        }

        #region Métodos Overrides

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
            // Any sending configuration whose CodTemplatesMensagens equals this Cod blocks the
            // delete.
            IQueryable<TAB_ConfiguradorEnvioMensagem> query = _db.TAB_ConfiguradorEnvioMensagem.AsQueryable();
            query = query.Where(x => x.CodTemplatesMensagens == Cod);

            if (query.Any())
            {
                _inconformidades.Add(new RegraInvalida($"Não é possível excluir o template pois existem configurações de envio de mensagem vinculadas a esse template.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Nome)));
            }

            // Reads the navigation collection instead of querying, so it sees only the rows loaded
            // into it, and a null collection counts as none. Both delete checks run, so both
            // messages can appear together. This one is keyed to the grid name rather than to a
            // property.
            if (TAB_MensagensProvedores?.Count > 0) _inconformidades.Add(new RegraInvalida($"Há mensagens vinculadas. Não é possível realizar a exclusão.", "GridTemplatesMensagens"));

        }

        #endregion

        #region Cod

        /// <summary>
        /// Until the database assigns it, this holds whatever was set (0 by default), and the
        /// duplicate query excludes rows with that Cod.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        #endregion Cod

        #region Nome

        // ******************************
        // Nome do Template
        // ******************************
        public string Nome { get; set; }

        #endregion Nome

        #region IdUploadArquivo
        public string IdUploadArquivo { get; set; }
        #endregion IdUploadArquivo

        #region Descricao

        // ******************************
        // Descricao do Template
        // ******************************
        public string Descricao { get; set; }

        #endregion Descricao

        // ******************************
        // Exemplo do Template
        // ******************************
        #region Corpo

        public string Corpo { get; set; }

        #endregion Corpo

        #region Matéria

        // ******************************
        // Matéria do E-mail
        // ******************************
        public string Motivo { get; set; }

        #endregion Matéria

        #region MediaType

        // ******************************
        // Tipo da Mídia
        // ******************************
        public string MediaType { get; set; }

        #endregion MediaType

        #region Categoria

        public CategoriaTemplate Categoria { get; set; }

        #endregion Categoria
        
        #region Cabecalho

        public CabecalhoTemplate Cabecalho { get; set; }

        #endregion Cabecalho

        #region Midia

        public MidiaTemplate Midia { get; set; }

        #endregion Midia

        #region Status

        public StatusTemplate Status { get; set; }

        #endregion Status

        #region Ativo

        public bool Ativo { get; set; }

        #endregion Ativo

        #region IDTemplateWhatsapp

        public string IDTemplateWhatsapp { get; set; }

        #endregion IDTemplateWhatsapp

        #region CodConfiguradorProvedores

        /// <summary>
        /// ValidarCampos requires a value above zero, so the default 0 is reported as provider not
        /// informed.
        /// </summary>
        public int CodConfiguradorProvedores { get; set; }

        #endregion CodConfiguradorProvedores

        #region TAB_ConfiguradorProvedores

        public TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }

        #endregion TAB_ConfiguradorProvedores

        #region TAB_TemplatesMensagensComponentes

        public virtual ICollection<TAB_TemplatesMensagensComponentes> TAB_TemplateMensagensComponentes { get; set; }

        #endregion TAB_TemplatesMensagensComponentes

        #region TAB_RotinasAutomaticasAlertaFinanceiro

        public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiro> TAB_RotinasAutomaticasAlertaFinanceiro { get; set; }

        #endregion TAB_RotinasAutomaticasAlertaFinanceiro

        #region TAB_RotinasAutomaticasEnvioMensagens

        public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagens> TAB_RotinasAutomaticasEnvioMensagens { get; set; }

        #endregion TAB_RotinasAutomaticasEnvioMensagens

        #region TAB_TemplatesMensagensProvedores

        public virtual ICollection<TAB_TemplatesMensagensProvedores> TAB_TemplatesMensagensProvedores { get; set; }

        #endregion TAB_TemplatesMensagensProvedores

        #region TAB_ConfiguradorEnvioMensagem

        public virtual ICollection<TAB_ConfiguradorEnvioMensagem> TAB_ConfiguradorEnvioMensagem { get; set; }

        #endregion TAB_ConfiguradorEnvioMensagem

        #region TAB_MensagensProvedores

        public virtual ICollection<TAB_MensagensProvedores> TAB_MensagensProvedores { get; set; }

        #endregion TAB_MensagensProvedores

        #region TAB_AssinaturasEletronicasConfiguracoesMensagens

        public virtual ICollection<TAB_AssinaturasEletronicasConfiguracoesMensagens> TAB_AssinaturasEletronicasConfiguracoesMensagens { get; set; }

        #endregion TAB_AssinaturasEletronicasConfiguracoesMensagens

        #region Construtor

        /// <summary>
        /// Each navigation collection starts as an empty HashSet, so a template built in code has
        /// no null collections. ValidarCampos relies on this when it calls Any on the components
        /// set.
        /// </summary>
        public TAB_TemplatesMensagens()
        {
            TAB_TemplateMensagensComponentes = new HashSet<TAB_TemplatesMensagensComponentes>();
            TAB_RotinasAutomaticasAlertaFinanceiro = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiro>();
            TAB_RotinasAutomaticasEnvioMensagens = new HashSet<TAB_RotinasAutomaticasEnvioMensagens>();
            TAB_TemplatesMensagensProvedores = new HashSet<TAB_TemplatesMensagensProvedores>();
            TAB_ConfiguradorEnvioMensagem = new HashSet<TAB_ConfiguradorEnvioMensagem>();
            TAB_MensagensProvedores = new HashSet<TAB_MensagensProvedores>();
            TAB_AssinaturasEletronicasConfiguracoesMensagens = new HashSet<TAB_AssinaturasEletronicasConfiguracoesMensagens>();

        }

        #endregion Construtor

        #region Validações

        private void ValidarRegistroDuplicado()
        {
            // AsNoTracking reads rows without attaching them to the context. The record's own Cod
            // is excluded, so updating a template without renaming it passes, while a second
            // template named "boas_vindas" alongside an existing one is flagged.
            var queryTemplateDuplicado = _db.TAB_TemplatesMensagens.AsNoTracking().Where(c => c.Cod != Cod && c.Nome.Equals(Nome));
            if (queryTemplateDuplicado.Any())
            {
                _inconformidades.Add(new RegraInvalida($"Já existe um template cadastrado com o nome {Nome}.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Nome)));
            }

        }

        private void ValidarCampos()
        {
            // Zero and negative codes both count as no provider.
            if (CodConfiguradorProvedores <= 0) _inconformidades.Add(new RegraInvalida($"Provedor não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.CodConfiguradorProvedores)));
            if (string.IsNullOrWhiteSpace(Nome)) _inconformidades.Add(new RegraInvalida($"Nome não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Nome)));
            else
            {
                // Only the space character is tested: "boas vindas" is flagged while "boas_vindas"
                // passes. A name made of spaces alone already failed the whitespace test above and
                // never reaches this branch.
                if (Nome.Contains(" "))
                {
                    _inconformidades.Add(new RegraInvalida($"O nome não deve conter espaços.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Nome)));
                }
            }
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida($"Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Descricao)));
            if (string.IsNullOrWhiteSpace(Corpo)) _inconformidades.Add(new RegraInvalida($"Exemplo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Corpo)));
            else
            {
                // Runs only when an example body exists. Every component needs a non-blank Valor.
                // Any number of components with a Valor of "" or "  " raise a single error
                // attached to Corpo, and an empty component set passes.
                if (TAB_TemplateMensagensComponentes.Any(x => string.IsNullOrWhiteSpace(x.Valor)))
                {
                    _inconformidades.Add(new RegraInvalida($"Informe um conteúdo de exemplo para todas as variáveis.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TemplatesMensagens>(x => x.Corpo)));
                }
            }
        }

        private void AjustarCampos()
        {
        }

        #endregion Validações
    }
}
