/*
 * Builds the driver object for a configured SAT model. EquipamentoSat(ModeloSat) maps each model
 * to its manufacturer's factory and returns that factory's Sat. The ConfiguracaoSat overload also
 * attaches the configuration, so the driver can read its activation code. GerarSessao supplies the
 * session number passed to device calls such as ConsultarStatusSat.
 */
using Jalritor.SAT.ConcreteCreator;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Product;
using System;

namespace Jalritor.SAT
{
    internal class TransmissãoSat
    {

        public int GerarSessao()
        {
            // Random.Next treats its upper bound as exclusive, so the session number falls in the
            // range 100 to 999998, and nothing stops two calls from returning the same number.
            return new Random().Next(100, 999999);
        }
        public Sat EquipamentoSat(ConfiguracaoSat configuracao)
        {
            Sat equipamento = EquipamentoSat(configuracao.ModeloSat);
            // When the model has no case below, the lookup returns null and this assignment throws
            // NullReferenceException.
            equipamento.configuracaoSat = configuracao;
            return equipamento;
        }

        public Sat EquipamentoSat(ModeloSat modelo)
        {
            // This stays null and is returned only for a model that matches no case, so the caller
            // gets null instead of an exception.
            Sat equipamento = null;

            switch (modelo)
            {
                case ModeloSat.Emulador:
                    return new EmuladorFactory().PegarSat();
                // Several models of one manufacturer share a factory, so RB1000, RB2000, SatGo and
                // SatGoADV all go through BematechFactory.
                case ModeloSat.BematechRB1000:
                    return new BematechFactory().PegarSat();
                case ModeloSat.BematechRB2000:
                    return new BematechFactory().PegarSat();
                case ModeloSat.BematechSatGo:
                    return new BematechFactory().PegarSat();
                case ModeloSat.BematechSatGoADV:
                    return new BematechFactory().PegarSat();
                case ModeloSat.ControlIDSatID:
                    return new ControlIdFactory().PegarSat();
                case ModeloSat.CSDevicesSatCRA1:
                    return new CSDevicesFactory().PegarSat();
                case ModeloSat.DarumaDS100i:
                    return new DarumaFactory().PegarSat();
                case ModeloSat.DimepDSat:
                    return new DimepSatFactory().PegarSat();
                case ModeloSat.DimepDSat20:
                    return new DimepSatFactory().PegarSat();
                case ModeloSat.ElginLinker:
                    return new ElginFactory().PegarSat();
                case ModeloSat.ElginLinkerII:
                    return new ElginFactory().PegarSat();
                case ModeloSat.ElginSmart:
                    return new ElginFactory().PegarSat();
                case ModeloSat.GertecGerSat:
                    return new GertecFactory().PegarSat();
                case ModeloSat.GertecGerSat2:
                    return new GertecFactory().PegarSat();
                case ModeloSat.GertecGerSatW:
                    return new GertecFactory().PegarSat();
                case ModeloSat.JetwayJS1000:
                    return new JetwayFactory().PegarSat();
                case ModeloSat.KryptusEasySat:
                    return new KryptusFactory().PegarSat();
                case ModeloSat.NitereNSat4200:
                    return new NitereFactory().PegarSat();
                case ModeloSat.SwedaSS1000:
                    return new SwedaFactory().PegarSat();
                case ModeloSat.SwedaSS2000:
                    return new SwedaFactory().PegarSat();
                case ModeloSat.TancaTS1000:
                    return new TancaFactory().PegarSat();
                case ModeloSat.TancaTS2000:
                    return new TancaFactory().PegarSat();
                case ModeloSat.TelematicaCodinSat:
                    return new TelematicaFactory().PegarSat();
                case ModeloSat.UranoSatUR:
                    return new UranoFactory().PegarSat();
                case ModeloSat.UranoUSat:
                    return new UranoFactory().PegarSat();
                case ModeloSat.EpsonUSat:
                    return new EpsonFactory().PegarSat();

            }
            return equipamento;
        }
    }
}
