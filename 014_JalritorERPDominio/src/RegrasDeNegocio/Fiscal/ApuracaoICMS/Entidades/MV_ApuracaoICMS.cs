namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    /// <summary>
    /// Same fields as ApuracaoICMS plus ValorDifalUsoconsumo and CodigoAjuste. These are plain
    /// properties, so nothing here recalculates the derived balances.
    /// </summary>
    public class MV_ApuracaoICMS
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int AnoMes { get; set; }

        public decimal ValorTotalDebitos { get; set; }  //Saida de mercadorias com ST
        public decimal ValorAjustesDebitos { get; set; }    //Ajustes estaduais do crédito - canceladas
        public decimal ValorTotalAjustesDebitos { get; set; }   //Incluir devoluções de venda
        public decimal ValorEstornosCreditos { get; set; }  //Devoluções de venda (gerar uma operação que serviria para o estorno de crédito)
        public decimal ValorTotalCreditos { get; set; } //Compras com crédito
        public decimal ValorAjustesCreditos { get; set; }   //Ajustes estaduais do débito 
        public decimal ValorTotalAjustesCreditos { get; set; }  //Incluir as devoluções de compras
        public decimal ValorEstornosDebitos { get; set; }       //Devoluções de compras (gerar uma operação que serviria para o estorno de crédito)
        public decimal ValorSaldoCredorAnterior { get; set; }   //Campo manual (Voltar do quando for preenchido campo Ajustes estaduais do débito)
        /// <summary>
        /// ApuracaoICMS.AjustaValores uses this formula but clamps a negative result to zero and
        /// moves it to ValorSaldoCredorTransportar.
        /// </summary>
        public decimal ValorSaldoDevedorApurado { get; set; }   //    Total Debitos + Ajustes de Debitos + Ajuste Total + Estornos de Creditos - (Total de Creditos + Ajustes de Creditos + Ajuste Total Creditos + Estornos de Debitos + Saldo Credor Ant)
        public decimal ValorTotalDeducoes { get; set; } //Maior que zero(ValorTotalAjustesDebitos = FALSE e ManualLancamento = TRUE)
        /// <summary>
        /// In AjustaValores this is ValorSaldoDevedorApurado minus ValorTotalDeducoes.
        /// </summary>
        public decimal ValorIcmsRecolher { get; set; }  //Total Debitos + Ajustes de Debitos + Ajuste Total + Estornos de Creditos - (Total de Creditos + Ajustes de Creditos + Ajuste Total Creditos + Estornos de Debitos + Saldo Credor Ant) - Ajuste de débitos(ValorTotalAjustesDebitos = FALSE e ManualLancamento = TRUE)
        public decimal ValorDebitoExtraApuracao { get; set; }
        public decimal ValorSaldoCredorTransportar { get; set; }    //Saldo positivo na conta
        public decimal ValorSaldoDevedorTransportar { get; set; }
        public decimal ValorDifalUsoconsumo { get; set; }
        public string CodigoAjuste { get; set; }
    }
}
