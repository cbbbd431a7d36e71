/*
 * Holds counts of open deposits of grain by kind, such as purchases to fix, storage, cleaning,
 * drying, shrinkage, freight and own production.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades
{
    public class MV_DepositosEmAberto
    {
        public int CompraFixar { get; set; }
        public int CompraFixarDevolucao { get; set; }
        public int PesoArmazenagem { get; set; }
        public int PesoArmazenagemDevolucao { get; set; }
        public int PesoArmazenagemDevolucaoVariavel { get; set; }
        public int PesoLimpeza { get; set; }
        public int PesoSecagem { get; set; }
        public int PesoQuebra { get; set; }
        public int PesoFrete { get; set; }
        public int DepositoProducaoPropria { get; set; }
    }
}
