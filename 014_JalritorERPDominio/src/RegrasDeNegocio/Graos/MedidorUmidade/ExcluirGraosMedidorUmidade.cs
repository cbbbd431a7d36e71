/*
 * Deletes one grain moisture meter by code and commits at once. It throws a business exception
 * when the code is not found, and runs the entity's delete validation first.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.MedidorUmidade
{
    public class ExcluirGraosMedidorUmidade
    {
        DataBaseEntities _db;

        public ExcluirGraosMedidorUmidade(DataBaseEntities db = null)
        {
            //Caso o PDV envie o database preenchido utiliza o parametro
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codGraosMedidorUmidade)
        {
            TAB_GraosMedidorUmidade _graosMedidorUmidade = _db.TAB_GraosMedidorUmidade.Find(codGraosMedidorUmidade);

            if (_graosMedidorUmidade == null)
                throw new RegraDeNegocioException("Medidor de umidade de grãos não encontrado.");

            // Delete validation runs before Remove, so an exception here leaves the context
            // unchanged.
            _graosMedidorUmidade.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_GraosMedidorUmidade.Remove(_graosMedidorUmidade);
            _db.SaveChanges();
        }
    }
}
