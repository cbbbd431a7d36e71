/*
 * Plain data shapes for CRM activities, with no behavior beyond one default. They cover custom
 * field values and their list options, tags, bulk interactions, history records and the Kanban
 * board. Interagir carries one interaction over a list of activity codes,
 * AtividadesHistoricoPesquisa keeps each text field next to an ...Anterior field, and KanbanStatus
 * groups KanbanAtividades under one column.
 */
using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades
{
    /// <summary>
    /// One list option of a custom field, tied to an activity through CodAtividades.
    /// </summary>
    public class MV_CRMCampoEspecificoLista
    {
        public string DescricaoCampoEspecificoLista { get; set; }
        public string DescricaoCampoEspecifico { get; set; }
        public int CodAtividades { get; set; }
    }
    /// <summary>
    /// A tag with its color and a list of activity codes rather than a single code.
    /// </summary>
    public class MV_CRMTags
    {
        public List<int> CodAtividades { get; set; }
        public string Cor { get; set; }
        public string Descricao { get; set; }
    }
    /// <summary>
    /// Internal: a custom field with its type, code, label and the list option rows that belong to
    /// it.
    /// </summary>
    internal sealed class MV_CRMCampoEspecifico
    {
        public Repositorio.ModelERP.TipoCampoCamposEspecificos Tipo { get; set; }
        public int Cod { get; set; }
        public string DescricaoCampo { get; set; }
        public List<MV_CRMCampoEspecificoLista> CamposEspecificosCRM { get; set; }
    }
    
    /// <summary>
    /// Internal: a field name paired with the user's permission level on it, held as an int.
    /// </summary>
    internal sealed class MV_CRMPermissoesCamposOpcionais
    {
        public string NomeCampo { get; set; }
        public int TipoPermissaoUsuario { get; set; }
    }

    public class Interagir
    {
        /// <summary>
        /// EnviarEmail starts as true, so a caller that leaves it unset gets true; it must be set
        /// to false explicitly.
        /// </summary>
        public Interagir()
        {
            EnviarEmail = true;
        }

        /// <summary>
        /// Unlike most types here, this one holds several activity codes at once.
        /// </summary>
        public List<int> CodAtividades { get; set; }
        public int CodUsuarioResponsavel { get; set; }
        public int CodAtividadesStatus { get; set; }
        public int CodUsuarios { get; set; }
        public DateTime DataPrevisao { get; set; }
        public string TextoInteracao { get; set; }
        public bool EnviarEmail { get; set; }
    }

    public class AtividadesHistorico
    {
        public int CodAtividades { get; set; }
        public int CodUsuarios { get; set; }
        public string Titulo { get; set; }
        public string Descricao { get; set; }
        public string DescricaoInterna { get; set; }
        public string Analise { get; set; }
        public string Solucao { get; set; }
    }

    /// <summary>
    /// Title, Descricao, DescricaoInterna, Analise and Solucao each have an ...Anterior partner
    /// alongside the current value.
    /// </summary>
    public class AtividadesHistoricoPesquisa
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string DescricaoInterna { get; set; }
        public string Analise { get; set; }
        public string Solucao { get; set; }
        public DateTime Data { get; set; }
        public string Titulo { get; set; }
        public string DescricaoAnterior { get; set; }
        public string DescricaoInternaAnterior { get; set; }
        public string AnaliseAnterior { get; set; }
        public string SolucaoAnterior { get; set; }
        public string TituloAnterior { get; set; }
        public int CodUsuario { get; set; }
        public string Usuario { get; set; }
        public string ImagemPerfilUsuario { get; set; }
    }

    /// <summary>
    /// One card on the Kanban board. The four Possui flags describe its tasks, and the nullable
    /// dates may be empty.
    /// </summary>
    public class KanbanAtividades
    {
        public int Id { get; set; }
        public string Colortag { get; set; }
        public string Cliente { get; set; }
        public DateTime? DataAbertura { get; set; }
        public DateTime? Dataprev { get; set; }
        public string Titulo { get; set; }
        public string Tipo { get; set; }
        public string Responsavel { get; set; }
        public bool PossuiTarefasAbertas { get; set; }
        public bool PossuiTarefasFuturas { get; set; }
        public bool PossuiTarefasVenceHoje { get; set; }
        public bool PossuiTarefasVencidas { get; set; }
        public string Solicitante { get; set; }
        public string Atividade { get; set; }
        public string Sprint { get; set; }
        public DateTime? DataFechamento { get; set; }
        public string Nota { get; set; }
        public string Prioridade { get; set; }
        public DateTime? DataUltimaInteracao { get; set; }
    }

    /// <summary>
    /// One Kanban column with its id, titulo, a decimal valor and the cards under it. Its property
    /// names are lower case, unlike the other types here.
    /// </summary>
    public class KanbanStatus
    {
        public int id { get; set; }
        public string titulo { get; set; }
        public decimal valor { get; set; }
        public List<KanbanAtividades> atividades { get; set; }
    }

    /// <summary>
    /// A shorter history record with a single Descricao and no earlier values.
    /// </summary>
    public class MV_AtividadesHistorico
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public DateTime Data { get; set; }
        public string Titulo { get; set; }
        public int CodUsuario { get; set; }
        public string Usuario { get; set; }
        public string ImagemPerfilUsuario { get; set; }
    }
}
