using System;

namespace SyreLix
{
    /// <summary>
    /// The QSB-S quadrature encoder interface.
    /// </summary>
    public class QSB_S : EDevice
    {
        public QSB_S() : base("QSB-S", 230400, 115200, 9600)
        {
        }

        public delegate void RegisterChangeEventHandler(object sender, RegisterChangeEventArgs args);

        /// <summary>Raised for every value the device streams.</summary>
        public event RegisterChangeEventHandler OnRegisterValueChanged;

        /// <summary>An opened QSB-S is listed by its connection.</summary>
        public override string ToString()
        {
            return IsOpen ? Connection : Product;
        }

        protected override void OnEvent(string[] fields)
        {
            OnRegisterValueChanged?.Invoke(this, new RegisterChangeEventArgs(
                (QSB.Register)Enum.Parse(typeof(QSB.Register), fields[1]), uint.Parse(fields[2]), uint.Parse(fields[3])));
        }

        /// <summary>
        /// Streams the encoder count whenever it has moved by at least threshold, at most once
        /// per interval × 1.953125 ms (0: no wait; threshold 0: every interval).
        /// </summary>
        /// <returns>The count now.</returns>
        public uint StreamEncoderCount(ushort threshold, ushort interval)
        {
            return uint.Parse(Command("S " + QSB.Register.EncoderCount + " " + threshold + " " + interval)[2]);
        }

        /// <summary>Streams every change of the inputs.</summary>
        /// <returns>The input state now.</returns>
        public uint StreamIO()
        {
            return uint.Parse(Command("S " + QSB.Register.InputState + " 0 0")[2]);
        }

        /// <summary>Reads a register once; this ends its streaming.</summary>
        public uint ReadRegister(QSB.Register register)
        {
            return Read(register.ToString());
        }

        public uint WriteRegister(QSB.Register register, uint value)
        {
            return Write(register.ToString(), value);
        }

        public void SetCount(uint count)
        {
            WriteRegister(QSB.Register.EncoderCount, count);
        }

        public uint GetMatch()
        {
            return ReadRegister(QSB.Register.Match);
        }

        public void SetMatch(uint match)
        {
            WriteRegister(QSB.Register.Match, match);
        }

        public bool GetTriggerOnMatch()
        {
            return ReadRegister(QSB.Register.TriggerConfig) != 0;
        }

        public void SetTriggerOnMatch(bool enable)
        {
            WriteRegister(QSB.Register.TriggerConfig, enable ? 1u : 0u);
        }

        /// <summary>
        /// Sets each I/O pin's direction, tri-state and polarity (bits 0-3, 4-7 and 8-11 of
        /// IOConfig), and bit 12 to enable the outputs.
        /// </summary>
        public void SetIOConfiguration(QSB.IODirection[] direction, bool[] triState, QSB.InterruptPolarity[] polarity, bool enable)
        {
            uint config = enable ? 1u << 12 : 0;
            for (var pin = 0; pin < 4; pin++)
            {
                if (direction[pin] == QSB.IODirection.dioAlternateDigitalOutput) config |= 1u << pin;
                if (triState[pin]) config |= 1u << (4 + pin);
                if (polarity[pin] == QSB.InterruptPolarity.dioActiveLow) config |= 1u << (8 + pin);
            }
            WriteRegister(QSB.Register.IOConfig, config);
        }

        public void ClearStatus()
        {
            WriteRegister(QSB.Register.Status, 0);
        }
    }
}
