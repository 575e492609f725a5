namespace SyreLix
{
    /// <summary>
    /// Registers and I/O settings of the QSB devices. It is the base of the devices, so that
    /// a device's own members name them too (Visual Basic callers reach QSB.Register through a
    /// variable called qsb).
    /// </summary>
    public class QSB
    {
        protected QSB()
        {
        }

        public enum Register
        {
            InputConfig,
            EncoderCount,
            InputState,
            InputInterruptConfig,
            Match,
            TriggerConfig,
            Status,
            IOConfig
        }

        public enum IODirection
        {
            dioInput,
            dioAlternateDigitalOutput
        }

        public enum InterruptPolarity
        {
            dioActiveHigh,
            dioActiveLow
        }
    }

    public class RegisterChangeEventArgs : System.EventArgs
    {
        public RegisterChangeEventArgs(QSB.Register register, uint value, uint timeStamp)
        {
            Register = register;
            Value = value;
            TimeStamp = timeStamp;
        }

        public QSB.Register Register { get; }
        public uint Value { get; }
        /// <summary>Device time in ticks of 1/512 s.</summary>
        public uint TimeStamp { get; }
    }

    public class MessageEventArgs : System.EventArgs
    {
    }
}
