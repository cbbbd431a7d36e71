/*
 * Inserts or updates an equipment record from an MV_Equipamentos. A positive code selects an
 * update of the existing row, and any other code creates a new row. The entity is validated in the
 * matching mode before it is attached to the context. Saving can be left to the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos
{
    public class GravarEquipamentos
    {
        private DataBaseEntities _db;

        public GravarEquipamentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public agrotoxico_TAB_Equipamentos Gravar(MV_Equipamentos equipamento, bool PersisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Gravar;
                agrotoxico_TAB_Equipamentos tipoEquipamento = new agrotoxico_TAB_Equipamentos();

                // A code of 0 or less means a new record. For example, Cod 5 loads row 5 and
                // switches validation to Editar.
                if (equipamento.Cod > 0)
                {
                    tipoEquipamento = _db.agrotoxico_TAB_Equipamentos.Find(equipamento.Cod);
                    if (tipoEquipamento == null)
                        throw new RegraDeNegocioException("Cadastro do Equipamento não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = TipoDeValidacao.Editar;
                }
                
                // Only the description is copied, and it is copied before Validar so validation
                // sees the new value.
                tipoEquipamento.Descricao = equipamento.Descricao;
               
                tipoEquipamento.Validar(tipoValidacao, _db);

                // Marking the entry Modified makes the save update all of its columns.
                if (tipoValidacao == TipoDeValidacao.Editar)
                    _db.Entry(tipoEquipamento).State = EntityState.Modified;
                else
                    _db.agrotoxico_TAB_Equipamentos.Add(tipoEquipamento);

                // The returned entity is tracked by _db, so the caller can save it later when
                // PersisteEntidade is false.
                if (PersisteEntidade) _db.SaveChanges();
                return tipoEquipamento;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
