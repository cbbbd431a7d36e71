/*
 * Stores a new delivery-receipt file and saves it immediately. A fresh TAB_ExpedicaoCanhotos gets
 * the expedition code, file name and bytes from the view model, is validated as an insert, then
 * added. Every call inserts a new row, and the model's Cod is not read.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos
{
    public class GravarExpedicaoCanhoto
    {

        private readonly DataBaseEntities _db;

        public GravarExpedicaoCanhoto(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(Entidades.MV_ExpedicaoCanhoto mvExpedicaoCanhoto)
        {

            var tabExpedicao = new TAB_ExpedicaoCanhotos();
            tabExpedicao.CodExpedicao = mvExpedicaoCanhoto.CodExpedicao;
            tabExpedicao.NomeArquivo = mvExpedicaoCanhoto.NomeArquivo;
            tabExpedicao.ArquivoBytes = mvExpedicaoCanhoto.Arquivo;

            // Validation runs before Add, so a rejected record never enters the context or reaches
            // SaveChanges.
            tabExpedicao.Validar(TipoDeValidacao.Insert, _db);
            _db.TAB_ExpedicaoCanhotos.Add(tabExpedicao);
            _db.SaveChanges();
        }
    }
}
