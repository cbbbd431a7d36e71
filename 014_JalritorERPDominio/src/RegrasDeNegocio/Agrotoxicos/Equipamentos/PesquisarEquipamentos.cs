/*
 * Loads one equipment record by key and copies its code and description into a new
 * MV_Equipamentos. The caller gets a detached model rather than the tracked entity.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos
{
    public class PesquisarEquipamentos
    {
        private DataBaseEntities _db;

        public PesquisarEquipamentos(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        public MV_Equipamentos Pesquisar(int cod)
        {
            MV_Equipamentos _model = new MV_Equipamentos();
            Repositorio.ModelAgrotoxico.agrotoxico_TAB_Equipamentos equipamento = _db.agrotoxico_TAB_Equipamentos.Find(cod);
            // An unknown code raises a business-rule exception instead of returning null.
            if (equipamento == null)
                throw new RegraDeNegocioException("Equipamento não encontrado");
            _model.Cod = equipamento.Cod;
            _model.Descricao = equipamento.Descricao;
            return _model;
        }
    }
}
