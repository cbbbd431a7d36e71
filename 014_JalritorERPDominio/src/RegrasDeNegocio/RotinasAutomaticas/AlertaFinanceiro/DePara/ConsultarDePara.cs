/*
 * Reads the de-para rows linked to one financial alert routine and projects each into
 * MV_RotinasAutomaticasAlertaFinanceiroDePara. The result is returned as an unexecuted IQueryable,
 * so a caller can still filter, sort or page it before it reaches the database.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using Jalritor.Util.Conn;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara
{
    public class ConsultarDePara
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// Without an injected context a new one is created, while passing one lets the query share
        /// the caller's unit of work.
        /// </summary>
        public ConsultarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_RotinasAutomaticasAlertaFinanceiroDePara> Consultar(int codRotinasAutomaticasAlertaFinanceiro)
        {
            var consulta = _db.TAB_RotinasAutomaticasAlertaFinanceiroDePara.AsQueryable();

            consulta = consulta.Where(x => x.CodRotinasAutomaticasAlertaFinanceiro == codRotinasAutomaticasAlertaFinanceiro);

            return consulta.Select(d => new MV_RotinasAutomaticasAlertaFinanceiroDePara
            {
                Cod = d.Cod, CodTemplatesComponentes = d.CodTemplatesMensagensComponentes, NomeComponenteTemplate = d.NomeComponente, 
                ValorTag = d.ValorTag
            });
        }
    }
}
