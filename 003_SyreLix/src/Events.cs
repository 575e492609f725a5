/*
 * Shared event types: a priority that error messages carry, handler delegates that take only their
 * args, and the args for a serial port that was added or removed.
 */
namespace SyreLix
{
    public enum Priority
    {
        System,
        User
    }

    public delegate void ErrorMessageEventHandler(ErrorMessageEventArgs args);

    public delegate void PortChangedEventHandler(PortChangedEventArgs args);

    /// <summary>
    /// A serial port that was added or removed.
    /// </summary>
    public class PortChangedEventArgs : System.EventArgs
    {
        public PortChangedEventArgs(string connection, bool isAdded)
        {
            Connection = connection;
            IsAdded = isAdded;
        }

        public string Connection { get; }
        public bool IsAdded { get; }
    }
}
