/*
 * Deletes one certificate row by key: it is looked up, must pass delete validation, and is then
 * removed and saved at once.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados
{
    using Repositorio;
    using Util.UI.Mensagens.Exception;

    public class ExcluirCertificado
    {
        private DataBaseEntities _db;

        public ExcluirCertificado(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codCertificado)
        {
            var certificado = _db.TAB_BancosCertificados.Find(codCertificado);
            if (certificado == null)
                throw new RegraDeNegocioException("Não foi possível remover, certificado não foi encontrado");

            // Validation runs before Remove, so a rule failure throws with nothing removed;
            // SaveChanges also commits any other pending changes on a shared context.
            certificado.Validar(Util.TipoDeValidacao.Delete, _db);
            _db.TAB_BancosCertificados.Remove(certificado);
            _db.SaveChanges();
        }
    }
}
