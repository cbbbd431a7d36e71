/*
 * Lists which statuses a report generator's versions currently hold, excluding inactive and
 * editing, as value–label pairs.
 */
using System.Linq;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{
    public class StatusVersao
    {
        private readonly DataBaseEntities _db;
        public StatusVersao(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public Dictionary<int, string> RetornaStatusVersoesGeradorRelatorios(int codGeradorRelatorios)
        {
            // Statuses are read as int values so that they match the keys of the enum list.
            var statusVersoesGeradorRelatorios = _db.TAB_GeradorRelatoriosVersoes
                .Where(grv => grv.CodGeradorRelatorios == codGeradorRelatorios &&
                              grv.Status != StatusVersaoGeradorRelatorios.Inativo &&
                              grv.Status != StatusVersaoGeradorRelatorios.Edicao).Select(grv => (int)grv.Status).ToArray();

            // Filtering the enum's own value list, rather than the query result, yields each
            // status once even when several versions share it.
            return Evvavex.Util.EnumHelper.RetornaListaDoEnumeradoValores<StatusVersaoGeradorRelatorios>(true)
                .Where(x => statusVersoesGeradorRelatorios.Contains(x.Key))
                .ToDictionary(x => x.Key, x => x.Value);
        }
    }
}
