/*
 * Risk type model with Edit flag, code, description, numeric level and colour.
 * GravarProjetosRiscosTipos reads Edit to choose between update and insert.
 */
using System;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos.Entidades
{
    public class ProjetosRiscosTipos
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int Nivel { get; set; }
        public string Cor { get; set; }
    }
}
