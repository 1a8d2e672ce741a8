using GrapeCity.Win.Editors;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace MiteRio
{
    public partial class FRM_D36_001 : FRM_COM01_001
    {
        public delegate void AfterBgwKousinEventHandler(ref object sender);
        public override Button btnF8
        {
            get
            {
                return base.btnF8;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eEvent_btnF8_GotFocusEventHandler = new EventHandler(NrmCtl_GotFocus);
                if (base.btnF8 != null)
                {
                    base.btnF8.GotFocus -= eEvent_btnF8_GotFocusEventHandler;
                }

                base.btnF8 = value;
                if (base.btnF8 != null)
                {
                    base.btnF8.GotFocus += eEvent_btnF8_GotFocusEventHandler;
                }
            }
        }
        public override Button btnF9
        {
            get
            {
                return base.btnF9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eEvent_btnF9_GotFocusEventHandler = new EventHandler(NrmCtl_GotFocus);
                if (base.btnF9 != null)
                {
                    base.btnF9.GotFocus -= eEvent_btnF9_GotFocusEventHandler;
                }

                base.btnF9 = value;
                if (base.btnF9 != null)
                {
                    base.btnF9.GotFocus += eEvent_btnF9_GotFocusEventHandler;
                }
            }
        }
        public override Button btnF10
        {
            get
            {
                return base.btnF10;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eEvent_btnF10_GotFocusEventHandler = new EventHandler(NrmCtl_GotFocus);
                if (base.btnF10 != null)
                {
                    base.btnF10.GotFocus -= eEvent_btnF10_GotFocusEventHandler;
                }

                base.btnF10 = value;
                if (base.btnF10 != null)
                {
                    base.btnF10.GotFocus += eEvent_btnF10_GotFocusEventHandler;
                }
            }
        }
        public override Button btnF11
        {
            get
            {
                return base.btnF11;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eEvent_btnF11_GotFocusEventHandler = new EventHandler(NrmCtl_GotFocus);
                if (base.btnF11 != null)
                {
                    base.btnF11.GotFocus -= eEvent_btnF11_GotFocusEventHandler;
                }

                base.btnF11 = value;
                if (base.btnF11 != null)
                {
                    base.btnF11.GotFocus += eEvent_btnF11_GotFocusEventHandler;
                }
            }
        }
        public override Button btnF12
        {
            get
            {
                return base.btnF12;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eEvent_btnF12_GotFocusEventHandler = new EventHandler(NrmCtl_GotFocus);
                if (base.btnF12 != null)
                {
                    base.btnF12.GotFocus -= eEvent_btnF12_GotFocusEventHandler;
                }

                base.btnF12 = value;
                if (base.btnF12 != null)
                {
                    base.btnF12.GotFocus += eEvent_btnF12_GotFocusEventHandler;
                }
            }
        }

        private struct typTotal
        {
            public decimal MikesiZan;
            public decimal KonKesiKin;
            public decimal KonMikesiKin;
            public decimal KuriMikesiKin;

            public void Initialize()
            {
                KonKesiKin = 0;
                KonMikesiKin = 0;
                KuriMikesiKin = 0;
            }
        }

        private struct typBgKousinInfo
        {
            public string MntYmd;
            public bgKousinResult Result;
            public string ErrMsg;
            public int FocusRow;
            public int FocusCol;
            public Control FocusCtl;

            public void Initialize()
            {
                MntYmd = "";
                Result = bgKousinResult.Err;
                ErrMsg = "";
                FocusRow = -1;
                FocusCol = -1;
                FocusCtl = null;
            }
        }

        private enum MyMode
        {
            InitErr = 0,
            Joken = 1,
            Kekka = 2
        }

        private enum bgKousinResult
        {
            Ok,
            ShaDeleted,
            SirDeleted,
            Err
        }

        private enum fldId
        {
            KESI_KBN,
            YOBIDASI_BTN,
            DEN_KIN,
            KON_KESI_KIN,
            KESI_RUI,
            SIME_YMD,
            DEN_YMD,
            DEN_NO,
            HTU_NO,
            SIRSK_RM,
            TAN_RM,
            Count_Dsp,
            Dummy = Count_Dsp,
            Count_All
        }

        private struct typKengen
        {
            public bool Use;
            public bool Excute;
        }
    }
}
