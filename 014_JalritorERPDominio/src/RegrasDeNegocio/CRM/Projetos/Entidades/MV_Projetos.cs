/*
 * Flat read model of a project for listings. It carries status, responsible user, dates, client
 * codes, the risk colour and description, and the finished and total activity counts from which
 * the progress text is built.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_Projetos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool Finalizado { get; set; }
        public int CodProjetosStatus { get; set; }
        public string Status { get; set; }
        public int CodProjetosTipos { get; set; }
        public int CodUsuariosResponsavel { get; set; }
        public string UsuarioResponsavel { get; set; }
        public DateTime DataCriacao { get; set; }
        public DateTime DataFinalizacao { get; set; }
        public DateTime DataPrevisao { get; set; }
        public int CodClientes { get; set; }
        public int CodClientesCanal { get; set; }
        public int AtividadesFinalizadas { get; set; }
        public int TotalAtividades { get; set; }
        /// <summary>
        /// Computed on every read and never stored. The two counters are substituted into the
        /// template, so 3 finished out of 5 activities yields "(3/5)", and 0 out of 0 yields
        /// "(0/0)".
        /// </summary>
        public string Andamento
        {
            get
            {
                const string str = "(#AtividadesFinalizadas/#TotalAtividades)";
                return str.Replace("#AtividadesFinalizadas", AtividadesFinalizadas.ToString())
                    .Replace("#TotalAtividades", TotalAtividades.ToString()); ;
            }
        }
        public string CorRisco { get; set; }
        public string DescricaoRisco { get; set; }
    }
}
