using System.IO.Ports;

namespace Telsano.Comm
{
    /// <summary>
    /// Represents the standard data bits for serial communications.
    /// </summary>
    public enum AwDataBits
    {
        /// <summary>
        /// Members carry explicit values so that casting to int gives the bit count directly.
        /// </summary>
        Four = 4,
        Five = 5,
        Six = 6,
        Seven = 7,
        Eight = 8,
    }
}
