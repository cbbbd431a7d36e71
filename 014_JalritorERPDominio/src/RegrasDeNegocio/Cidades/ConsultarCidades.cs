/*
 * Lists the cities whose latitude or longitude is still missing. The filter and projection run as
 * one database query on the injected or newly created context, and ToList runs it at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using System.Collections.Generic;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cidades
{
    public class ConsultarCidades
    {
        private DataBaseEntities _db;

        public ConsultarCidades(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public List<MV_DadosCidadesIBGE> RetornaCidadesAtualizarLatLng()
        {
            // A city is picked when Lat or Lng is null or empty. Null IBGE codes become 0 in the
            // result, so a 0 means no code was stored.
            return _db.TAB_Cidades.AsQueryable()
                .Where(cid => string.IsNullOrEmpty(cid.Lat) || string.IsNullOrEmpty(cid.Lng))
                .Select(cid => new MV_DadosCidadesIBGE { 
                    CodCidadeIBGE = cid.CodCidadeIBGE ?? 0, 
                    CodCidades = cid.Cod, CodEstadoIBGE = cid.CodEstadoIBGE ?? 0,
                    CodPaisIBGE = cid.CodPaisIBGE ?? 0,
                    Lat = cid.Lat,
                    Lng = cid.Lng,
                    NomePaisIBGE = cid.NomePaisIBGE
                })
                .ToList();
        }
    }
}
