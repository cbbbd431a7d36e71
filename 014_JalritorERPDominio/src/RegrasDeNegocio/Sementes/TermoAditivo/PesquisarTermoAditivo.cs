/*
 * Looks up stored additive-term data. It finds a term by code, a lot-detail row by lot code, and
 * the conformity term linked to a lot description. A missing term raises a business-rule error,
 * while the lot and conformity lookups return null when nothing matches.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo
{
    public class PesquisarTermoAditivo
    {
        private readonly DataBaseEntities _db;
        public PesquisarTermoAditivo(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_SementesTermoAditivo Pesquisar(int cod)
        {
            cod = ConversorHelper.Int(cod);
            var termoAditivo = _db.TAB_SementesTermoAditivo.FirstOrDefault(t => t.Cod == cod);
            if (termoAditivo == null)
            {
                throw new RegraDeNegocioException(string.Format("Termo Aditivo {0} não encontrado!", cod));
            }
            return termoAditivo;

        }

        public TAB_ProdutosLotesDetalhes PesquisarCerticado(int codLote)
        {
            codLote = ConversorHelper.Int(codLote);
            // Unlike Pesquisar, this returns null when no lot has the code.
            return _db.TAB_ProdutosLotesDetalhes.Where(x => x.Cod == codLote).FirstOrDefault();   
        }

        public TAB_SementesTermosConformidade PesquisarTermoConformidade(string descricaoLote = "")
        {
            // FirstOrDefault yields 0 when no conformity lot row has this exact description, and
            // the next line turns 0 into null. With the default empty description, only rows whose
            // Lote is empty can match.
            int codTermoConformidade = ConversorHelper.Int(_db.TAB_SementesTermosConformidadeLotes.Where(x => x.Lote == descricaoLote).Select(x => x.CodSementesTermosConformidade).FirstOrDefault());
            if(codTermoConformidade == 0) return null;
            return _db.TAB_SementesTermosConformidade.Where(x => x.Cod == codTermoConformidade).FirstOrDefault();
        }
    }
}
