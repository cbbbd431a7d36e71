/*
 * Reads the related-content list of one library entry, joining each relation row to its related
 * entry's title and returning untracked view models sorted by Ordem.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Relacionadas {

    public class ConsultarRelacionadas {

        private DataBaseEntities _db;

        public ConsultarRelacionadas(DataBaseEntities db = null) {
            _db = db ?? new DataBaseEntities();
        }

        public List<MV_Relacionadas> CarregarDados(int codBibliotecaConteudo) {
            // The join matches the relation's CodBibliotecaConteudo, the related item, to content
            // Cod, so Titulo is the related item's title, while the filter on Cod keeps only
            // relations owned by the given entry.
            return _db.crm_TAB_BibliotecaConteudoRelacionadas.AsNoTracking().Join(_db.crm_TAB_BibliotecaConteudo, b => b.CodBibliotecaConteudo, r => r.Cod, (b, r) =>
                new MV_Relacionadas {
                    Cod = b.Cod,
                    CodBibliotecaConteudoRelacionadas = b.CodBibliotecaConteudo,
                    Titulo = r.Titulo,
                    Ordem = b.Ordem,
                }
                ).Where(h => h.Cod == codBibliotecaConteudo).OrderBy(h => h.Ordem).ToList();
        }
    }
}
