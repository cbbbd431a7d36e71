/*
 * Reads every row of TAB_RotinasAutomaticasEnvioRelatorios and returns it as a list of
 * MV_EnvioRelatorios that carry only Cod and Descricao. The context comes from the constructor or
 * is created there.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.Entidades;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios
{
    public class ConsultaRotinasAutomaticasEnvioRelatorios
    {
        // PROPRIEDADES
        public DataBaseEntities _db { get; set; }

        // CONSTRUTOR
        public ConsultaRotinasAutomaticasEnvioRelatorios(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        // METODOS
        public List<MV_EnvioRelatorios> CarregaDados()
        {
            // The projection runs in the database, so only these two columns are read; no filter
            // or ordering is applied, so row order is not defined.
            var query = _db.TAB_RotinasAutomaticasEnvioRelatorios.Select(raer => new MV_EnvioRelatorios() { 
                Cod = raer.Cod,
                Descricao = raer.Descricao
            });

            return query.ToList();
        }
    }
}
