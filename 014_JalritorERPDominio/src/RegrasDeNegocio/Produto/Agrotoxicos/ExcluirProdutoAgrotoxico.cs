/*
 * Removes a pesticide product's emergency sheet: it clears the sheet columns and stamps the parent
 * product's change date in one SaveChanges, then deletes the stored file from the client's folder.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos
{
    public class ExcluirProdutoAgrotoxico
    {
        private DataBaseEntities _db;

        public ExcluirProdutoAgrotoxico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void ExcluirFichaEmergencia(int cod)
        {
            var dadosProdutoAgrotoxicos = _db.TAB_ProdutosAgrotoxicos.Find(cod);

            if (dadosProdutoAgrotoxicos == null)
                throw new RegraDeNegocioException("Dados dos agrotóxicos não foram encontrados para realizar a exclusão.");

            // Kept before the column is nulled below, since the file name is needed to find the
            // file on disk.
            var arquivoFichaEmergencia = dadosProdutoAgrotoxicos.ArquivoFichaEmergencia;
           
            dadosProdutoAgrotoxicos.CodUsuarios = null;
            dadosProdutoAgrotoxicos.ArquivoFichaEmergencia = null;
            dadosProdutoAgrotoxicos.DataArquivoFichaEmergencia = null;            
            // Flagging each cleared property as modified makes sure the update writes these
            // columns.
            _db.Entry(dadosProdutoAgrotoxicos).Property(x => x.CodUsuarios).IsModified = true;
            _db.Entry(dadosProdutoAgrotoxicos).Property(x => x.ArquivoFichaEmergencia).IsModified = true;
            _db.Entry(dadosProdutoAgrotoxicos).Property(x => x.DataArquivoFichaEmergencia).IsModified = true;                

            // The product record's last change date moves with the sheet removal and is saved in
            // the same SaveChanges.
            dadosProdutoAgrotoxicos.TAB_Produtos.DataUltimaAlteracao = DateTime.Now;
            _db.Entry(dadosProdutoAgrotoxicos.TAB_Produtos).Property(x => x.DataUltimaAlteracao).IsModified = true;

            _db.SaveChanges();

            // The file is deleted only after SaveChanges succeeds; if saving throws, the file
            // stays on disk.
            this.ExcluirArquivoFichaEmergencia(cod, arquivoFichaEmergencia);
        }

        public void ExcluirArquivoFichaEmergencia(int cod, string arquivoFichaEmergencia)
        {
            var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            // The folder comes from the session user's client code plus the product code.
            var path = pathCliente.ProdutoAgrotoxicoFichaEmergenciaFolder(cod);            

            ArquivosHelper.DeletarArquivo(path, arquivoFichaEmergencia, null);
        }
    }
}
