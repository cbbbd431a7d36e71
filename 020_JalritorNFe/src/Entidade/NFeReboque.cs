/*
 * Holds Placa, UF and RNTC as strings, null until assigned.
 */
namespace Jalritor.NF_e.Entidade
{
    public class NFeReboque: IEntidade
    {
        public string Placa { get; set; }
        public string UF { get; set; }
        public string RNTC { get; set; }
    }
}
