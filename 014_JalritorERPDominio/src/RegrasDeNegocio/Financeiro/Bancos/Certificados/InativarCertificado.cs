/*
 * Deactivates one certificate by setting Ativo false and Status "Inativo", refusing when it is
 * already inactive, and saves unless the caller defers it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Certificados
{
    using Repositorio;
    using System.Data.Entity;
    using Util.UI.Mensagens.Exception;

    public class InativarCertificado
    {
        private DataBaseEntities _db;

        public InativarCertificado(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Inativar(int codCertificado, bool persisteEntidade = true)
        {
            var certificado = _db.TAB_BancosCertificados.Find(codCertificado);
            if (certificado == null)
                throw new RegraDeNegocioException("Não foi possível inativar, certificado não foi encontrado");

            // Both conditions must hold to refuse: a row with Ativo false but Status "Ativo"
            // passes and is rewritten as inactive.
            if (!certificado.Ativo && certificado.Status.Contains("Inativo"))
                throw new RegraDeNegocioException("Certificado já está Inativo.");

            // Validation runs with the old values, before Ativo and Status are changed.
            certificado.Validar(Util.TipoDeValidacao.Update, _db);
            certificado.Ativo = false;
            certificado.Status = "Inativo";
            // Only these two columns are flagged as modified; with persisteEntidade false they
            // wait in the context for the caller's SaveChanges.
            _db.Entry(certificado).Property(x => x.Status).IsModified = true;
            _db.Entry(certificado).Property(x => x.Ativo).IsModified = true;
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
