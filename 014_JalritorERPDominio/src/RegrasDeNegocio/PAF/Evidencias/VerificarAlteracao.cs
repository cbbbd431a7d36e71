// The check side of the PAF-ECF change control whose signing side is Repositorio.IndicarAlteracao.
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PAF.Evidencias
{
    public class VerificarAlteracao
    {
        private readonly DataBaseEntities _db;

        public VerificarAlteracao(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// 1 when the record chave of tabela has evidence attributes for tipoRegistro and its
        /// values no longer match its evidence (changed outside the program, or never signed),
        /// otherwise 0. A table the change control does not cover, or a key that is no number,
        /// counts 0.
        /// </summary>
        public int VerificarAlteracaoDeDados(string tipoRegistro, string tabela, string chave)
        {
            if (!int.TryParse(chave, out int codChave))
                return 0;

            string hashAtual = new IndicarAlteracao(_db).RetornaHashAtual(codChave, tabela, tipoRegistro);
            if (hashAtual == null)
                return 0;

            string hashGravado = _db.paf_TAB_Evidencia
                .Where(x => x.Tabela == tabela && x.CodChave == chave && x.TipoRegistro == tipoRegistro)
                .Select(x => x.Hash)
                .FirstOrDefault();

            return hashAtual == hashGravado ? 0 : 1;
        }
    }
}
