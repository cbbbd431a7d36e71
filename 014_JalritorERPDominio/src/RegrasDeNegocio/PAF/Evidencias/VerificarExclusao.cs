// Finds records removed outside the program, the deletion side of the PAF-ECF change control.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PAF.Evidencias
{
    public class VerificarExclusao
    {
        private readonly DataBaseEntities _db;

        public VerificarExclusao(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// True when some signed record (an evidence row of a table the change control covers) no
        /// longer exists: a record is only deleted through the program together with its evidence.
        /// </summary>
        public bool VerificarExclusaoDeDados()
        {
            var indicar = new IndicarAlteracao(_db);
            List<string> tipos = _db.paf_TAB_EvidenciaAtributos.Select(x => x.Tabela + "|" + x.TipoRegistro).Distinct().ToList();

            foreach (var evidencia in _db.paf_TAB_Evidencia.Select(x => new { x.Tabela, x.CodChave, x.TipoRegistro }).ToList())
            {
                if (!tipos.Contains(evidencia.Tabela + "|" + evidencia.TipoRegistro) || !int.TryParse(evidencia.CodChave, out int codChave))
                    continue;

                if (indicar.RetornaHashAtual(codChave, evidencia.Tabela, evidencia.TipoRegistro) == null)
                    return true;
            }

            return false;
        }
    }
}
