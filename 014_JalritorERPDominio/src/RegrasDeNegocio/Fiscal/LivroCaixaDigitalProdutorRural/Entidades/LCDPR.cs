using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades
{
    /// <summary>
    /// The rural producer's digital cash book of a period: the rural properties with their third
    /// parties (records 0040/0045), the movements (Q100) and their monthly summary (Q200).
    /// </summary>
    public class LCDPR
    {
        public LCDPR()
        {
            listaCadastroImoveisRurais = new List<CadastroImoveisRurais>();
            listaDemonstrativoResultadoAtividadeRural = new List<DemonstrativoResultadoAtividadeRural>();
            listaResumoMensalDemonstrativoResultadoAtividadeRural = new List<ResumoMensalDemonstrativoResultadoAtividadeRural>();
        }

        public List<CadastroImoveisRurais> listaCadastroImoveisRurais { get; set; }
        public List<DemonstrativoResultadoAtividadeRural> listaDemonstrativoResultadoAtividadeRural { get; set; }
        public List<ResumoMensalDemonstrativoResultadoAtividadeRural> listaResumoMensalDemonstrativoResultadoAtividadeRural { get; set; }
    }
}
