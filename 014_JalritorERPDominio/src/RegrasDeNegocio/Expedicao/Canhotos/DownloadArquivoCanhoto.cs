/*
 * Sends a stored delivery-receipt file to the client. The record is found by code, and its bytes
 * and file name are passed to ArquivosHelper.AbreBaixaArquivo with the final flag true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Web;
using System.Web.UI;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos
{
    public class DownloadArquivoCanhoto
    {

        private readonly DataBaseEntities _db;
        private readonly UpdatePanel _upp;

        public DownloadArquivoCanhoto(UpdatePanel upp, DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _upp = upp;
        }


        public void Download(int codExpedicaoCanhoto)
        {
            // The record is only read; nothing is changed or saved.
            var expedicaoCanhoto = this._db.TAB_ExpedicaoCanhotos.Find(codExpedicaoCanhoto);
            ArquivosHelper.AbreBaixaArquivo(expedicaoCanhoto.ArquivoBytes, expedicaoCanhoto.NomeArquivo, true);
        }
    }
}
