/*
 * Editable project record. It holds an Edit flag, creation, completion and delivery forecast
 * dates, and codes for activity group, client, status, type and responsible user. It also holds a
 * description, forecast hours, text, and optional sponsor and technical contact codes.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class Projetos
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public DateTime DataCriacao { get; set; }
        /// <summary>
        /// Nullable, unlike DataCriacao, so the completion and delivery forecast dates may be
        /// absent.
        /// </summary>
        public DateTime? DataFinalizacao { get; set; }
        public DateTime? DataPrevisaoEntrega { get; set; }
        public int CodAtividadesGrupos { get; set; }
        public int CodClientes { get; set; }
        public int CodProjetosStatus { get; set; }
        public int CodProjetosTipos { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public string Descricao { get; set; }
        public int? HorasPrevista { get; set; }
        public string Texto { get; set; }

        public int? CodContatosPatrocinador { get; set; }
        public int? CodContatosResponsavelTecnico { get; set; }
    }
}
