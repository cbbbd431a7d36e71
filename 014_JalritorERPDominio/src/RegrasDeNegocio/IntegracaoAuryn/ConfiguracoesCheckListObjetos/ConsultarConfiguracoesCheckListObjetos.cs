/*
 * Reads the checklist items that are mapped to JSON fields and picks one object to open the order
 * for. The mapping rows are joined to their JSON field and checklist item and loaded once. That
 * list gives both the set of configurations to search for an active object and the items returned
 * with it. It uses the context passed in, or creates its own when none is given.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.ConfiguracoesCheckListObjetos
{
    public class ConsultarConfiguracoesCheckListObjetos
    {
        /// <summary>
        /// Context for both queries. The constructor creates one when the caller passes null.
        /// </summary>
        private DataBaseEntities _db;

        public ConsultarConfiguracoesCheckListObjetos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The checklist items linked to the platform's JSON fields and the active object whose
        /// configuration holds them; null when no item is linked.
        /// </summary>
        public MV_AurynConfiguracoesCheckListObjetos RetornaConfiguracoesCheckListObjetos()
        {
            // These are inner joins, so a mapping row whose JSON field or checklist item no longer
            // exists is dropped. ToList loads the rows once so they can be reused below.
            var campos = (from conf in _db.TAB_AurynConfiguracoesCheckListObjetos
                          join json in _db.TAB_AurynCamposJSON on conf.CodAurynCamposJSON equals json.Cod
                          join check in _db.TAB_ObjetosConfiguracaoCheckList on conf.CodObjetosConfiguracaoCheckList equals check.Cod
                          select new
                          {
                              conf.CodObjetosConfiguracaoCheckList,
                              check.CodObjetosConfiguracao,
                              json.DescricaoGrupo,
                              json.DescricaoCampo,
                              json.DescricaoCampoFilho
                          }).ToList();

            // With no mapped item the caller gets null, never a result with an empty Campos.
            if (!campos.Any())
                return null;

            // The distinct configurations own the mapped items. Contains becomes an IN list over
            // them.
            var configuracoes = campos.Select(x => x.CodObjetosConfiguracao).Distinct().ToList();
            // Takes the lowest object code among objects of those configurations whose Ativo is
            // not false. Example: config 7 has object 12, and config 4 has object 9 with Ativo
            // false, so the result is 12. With no match, FirstOrDefault gives 0 while Campos is
            // still filled.
            int codObjeto = _db.TAB_Objetos.Where(obj => configuracoes.Contains(obj.CodObjetosConfiguracao) && obj.Ativo != false)
                                           .OrderBy(obj => obj.Cod).Select(obj => obj.Cod).FirstOrDefault();

            // Campos keeps every joined row, including rows from configurations other than the
            // chosen object's.
            return new MV_AurynConfiguracoesCheckListObjetos
            {
                CodObjeto = codObjeto,
                Campos = campos.Select(x => new MV_AurynCampoCheckListObjeto
                {
                    CodObjetosConfiguracaoCheckList = x.CodObjetosConfiguracaoCheckList,
                    DescricaoGrupo = x.DescricaoGrupo,
                    DescricaoCampo = x.DescricaoCampo,
                    DescricaoCampoFilho = x.DescricaoCampoFilho
                }).ToList()
            };
        }
    }
}
