/*
 * Reads one note's signature rows and folds them into a single summary. Consultar builds a
 * deferred query that joins each signature to its user. DadosAssinaturaNota runs that query and
 * copies each Canhoto, Duplicata or Receituario row's signed flag and user/date text into one
 * MV_Assinaturas.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas
{
    public class ConsultarNotasAssinaturas
    {
        /// <summary>
        /// Context shared by both methods, fixed in the constructor.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// With a null argument or none, the object creates and keeps its own DataBaseEntities.
        /// </summary>
        public ConsultarNotasAssinaturas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaNotasAssinaturas> Consultar(int codNotas)
        {
            DbSet<TAB_NotasAssinaturas> notasAssinaturas = _db.TAB_NotasAssinaturas;
            // Where plus DefaultIfEmpty makes a left join, so a signature whose user row is absent
            // still appears, with usu null. Nothing runs until the result is enumerated.
            IQueryable<MV_ConsultaNotasAssinaturas> result = (from ntAss in notasAssinaturas from usu in _db.TAB_Usuarios.Where(x => x.Cod == ntAss.CodUsuarios).DefaultIfEmpty() where ntAss.CodNotas == codNotas select new MV_ConsultaNotasAssinaturas
            {
                Cod = ntAss.Cod,
                Assinado = ntAss.Assinado,
                CodNotas = ntAss.CodNotas,
                DataAssinatura = ntAss.DataAssinatura,
                Documento = ntAss.Documento,
                CodUsuarios = ntAss.CodUsuarios ?? 0,
                Usuario = usu != null ? usu.Descricao : ""
            });

            return result;
        }

        public MV_Assinaturas DadosAssinaturaNota(int codNotas)
        {
            MV_Assinaturas result = new MV_Assinaturas();
            var assinaturas = Consultar(codNotas).ToList();

            foreach (var assinatura in assinaturas)
            {
                // No ordering is applied, so when two rows share a document the last one read
                // wins. Other documents are skipped, and with no rows the fields keep their
                // defaults.
                switch (assinatura.Documento)
                {
                    case NotasAssinaturasDocumento.Canhoto:
                        {
                            result.CanhotoAssinado = assinatura.Assinado;
                            result.UsuarioDataCanhotoAssinado = assinatura.UsuarioDataAssinado;
                            break;
                        }
                    case NotasAssinaturasDocumento.Duplicata:
                        {
                            result.DuplicataAssinada = assinatura.Assinado;
                            result.UsuarioDataDuplicataAssinada = assinatura.UsuarioDataAssinado;
                            break;
                        }
                    case NotasAssinaturasDocumento.Receituario:
                        {
                            result.ReceituarioAssinado = assinatura.Assinado;
                            result.UsuarioDataReceituarioAssinado = assinatura.UsuarioDataAssinado;
                            break;
                        }
                }

            }

            return result;
        }
    }
}
