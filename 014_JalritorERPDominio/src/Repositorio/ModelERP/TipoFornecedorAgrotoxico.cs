/*
 * Names the agrochemical suppliers the ERP integrates with, pairing each member's Description
 * label with the ModuloMenu module or modules passed to its ModulosHelper attribute. A member may
 * list more than one module, and one module may appear on more than one member, so suppliers and
 * modules do not map one to one.
 */
using  Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;
using AtualizacaoDataBase.Enumerados;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoFornecedorAgrotoxico
    {
        [Description("Corteva")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloCorteva)]
        Corteva = 1,
        [Description("Basf")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloFornecedorBASF)]
        Basf = 2,
        /// <summary>
        /// ModulosHelper receives two modules here, as it does for Clarivi.
        /// </summary>
        [Description("Qion – Monsanto")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloFornecedorMonsanto, ModuloMenuEnum.ModuloMenu.ModuloFornecedorMonsanto2)]
        QionMonsanto = 3,
        [Description("Clarivi")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloClarivi, ModuloMenuEnum.ModuloMenu.ModuloClariviDeposito)]
        Clarivi = 4,
        [Description("Sumitomo Chemical - Agrícola")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloFornecedorSumitomo)]
        SumitomoChemicalAgricola = 5,
        [Description("UPL")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloUPL)]
        UPL = 6,
        [Description("Ihara")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIhara)]
        Ihara = 7,
        [Description("Syngenta")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloSyngenta)]
        Syngenta = 8,
        [Description("Ralsarex")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloRalsarex)]
        Ralsarex = 9,
        [Description("FMC")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloFMC)]
        FMC = 10,
        /// <summary>
        /// Shares ModuloFornecedorSumitomo with SumitomoChemicalAgricola (5), so the module alone
        /// does not tell the two Sumitomo members apart.
        /// </summary>
        [Description("Sumitomo Chemical - Pastagem")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloFornecedorSumitomo)]
        SumitomoChemicalPastagem = 11
    }
}
