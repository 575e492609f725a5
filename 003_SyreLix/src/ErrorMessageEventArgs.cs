using System.Runtime.InteropServices;

namespace SyreLix
{
    /// <summary>
    /// EventAguments for Error Event
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class ErrorMessageEventArgs : System.EventArgs
    {
        private readonly string mMessage;
        private readonly object mSource;
        private readonly Priority mPriority;
        private readonly int mError;

        /// <summary>
        /// Constructor
        /// </summary>        
        /// <param name="source">The device from where the error comes</param>
        /// <param name="message">The error message</param>
        /// <param name="error">The error code</param>
        /// <param name="priority">The priority the error message has</param>
        public ErrorMessageEventArgs(object source, string message, int error, Priority priority)
        {
            this.mSource = source;
            this.mMessage = message;
            this.mError = error;
            this.mPriority = priority;
        }

        /// <summary>
        /// Reads the Source
        /// </summary>
        public object Source => this.mSource;

        /// <summary>
        /// Reads the Message
        /// </summary>
        public string Message => this.mMessage;

        /// <summary>
        /// Reads the Error
        /// </summary>
        public int Error => this.mError;

        /// <summary>
        /// Reads the priority for these message.
        /// </summary>
        public Priority Priority => this.mPriority;
    }//public class ErrorMessageEventArgs : System.EventArgs
}
