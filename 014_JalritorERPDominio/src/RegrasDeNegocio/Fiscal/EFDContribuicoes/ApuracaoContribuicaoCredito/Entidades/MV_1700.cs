/*
 * Has the same seven properties, names and types as MV_1300, but it is a separate class, so values
 * must be copied one property at a time between them.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades {
    public class MV_1700 {
        public string IND_NAT_RET {
            get;
            set;
        }
        public string PR_REC_RET {
            get;
            set;
        }
        public decimal VL_RET_APU {
            get;
            set;
        }
        public decimal VL_RET_DED {
            get;
            set;
        }
        public decimal VL_RET_PER {
            get;
            set;
        }
        public decimal VL_RET_DCOMP {
            get;
            set;
        }
        public decimal SLD_RET {
            get;
            set;
        }
    }
}
