/*
 * Carries one Giver routine configuration together with its linked nature-of-operation rows. The
 * constructor starts NaturezasOperacoes as an empty list, so callers can add rows without checking
 * for null first.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.Entidades
{
    public class MV_RotinasAutomaticasGiver
    {
        public MV_RotinasAutomaticasGiver()
        {
            this.NaturezasOperacoes = new List<TAB_RotinasAutomaticasGiverNaturezasOperacoes>();
        }

        public int Cod { get; set; }
        public string AccessToken { get; set; }
        public string CPFToken { get; set; }
        public string OAuthToken { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresas { get; set; }
        public string HorarioEnvio { get; set; }

        public List<TAB_RotinasAutomaticasGiverNaturezasOperacoes> NaturezasOperacoes { get; set; }
    }
}
