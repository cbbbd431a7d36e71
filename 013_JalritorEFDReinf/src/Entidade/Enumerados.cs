using System.ComponentModel;

namespace Jalritor.EFDReinf.Entidade
{
    /// <summary>The events by their code; the receipt queries put the name in the API path.</summary>
    public enum CodigoEvento
    {
        R1000,
        R1070,
        R2010,
        R2020,
        R2030,
        R2040,
        R2050,
        R2055,
        R2060,
        R2098,
        R2099,
        R4010,
        R4020,
        R4040,
        R4080,
        R4099,
        R9000
    }

    /// <summary>tpInscProd of R-2055: 1 CNPJ, 2 CPF.</summary>
    public enum TipoInscricaoProdutor
    {
        CNPJ = 1,
        CPF = 2
    }

    /// <summary>tpInscAdq of R-2055: 1 CNPJ, 3 CAEPF.</summary>
    public enum TipoInscricaoAdquirente
    {
        CNPJ = 1,
        CAEPF = 3
    }

    /// <summary>fechRet of R-4099: 0 fechamento, 1 reabertura.</summary>
    public enum IndicativoAberturaFechamento
    {
        Fechamento = 0,
        Abertura = 1
    }

    /// <summary>tpInsc of the taxpayer: 1 CNPJ, 2 CPF.</summary>
    public enum TipoInscricao
    {
        CNPJ = 1,
        CPF = 2
    }
}
