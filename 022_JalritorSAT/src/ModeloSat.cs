/*
 * Lists the SAT device models, each paired through the DescriptionAttribute from
 * System.ComponentModel with a display name made of maker and model. Values are fixed explicitly
 * rather than by declaration order: the 26 hardware models run consecutively from 1, while SemSat
 * is 0 and Emulador is 99.
 */
using System.ComponentModel;

namespace Jalritor.SAT
{
    public enum ModeloSat
    {
        /// <summary>
        /// SemSat holds 0, the default for the enum, so an unassigned ModeloSat field means no
        /// device; its description is empty.
        /// </summary>
        [Description("")]
        SemSat = 0,

        /// <summary>
        /// Declared second but numbered 99, outside the hardware range, so a new model can take 27
        /// without clashing with it.
        /// </summary>
        [Description("Emulador")]
        Emulador = 99,

        [Description("Bematech/Totvs - RB-1000")]
        BematechRB1000 = 1,

        [Description("Bematech/Totvs - RB-2000")]
        BematechRB2000 = 2,

        [Description("Bematech Hardware/Elgin - s@tGo")]
        BematechSatGo = 3,

        [Description("Bematech Hardware/Elgin - s@tGoADV")]
        BematechSatGoADV = 4,

        [Description("ControlID - S@T-iD")]
        ControlIDSatID = 5,

        [Description("CS Devices - SATCR-A1")]
        CSDevicesSatCRA1 = 6,

        [Description("Daruma - DS-100i")]
        DarumaDS100i = 7,

        [Description("Dimep/Tagus-Tec - D-SAT")]
        DimepDSat = 8,

        [Description("Dimep/Tagus-Tec - D-SAT2.0")]
        DimepDSat20 = 9,

        [Description("Elgin - Linker")]
        ElginLinker = 10,

        [Description("Elgin - LinkerII")]
        ElginLinkerII = 11,

        [Description("Elgin - SMART")]
        ElginSmart = 12,

        [Description("Gertec/Tecvan - GerSat")]
        GertecGerSat = 13,

        [Description("Gertec/Tecvan - GerSat-2  ")]
        GertecGerSat2 = 14,

        [Description("Gertec/Tecvan - GerSat-W")]
        GertecGerSatW = 15,

        [Description("Jetway - JS-1000")]
        JetwayJS1000 = 16,

        [Description("Kryptus - EASYS@T")]
        KryptusEasySat = 17,

        [Description("Nitere - NSAT4200")]
        NitereNSat4200 = 18,

        [Description("Sweda - SS-1000")]
        SwedaSS1000 = 19,

        [Description("Sweda - SS-2000")]
        SwedaSS2000 = 20,

        [Description("Tanca - TS-1000")]
        TancaTS1000 = 21,

        [Description("Tanca - TS-2000")]
        TancaTS2000 = 22,

        [Description("Telemática - CodinS@t")]
        TelematicaCodinSat = 23,

        [Description("Urano - SAT UR")]
        UranoSatUR = 24,

        [Description("Urano - U-S@T")]
        UranoUSat = 25,

        [Description("Epson SAT-A10")]
        EpsonUSat = 26

    }



}
