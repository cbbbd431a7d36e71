using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601
{
    public class ConsultarRegistro1601
    {
        /// <summary>
        ///  Pesquisa ...
        ///  vendas e prestação de serviços de transporte por
        ///  intermediador de pagamento ou transações
        /// </summary>
        DataBaseEntities db;
        /// <summary>
        /// Uses the caller's context when one is given, otherwise creates its own.
        /// </summary>
        public ConsultarRegistro1601(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
