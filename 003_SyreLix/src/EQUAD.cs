using System;
using System.Diagnostics;

namespace SyreLix
{
    /// <summary>
    /// The EQUAD quadrature converter. Its settings share one configuration byte: debounce time
    /// in bits 0-3, input mode in bit 4, input trigger polarity in bit 5, output mode in bit 6.
    /// </summary>
    public class EQUAD : EDevice
    {
        public enum eInputMode { ClockAndDirection, UpAndDownClock }
        public enum eInputTriggerPolarity { RisingEdge, FallingEdge }
        public enum eOutputQuadratureMode { X1, X4 }

        public EQUAD() : base("EQUAD", 230400, 115200, 9600)
        {
        }

        /// <summary>The device reports itself initialized.</summary>
        public bool Enabled => Initialized;

        /// <summary>The configuration byte, read from the device.</summary>
        public byte Configuration => (byte)Read("Configuration");

        private uint Field(int shift, uint mask) => ((uint)Configuration >> shift) & mask;

        private void SetField(int shift, uint mask, uint value)
        {
            Write("Configuration", (Configuration & ~(mask << shift)) | ((value & mask) << shift));
        }

        public eInputMode InputMode
        {
            get => (eInputMode)Field(4, 1);
            set => SetField(4, 1, (uint)value);
        }

        public eInputTriggerPolarity InputTriggerPolarity
        {
            get => (eInputTriggerPolarity)Field(5, 1);
            set => SetField(5, 1, (uint)value);
        }

        public eOutputQuadratureMode OutputQuadratureMode
        {
            get => (eOutputQuadratureMode)Field(6, 1);
            set => SetField(6, 1, (uint)value);
        }

        /// <summary>Debounce time, 0 to 15 ms.</summary>
        public byte DebounceTime
        {
            get => (byte)Field(0, 0x0F);
            set => SetField(0, 0x0F, value);
        }

        public void OpenUrl(string url)
        {
            try { Process.Start(url); }
            catch (Exception) { }
        }
    }
}
