/*
 * Creates a new link between an application type and an equipment from the model. The link is
 * validated in Gravar mode, then added to the context, and saving is optional. There is no update
 * path: the model's Cod is ignored.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos
{
    public class GravarTiposAplicacaoAgrotoxicosEquipamentos
    {
        private DataBaseEntities _db;

        public GravarTiposAplicacaoAgrotoxicosEquipamentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos Gravar(MV_TiposAplicacaoAgrotoxicosEquipamentos equipamento, bool PersisteEntidade)
        {
            try
            {
                // A fresh entity is created on every call, so calling twice with the same data
                // stages two inserts.
                agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos tipoAplicacao = new agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos();
                
                tipoAplicacao.CodEquipamentos = equipamento.CodEquipamentos;
                // Using the entity reference lets the link point to a type staged on the same
                // context, whose key may not be set yet. Otherwise the plain code is used.
                if (equipamento.TAB_TiposAplicacaoAgrotoxicos != null)
                    tipoAplicacao.agrotoxico_TAB_TiposAplicacaoAgrotoxicos = equipamento.TAB_TiposAplicacaoAgrotoxicos;
                else
                    tipoAplicacao.CodTiposAplicacaoAgrotoxicos = equipamento.CodTiposAplicacaoAgrotoxicos;

                // Validation runs before Add, so a rejected link is never staged.
                tipoAplicacao.Validar(TipoDeValidacao.Gravar, _db);

                _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.Add(tipoAplicacao);
                // The returned entity stays tracked by _db, so a caller passing false can save it
                // later.
                if (PersisteEntidade) _db.SaveChanges();
                return tipoAplicacao;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
