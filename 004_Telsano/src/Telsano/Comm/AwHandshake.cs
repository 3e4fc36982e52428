using System.IO.Ports;

namespace Telsano.Comm
{
    /// <summary>
    /// Represents the standard handshaking protocols for serial port transmission of data.
    /// </summary>
    public enum AwHandshake
    {
        /// <summary>
        /// Members use implicit values starting at zero, so their order fixes their numeric values.
        /// </summary>
        None,
        XOnXOff,
        RtsCts,
        DtrDsr
    };
}
