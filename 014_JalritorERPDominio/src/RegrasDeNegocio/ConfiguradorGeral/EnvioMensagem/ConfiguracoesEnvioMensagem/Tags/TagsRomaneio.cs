/*
 * Lists the placeholders for romaneio messages, pairing a Description label with a TagMensagem
 * token. Most tokens start with rom_, while company, client and product use emp_, cli_ and prod_
 * tokens. Every value is implicit, from 0 for the default member to 20 for PesoLiquido.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags
{
    public enum TagsRomaneio
    {
        /// <summary>
        /// Since no value is written out, each tag's integer is its position: Placa is 7, NFP is 11
        /// and PesoBruto is 19.
        /// </summary>
        [Description("Tags Romaneio")]
        [TagMensagem("")]
        TagsRomaneio = default,

        [Description("Tipo Romaneio")]
        [TagMensagem("[rom_Tipo]")]
        TipoRomaneio,

        /// <summary>
        /// Empresa and NomeCliente use [emp_Descricao] and [cli_Descricao], the same tokens
        /// TagsNota uses, rather than rom_-prefixed ones.
        /// </summary>
        [Description("Empresa")]
        [TagMensagem("[emp_Descricao]")]
        Empresa,

        [Description("Número Romaneio")]
        [TagMensagem("[rom_Numero]")]
        NumeroRomaneio,

        [Description("Safra")]
        [TagMensagem("[rom_Safra]")]
        Safra,

        [Description("Data/Hora Entrada")]
        [TagMensagem("[rom_DataHoraEntrada]")]
        DataHoraEntrada,

        [Description("Data/Hora Saída")]
        [TagMensagem("[rom_DataHoraSaida]")]
        DataHoraSaida,

        [Description("Placa")]
        [TagMensagem("[rom_Placa]")]
        Placa,

        [Description("Placa Adicional 1")]
        [TagMensagem("[rom_PlacaAdicional1]")]
        PlacaAdicional1,

        [Description("Placa Adicional 2")]
        [TagMensagem("[rom_PlacaAdicional2]")]
        PlacaAdicional2,

        [Description("Nome Cliente")]
        [TagMensagem("[cli_Descricao]")]
        NomeCliente,

        [Description("NFP")]
        [TagMensagem("[rom_NFP]")]
        NFP,

        [Description("Produto")]
        [TagMensagem("[prod_Descricao]")]
        Produto,

        /// <summary>
        /// Moisture and impurity each come as a percentage tag and a kilogram tag:
        /// PercentualUmidade and KgUmidade at values 13 and 14, and PercentualImpuriza and
        /// KGImpureza at 15 and 16.
        /// </summary>
        [Description("% Umidade")]
        [TagMensagem("[rom_PercentualUmidade]")]
        PercentualUmidade,

        [Description("KG Umidade")]
        [TagMensagem("[rom_UmidadeKG]")]
        KgUmidade,

        [Description("% Impureza")]
        [TagMensagem("[rom_PercentualImpureza]")]
        PercentualImpuriza,

        [Description("KG Impureza")]
        [TagMensagem("[rom_ImpurezaKG]")]
        KGImpureza,

        /// <summary>
        /// The four weights close the list, from PesoCheio at 17 through PesoLiquido at 20;
        /// appending after them keeps every earlier number.
        /// </summary>
        [Description("Peso Cheio")]
        [TagMensagem("[rom_PesoCheio]")]
        PesoCheio,

        [Description("Peso Vazio")]
        [TagMensagem("[rom_PesoVazio]")]
        PesoVazio,

        [Description("Peso Bruto")]
        [TagMensagem("[rom_PesoBruto]")]
        PesoBruto,

        [Description("Peso Líquido")]
        [TagMensagem("[rom_PesoLiquido]")]
        PesoLiquido
    }

}
