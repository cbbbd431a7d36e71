/*
 * Holds the view models of the message-template screens: combo items, the sending configuration
 * with its components, search filters, a search-result row and the full template editor model. The
 * search-result row renders its status as a Bootstrap badge with a hover popover. The editor model
 * maps itself and its components into a TAB_TemplatesMensagens entity. Only MV_ConsultaTemplate
 * and MV_TemplatesMensagens contain logic; the other classes are plain property bags.
 */
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades
{
    using TipoProvedor = Jalritor.Util.TipoProvedor;
    public class MV_TemplateCombo
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
    public class MV_TemplateConfigEnvioMensagem
    {
        public int CodTemplatesMensagens { get; set; }
        public int CodConfiguradorProvedores { get; set; }
        public string Exemplo { get; set; }
        public string Nome { get; set; }
        public string MediaType { get; set; }
        public CabecalhoTemplate Cabecalho { get; set; }
        public MidiaTemplate Midia { get; set; }
        public List<MV_ComponenteConfigEnvioMensagem> Componentes { get; set; }
    }
    public class MV_ComponenteConfigEnvioMensagem
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
    public class MV_FiltrosConsulta
    {
        public bool SomenteAtivos  { get; set; }
        public int CodConfiguradorProvedores { get; set; }
        public CategoriaTemplate Categoria { get; set; }
        public string Nome { get; set; }
    }
    /// <summary>
    /// One row of the template search grid. Status drives both the edit flag and the badge markup,
    /// while CategoriaEnum drives the category text.
    /// </summary>
    public class MV_ConsultaTemplate
    {
        public int Cod { get; set; }
        public string Nome { get; set; }
        /// <summary>
        /// Computed on every read from CategoriaEnum, so it cannot be set directly.
        /// </summary>
        public string Categoria => EnumHelper.RetornaDescricaoDoEnumerado(CategoriaEnum, true);
        public string Descricao { get; set; }
        public string Provedor { get; set; }
        public string Motivo { get; set; }
        public StatusTemplate Status { get; set; }
        public CategoriaTemplate CategoriaEnum { get; set; }
        /// <summary>
        /// Editing is hidden only while the template is EmAnalise; every other status, including
        /// Rejeitado, allows it.
        /// </summary>
        public bool MostrarEdicao { get => Status != StatusTemplate.EmAnalise; }

        /// <summary>
        /// Builds a span badge whose data-content attribute carries a small HTML block for the
        /// popover. The status description is the bold line and a fixed explanation follows it. The
        /// color and label depend on the status, and the four Ativo statuses share the green
        /// "Ativo" badge.
        /// </summary>
        public string StatusHTML {
            get {
                string status = string.Empty;
                string hover = string.Empty;
                switch (Status) {
                    case StatusTemplate.EmAnalise:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.EmAnalise, true);
                        // The hover HTML is placed between the single quotes of data-content, so
                        // its own text must not contain an apostrophe.
                        hover = $"<div><strong>{status}</strong> <br /> A análise pode levar até 24 horas.</div>";
                        return "<span class='badge bg-warning text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Em Análise</span>";
                    case StatusTemplate.Rejeitado:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.Rejeitado, true);
                        // Motivo is HTML-encoded inside the div, and then the whole div is encoded
                        // again before it goes into data-content. An apostrophe in Motivo
                        // therefore ends up as an entity in the attribute.
                        hover = $"<div><strong>{status}</strong> <br /> {HttpUtility.HtmlEncode(Motivo)}</div>";
                        return "<span class='badge bg-danger text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + HttpUtility.HtmlEncode(hover) + "'>Rejeitado</span>";
                    // AtivoQualidadePendente, AtivoAltaQualidade, AtivoQualidadeMedia and
                    // AtivoQualidadeBaixa differ only in the popover text. All four render the
                    // same bg-success "Ativo" badge.
                    case StatusTemplate.AtivoQualidadePendente:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.AtivoQualidadePendente, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo de mensagem ainda precisa receber feedback dos clientes em relação à qualidade.</div>";
                        return "<span class='badge bg-success text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Ativo</span>";
                    case StatusTemplate.AtivoAltaQualidade:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.AtivoAltaQualidade, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo recebeu pouco ou nenhum feedback negativo dos clientes.</div>";
                        return "<span class='badge bg-success text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Ativo</span>";
                    case StatusTemplate.AtivoQualidadeMedia:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.AtivoQualidadeMedia, true);
                        hover = $"<div><strong>{status}</strong> <br /> o modelo recebeu feedback negativo de diversos clientes e pode ser pausado ou desabilitado em breve.";
                        return "<span class='badge bg-success text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Ativo</span>";
                    case StatusTemplate.AtivoQualidadeBaixa:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.AtivoQualidadeBaixa, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo recebeu feedback negativo de diversos clientes e poderá ser pausado ou desabilitado em breve. ";
                        return "<span class='badge bg-success text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Ativo</span>";
                    case StatusTemplate.Pausado:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.Pausado, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo foi pausado devido a feedback negativo recorrente dos clientes.  ";
                        return "<span class='badge bg-info text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Pausado</span>";
                    case StatusTemplate.Desabilitado:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.Desabilitado, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo foi desabilitado devido a feedback negativo recorrente dos clientes.";
                        return "<span class='badge bg-dark text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Desabilitado</span>";
                    // Excluido leaves the switch and falls through to the empty string, so it
                    // renders no badge.
                    case StatusTemplate.Excluido:
                        break;
                    case StatusTemplate.Inativo:
                        status = EnumHelper.RetornaDescricaoDoEnumerado(StatusTemplate.Inativo, true);
                        hover = $"<div><strong>{status}</strong> <br /> O modelo não tem vínculo com a meta, é necessário gravar novamente o modelo para fazer o envio.";
                        return "<span class='badge bg-dark text-white' data-toggle='popover' data-placement='left' data-trigger='hover' data-content='" + hover + "'>Inativo</span>";

                }
                // Reached for Excluido and for any status value that no case lists.
                return "";

            }
        }

        public bool Ativo { get; set; }
    }
    public class MV_TemplatesMensagens
    {
        /// <summary>
        /// IdUploadArquivo starts as an empty string, so a new instance never holds null there.
        /// </summary>
        public MV_TemplatesMensagens()
        {
            IdUploadArquivo = "";
        }
        public int Cod { get; set; }
        public int CodConfiguradorProvedores { get; set; }
        public string IDTemplateWhatsapp { get; set; }
        public string Descricao { get; set; }
        public string Nome { get; set; }
        public string IdUploadArquivo { get; set; }
        public bool ArquivoCarregado { get; set; }
        public string Corpo { get; set; }
        public byte[] Arquivo { get; set; }
        public string MediaType { get; set; }
        public string Motivo { get; set; }
        public CategoriaTemplate Categoria { get; set; }
        public CabecalhoTemplate Cabecalho { get; set; }
        public MidiaTemplate Midia { get; set; }
        public TipoProvedor TipoProvedor { get; set; }
        public StatusTemplate Status { get; set; }
        public bool Ativo { get; set; }
        public List<MV_ComponenteTemplate> Componentes { get; set; }

        /// <summary>
        /// Copies the editable fields into a new entity. Cod, IDTemplateWhatsapp, Status, Ativo,
        /// Motivo, Arquivo and TipoProvedor are not copied. Each component is mapped with this
        /// template's Cod as its CodTemplatesMensagens, so a template with Cod 12 gives every
        /// component row 12, and a new template with Cod 0 gives them 0. Componentes must not be
        /// null, because Select on a null list throws.
        /// </summary>
        public TAB_TemplatesMensagens MapearEntidade()
        {
            return new TAB_TemplatesMensagens()
            {
                Descricao = this.Descricao,
                CodConfiguradorProvedores = this.CodConfiguradorProvedores,
                Categoria = this.Categoria,
                Cabecalho = this.Cabecalho,
                Midia = this.Midia,
                Corpo = this.Corpo,
                Nome = this.Nome,
                MediaType = this.MediaType,
                TAB_TemplateMensagensComponentes = Componentes.Select(x => x.MapearEntidade(Cod)).ToList(),
            };
        }
    }
}
